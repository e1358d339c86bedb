Imports System.IO

Namespace Utils
    ''' <summary>
    ''' Utilità sui file.
    ''' </summary>
    Public NotInheritable Class FileUtils

        ''' <summary>
        ''' Piattaforma hardware indicata nel nibble alto del penultimo byte di un file di readout
        ''' (ReadoutFrame accetta i valori da 0 a 5).
        ''' </summary>
        Public Enum Platforms
            Nessuna = 0
            Piattaforma1 = 1
            Piattaforma2 = 2
            Piattaforma3 = 3
            Piattaforma4 = 4
            Piattaforma5 = 5
        End Enum

        Private Sub New()
        End Sub

        ''' <summary>
        ''' Scrive il testo nel file (UTF-8 con BOM, leggibile da Excel), sostituendolo se esiste.
        ''' La cartella viene creata se manca.
        ''' </summary>
        Public Shared Sub WriteToFile(ByVal text As String, ByVal file As String)
            Dim cartella As String = Path.GetDirectoryName(file)
            If Not String.IsNullOrEmpty(cartella) AndAlso Not Directory.Exists(cartella) Then
                Directory.CreateDirectory(cartella)
            End If
            IO.File.WriteAllText(file, text, New Text.UTF8Encoding(True))
        End Sub

    End Class
End Namespace
