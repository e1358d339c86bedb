''' <summary>
''' Turns a password plus a random phrase into a token. The two strings are joined, ASCII-encoded
''' and hashed with MD5. Each of the 16 digest bytes, taken modulo 32, selects the character at
''' position value + 1 of a string from StringResolver. ComputeToken returns that token. VerifyToken
''' rebuilds it the same way and reports whether it equals mdmPassword. For example, a digest byte
''' of 200 gives 200 mod 32 = 8, which selects the ninth character.
''' </summary>
Friend Module HashHelper

  Public Function ComputeToken(ByVal password As String, ByVal randomPhrase As String) As String
    Dim md5 As New System.Security.Cryptography.MD5CryptoServiceProvider
    md5.ComputeHash(System.Text.ASCIIEncoding.ASCII.GetBytes(password & randomPhrase))
    Dim coded As String = String.Empty
    Dim i As Integer
    For i = 0 To 15
      Dim b As Integer
      b = md5.Hash(i) Mod 32
      coded = coded & Mid(StringResolver.ResolveString(-1299243562), b + 1, 1)
    Next
    Return coded
  End Function

  Public Function VerifyToken(ByVal mdmPassword As String, ByVal password As String, ByVal randomPhrase As String) As Boolean
    Dim md5 As New System.Security.Cryptography.MD5CryptoServiceProvider
    md5.ComputeHash(System.Text.ASCIIEncoding.ASCII.GetBytes(password & randomPhrase))
    Dim coded As String = String.Empty
    Dim i As Integer
    For i = 0 To 15
      Dim b As Integer
      b = md5.Hash(i) Mod 32
      coded = coded & Mid(StringResolver.ResolveString(-1299243562), b + 1, 1)
    Next
    Return (coded = mdmPassword)
  End Function

End Module
