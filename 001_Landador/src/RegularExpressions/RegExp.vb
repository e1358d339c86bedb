Namespace RegularExpressions

    ''' <summary>
    ''' Espressioni regolari predefinite dei controlli di input (RegExTextBox).
    ''' </summary>
    Public NotInheritable Class RegExp

        ''' <summary>
        ''' Tipi di espressione predefinita; Personalizzato lascia il Pattern impostato a mano.
        ''' </summary>
        Public Enum Patterns
            Personalizzato = 0
            ''' <summary>Indirizzo di rete: IPv4 o nome host, con porta facoltativa.</summary>
            UrlRegExp = 1
        End Enum

        Private Const mOttetto As String = "(25[0-5]|2[0-4][0-9]|1[0-9][0-9]|[1-9]?[0-9])"
        Private Const mUrl As String = "^((" & mOttetto & "\.){3}" & mOttetto & "|[a-zA-Z][\w-]*(\.[a-zA-Z0-9][\w-]*)*)(:\d{1,5})?$"

        Private Sub New()
        End Sub

        ''' <summary>
        ''' L'espressione del tipo indicato; String.Empty per Personalizzato.
        ''' </summary>
        Public Shared Function GetPattern(ByVal tipo As Patterns) As String
            Select Case tipo
                Case Patterns.UrlRegExp
                    Return mUrl
                Case Else
                    Return String.Empty
            End Select
        End Function

    End Class

End Namespace
