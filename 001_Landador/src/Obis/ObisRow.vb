Imports System.Xml.Serialization

Namespace Obis

    ''' <summary>
    ''' Una riga del dizionario dei codici OBIS: il valore del gruppo A (o GroupAcodes.All), gli
    ''' insiemi di valori ammessi per i gruppi da B a F e la descrizione. La descrizione può
    ''' contenere i segnaposto "{B" ... "{F", che ObisCodes sostituisce con il valore del gruppo.
    ''' </summary>
    Public Class ObisRow

#Region "Variabili Private"
        Private mGruppoA As Byte = GroupAcodes.All
        Private mGruppoB As New ObisValori
        Private mGruppoC As New ObisValori
        Private mGruppoD As New ObisValori
        Private mGruppoE As New ObisValori
        Private mGruppoF As New ObisValori
        Private mDescrizione As String = String.Empty
#End Region

#Region "Proprietà"
        ''' <summary>
        ''' Gruppo A (mezzo); GroupAcodes.All per ogni mezzo.
        ''' </summary>
        Public Property A() As Byte
            Get
                Return mGruppoA
            End Get
            Set(ByVal value As Byte)
                mGruppoA = value
            End Set
        End Property

        Public Property B() As ObisValori
            Get
                Return mGruppoB
            End Get
            Set(ByVal value As ObisValori)
                mGruppoB = value
            End Set
        End Property

        Public Property C() As ObisValori
            Get
                Return mGruppoC
            End Get
            Set(ByVal value As ObisValori)
                mGruppoC = value
            End Set
        End Property

        Public Property D() As ObisValori
            Get
                Return mGruppoD
            End Get
            Set(ByVal value As ObisValori)
                mGruppoD = value
            End Set
        End Property

        Public Property E() As ObisValori
            Get
                Return mGruppoE
            End Get
            Set(ByVal value As ObisValori)
                mGruppoE = value
            End Set
        End Property

        Public Property F() As ObisValori
            Get
                Return mGruppoF
            End Get
            Set(ByVal value As ObisValori)
                mGruppoF = value
            End Set
        End Property

        ''' <summary>
        ''' Descrizione, con i segnaposto dei gruppi
        ''' </summary>
        Public Property Descrizione() As String
            Get
                Return mDescrizione
            End Get
            Set(ByVal value As String)
                mDescrizione = value
            End Set
        End Property
#End Region

        ''' <summary>
        ''' La descrizione con i segnaposto, come la legge ObisCodes.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return mDescrizione
        End Function

    End Class

    ''' <summary>
    ''' Insieme dei valori ammessi per un gruppo OBIS, scritto come testo: "*" (ogni valore), un
    ''' numero ("8"), un intervallo ("1-4") o un elenco separato da virgole ("0,96-99").
    ''' </summary>
    Public Class ObisValori

        Private mValori As String = "*"

        <XmlText()>
        Public Property Valori() As String
            Get
                Return mValori
            End Get
            Set(ByVal value As String)
                mValori = value
            End Set
        End Property

        ''' <summary>
        ''' True se value è fra i valori ammessi. Un elemento non valido non ammette nulla.
        ''' </summary>
        Public Function Contains(ByVal value As Byte) As Boolean
            If String.IsNullOrEmpty(mValori) Then Return False
            For Each parte As String In mValori.Split(","c)
                Dim p As String = parte.Trim()
                If p = "*" Then Return True
                Dim trattino As Integer = p.IndexOf("-"c)
                Dim da As Integer, a As Integer
                If trattino > 0 Then
                    If Integer.TryParse(p.Substring(0, trattino), da) AndAlso Integer.TryParse(p.Substring(trattino + 1), a) Then
                        If value >= da AndAlso value <= a Then Return True
                    End If
                ElseIf Integer.TryParse(p, da) Then
                    If value = da Then Return True
                End If
            Next
            Return False
        End Function

        Public Overrides Function ToString() As String
            Return mValori
        End Function

    End Class

End Namespace
