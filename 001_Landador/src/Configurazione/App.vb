Imports System.Reflection

Namespace Configurazione
    ''' <summary>
    ''' Informazioni sul programma, lette dagli attributi dell'assembly che contiene questa classe
    ''' (ogni programma ne compila la sua copia), anche quando lo carica un altro programma.
    ''' </summary>
    Public NotInheritable Class App

        Private Shared ReadOnly mAssembly As System.Reflection.Assembly = GetType(App).Assembly
        Private Shared ReadOnly mVersione As Version = If(mAssembly.GetName().Version, New Version(0, 0, 0, 0))

        ''' <summary>
        ''' CLSID con cui la parte 002 registra il server OPC.
        ''' </summary>
        Private Shared ReadOnly mGUID As New Guid("E776B3CE-AF93-40B8-861E-B01947CF412D")

        Private Sub New()
        End Sub

#Region "Proprietà"
        ''' <summary>
        ''' Nome dell'assembly, senza estensione (es. Dlms).
        ''' </summary>
        Public Shared ReadOnly Property Assembly() As String
            Get
                Return mAssembly.GetName().Name
            End Get
        End Property

        ''' <summary>
        ''' Nome del prodotto; in mancanza il titolo, poi il nome dell'assembly.
        ''' </summary>
        Public Shared ReadOnly Property Nome() As String
            Get
                Dim p As AssemblyProductAttribute = mAssembly.GetCustomAttribute(Of AssemblyProductAttribute)()
                If p IsNot Nothing AndAlso p.Product <> String.Empty Then Return p.Product
                Dim t As AssemblyTitleAttribute = mAssembly.GetCustomAttribute(Of AssemblyTitleAttribute)()
                If t IsNot Nothing AndAlso t.Title <> String.Empty Then Return t.Title
                Return Assembly
            End Get
        End Property

        ''' <summary>
        ''' Descrizione dell'assembly; in mancanza il nome del prodotto.
        ''' </summary>
        Public Shared ReadOnly Property Descrizione() As String
            Get
                Dim d As AssemblyDescriptionAttribute = mAssembly.GetCustomAttribute(Of AssemblyDescriptionAttribute)()
                If d IsNot Nothing AndAlso d.Description <> String.Empty Then Return d.Description
                Return Nome
            End Get
        End Property

        ''' <summary>
        ''' Versione nella forma maggiore.minore.build.
        ''' </summary>
        Public Shared ReadOnly Property Versione() As String
            Get
                Return mVersione.ToString(3)
            End Get
        End Property

        ''' <summary>
        ''' Versione completa, revisione compresa.
        ''' </summary>
        Public Shared ReadOnly Property VersioneConRevisione() As String
            Get
                Return mVersione.ToString(4)
            End Get
        End Property

        Public Shared ReadOnly Property VersioneMaggiore() As Integer
            Get
                Return mVersione.Major
            End Get
        End Property

        Public Shared ReadOnly Property VersioneMinore() As Integer
            Get
                Return mVersione.Minor
            End Get
        End Property

        Public Shared ReadOnly Property Azienda() As String
            Get
                Dim c As AssemblyCompanyAttribute = mAssembly.GetCustomAttribute(Of AssemblyCompanyAttribute)()
                Return If(c Is Nothing, String.Empty, c.Company)
            End Get
        End Property

        Public Shared ReadOnly Property Copyright() As String
            Get
                Dim c As AssemblyCopyrightAttribute = mAssembly.GetCustomAttribute(Of AssemblyCopyrightAttribute)()
                Return If(c Is Nothing, String.Empty, c.Copyright)
            End Get
        End Property

        ''' <summary>
        ''' Cartella dell'eseguibile.
        ''' </summary>
        Public Shared ReadOnly Property Path() As String
            Get
                Return IO.Path.GetDirectoryName(mAssembly.Location)
            End Get
        End Property

        ''' <summary>
        ''' CLSID del server OPC ({E776B3CE-AF93-40B8-861E-B01947CF412D}).
        ''' </summary>
        Public Shared ReadOnly Property GUID() As Guid
            Get
                Return mGUID
            End Get
        End Property
#End Region

    End Class
End Namespace
