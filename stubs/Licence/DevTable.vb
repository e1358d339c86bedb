' Stand-in for the hardware licence key (the "dongle" counter of the connections); see README,
' "Stand-ins". The real class reads a USB key; this one touches no hardware, finds no key and
' refuses every check, so the program runs in its own demo mode. No key, no bypass.

''' <summary>
''' Contatore delle licenze su chiave hardware (segnaposto): nessuna chiave, nessuna licenza.
''' </summary>
Public Class DevTable

#Region "Variabili Private"
    Private ReadOnly mAppId As Integer
    Private mLicenceNumber As Object
#End Region

#Region "Costruttori"
    ''' <param name="appId">Codice dell'applicazione nella chiave (19 per questo driver)</param>
    Public Sub New(ByVal appId As Integer)
        mAppId = appId
    End Sub
#End Region

#Region "Lettura della chiave"
    ''' <summary>
    ''' Legge la chiave: non ce n'è nessuna, quindi non c'è niente da leggere e i dati della
    ''' licenza restano vuoti.
    ''' </summary>
    Public Sub GetData()
        mLicenceNumber = Nothing
    End Sub

    ''' <summary>
    ''' Rilegge la licenza dalla chiave.
    ''' </summary>
    Public Sub RefreshLicence()
        GetData()
    End Sub

    ''' <summary>
    ''' Prepara la lettura dei dati dell'utente della licenza.
    ''' </summary>
    Public Sub UserFirstLicense()
        GetData()
    End Sub

    ''' <summary>
    ''' True quando una chiave è presente e bloccata su questa applicazione: mai.
    ''' </summary>
    Public Function IsLocked() As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Memorizza il numero di licenza; senza chiave non abilita nulla.
    ''' </summary>
    Public Sub SetLicenceNumber(ByVal number As Object)
        mLicenceNumber = number
    End Sub
#End Region

#Region "Verifiche"
    ''' <summary>
    ''' True se la licenza ammette count dispositivi: senza chiave, mai.
    ''' </summary>
    Public Function AddItem(ByVal count As Integer) As Boolean
        Return False
    End Function

    ''' <summary>
    ''' True se l'opzione di licenza index è abilitata: senza chiave, mai.
    ''' </summary>
    Public Function SetDevice(ByVal index As Integer) As Boolean
        Return False
    End Function

    ''' <summary>
    ''' True se c'è una licenza: mai.
    ''' </summary>
    Public Function IsLicence() As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Dispositivi ammessi dalla licenza (0 = illimitati); -1 = nessuna licenza.
    ''' </summary>
    Public Function GetLicenceCount() As Integer
        Return -1
    End Function

    ''' <summary>
    ''' True se la chiave contiene una licenza valida: mai.
    ''' </summary>
    Public Function IsValidLicence() As Boolean
        Return False
    End Function

    ''' <summary>
    ''' True se l'opzione index della licenza è valida: mai.
    ''' </summary>
    Public Function IsValidLicenceOptions(ByVal index As Integer) As Boolean
        Return False
    End Function
#End Region

#Region "Dati della licenza"
    ''' <summary>
    ''' Utente della licenza: nessuno.
    ''' </summary>
    Public Function LicenceUser() As String
        Return String.Empty
    End Function

    ''' <summary>
    ''' Punti della licenza (0 = illimitati): nessuna licenza, 0 punti letti.
    ''' </summary>
    Public Function LicencePoints() As Integer
        Return 0
    End Function

    ''' <summary>
    ''' Versione principale massima ammessa: nessuna.
    ''' </summary>
    Public Function LicenceMaxDevice() As Integer
        Return 0
    End Function

    ''' <summary>
    ''' Versione secondaria massima ammessa: nessuna.
    ''' </summary>
    Public Function LicenceMaxInstance() As Integer
        Return 0
    End Function
#End Region

End Class
