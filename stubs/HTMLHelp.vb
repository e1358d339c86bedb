' Stand-in for the .chm help viewer (HTML Help, Windows only); see README, "Stand-ins". It opens
' nothing: it writes to the application log the help file and the topic asked for.

''' <summary>
''' Guida in linea (segnaposto): registra nel log l'argomento richiesto.
''' </summary>
Public Class HTMLHelp

#Region "Variabili Private"
    Private ReadOnly mFile As String
    Private mArgomento As String = String.Empty
#End Region

#Region "Costruttori"
    ''' <param name="chmFile">Nome del file della guida</param>
    Public Sub New(ByVal chmFile As String)
        mFile = chmFile
    End Sub
#End Region

#Region "Metodi Pubblici"
    ''' <summary>
    ''' Mostrerebbe l'argomento topic del file della guida: lo scrive nel log.
    ''' </summary>
    ''' <param name="parent">Finestra proprietaria (non usata)</param>
    Public Sub VisualizzaTopic(ByVal topic As String, ByVal parent As Object)
        mArgomento = If(topic, String.Empty)
        If Application2.Log() IsNot Nothing Then
            Application2.Log().WriteInfo("Guida " & mFile & ", argomento: " & mArgomento)
        End If
    End Sub

    ''' <summary>
    ''' Chiude la guida.
    ''' </summary>
    Public Sub Chiudi()
        mArgomento = String.Empty
    End Sub
#End Region

End Class
