' Stand-in for the obfuscator's string runtime (see README, "Stand-ins").
' Every hidden string of the program is read through ResolveString(id). This stand-in holds no
' table and decodes nothing: it returns a stable placeholder per id, "s" followed by the id, which
' is valid as a resource name and key, an XML name, a control name, a regex and a custom format.
Imports System.Globalization

Namespace Global

    Public NotInheritable Class StringResolver

        Private Sub New()
        End Sub

        Public Shared Function ResolveString(ByVal id As Integer) As String
            Return "s" & id.ToString(CultureInfo.InvariantCulture)
        End Function

    End Class

End Namespace
