' Stand-in for the software licence (installation code + registration code); see README,
' "Stand-ins". It keeps what it is given but accepts no registration code and refuses every
' check, so the program runs in its own demo mode. No key, no bypass.

''' <summary>
''' Contatore delle licenze software (segnaposto): nessun codice di registrazione è valido.
''' </summary>
Public Class LicenceTable

#Region "Variabili Private"
    Private mSerialNumber As String = String.Empty
    Private mLicenceNumber As Object
    Private mDeviceCount As Integer = 0
#End Region

#Region "Costruttori"
    Public Sub New()
    End Sub
#End Region

#Region "Codici"
    ''' <summary>
    ''' Codice di installazione
    ''' </summary>
    Public Sub SetSerialNumber(ByVal serial As String)
        mSerialNumber = If(serial, String.Empty)
    End Sub

    ''' <summary>
    ''' Codice di registrazione (una stringa, o 0 per nessuno); nessun codice viene accettato.
    ''' </summary>
    Public Sub SetLicenceNumber(ByVal number As Object)
        mLicenceNumber = number
    End Sub
#End Region

#Region "Verifiche"
    ''' <summary>
    ''' Chiede la licenza per count dispositivi, che diventa il numero di dispositivi contati:
    ''' senza licenza la risposta è sempre False.
    ''' </summary>
    Public Function AddDevice(ByVal count As Integer) As Boolean
        mDeviceCount = count
        Return False
    End Function

    ''' <summary>
    ''' Il numero di dispositivi dell'ultima richiesta (AddDevice)
    ''' </summary>
    Public Function GetDeviceCount() As Integer
        Return mDeviceCount
    End Function

    ''' <summary>
    ''' True se l'opzione di licenza index è abilitata: mai.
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
#End Region

End Class
