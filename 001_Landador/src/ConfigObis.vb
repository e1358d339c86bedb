Imports System.IO

''' <summary>
''' Il dizionario OBIS del driver, letto dalle risorse alla creazione (Application2.ObisConfig):
''' - ObisDS da Res.ObisTables: classi e attributi COSEM, tipi di dato e, nella tabella Document,
'''   i codici del readout IEC con il loro tipo di dato e la descrizione;
''' - ObisCodes da Res.Obis: le descrizioni dei codici OBIS degli oggetti.
''' </summary>
Friend Class ConfigObis

#Region "Variabili Private"
    Private ReadOnly mObisDS As Global.Landador.ObisDS
    Private ReadOnly mObisCodes As Global.Landador.Obis.ObisCodes
#End Region

#Region "Costruttori"
    Public Sub New()
        mObisDS = New Global.Landador.ObisDS
        Using sr As New StringReader(My.Resources.Res.ObisTables)
            mObisDS.ReadXml(sr)
        End Using
        Using ms As New MemoryStream(System.Text.Encoding.UTF8.GetBytes(My.Resources.Res.Obis))
            mObisCodes = Global.Landador.Obis.ObisCodes.Restore(ms)
        End Using
    End Sub
#End Region

#Region "Proprietà"
    ''' <summary>
    ''' Classi, attributi e tipi di dato COSEM e i codici del readout
    ''' </summary>
    Public ReadOnly Property ObisDS() As Global.Landador.ObisDS
        Get
            Return mObisDS
        End Get
    End Property

    ''' <summary>
    ''' I codici del readout IEC (Name = A, B e C uniti dal separatore, Version = tipo di dato,
    ''' Path = descrizione), nell'ordine dei dati.
    ''' </summary>
    Public ReadOnly Property Obis() As IEnumerable(Of Global.Landador.ObisDS.DocumentRow)
        Get
            Return mObisDS.GetDocumentTable()
        End Get
    End Property

    ''' <summary>
    ''' Le descrizioni dei codici OBIS degli oggetti
    ''' </summary>
    Public ReadOnly Property ObisCodes() As Global.Landador.Obis.ObisCodes
        Get
            Return mObisCodes
        End Get
    End Property
#End Region

End Class
