Imports System.Text

''' <summary>
''' Holds a count-prefixed list of AttributeAccess entries, parsed from a byte list and written back
''' as a count followed by each entry's selector bytes.
''' </summary>
Friend NotInheritable Class EntryCollection

  Protected _entries As List(Of AttributeAccess)

  Sub New()
    _entries = New List(Of AttributeAccess)
  End Sub

  ''' <summary>
  ''' Takes the count first, then builds that many AttributeAccess entries from the same list. Each
  ''' entry is read from the list in order.
  ''' </summary>
  Sub New(ByVal bytes As List(Of Byte))
    MyClass.New()
    Dim i As Integer
    Dim count As Integer = TextFormatter.ReadLength(bytes)
    _entries.Clear()
    For i = 0 To count - 1
      _entries.Add(New AttributeAccess(bytes))
    Next
  End Sub

  ''' <summary>
  ''' Returns the internal list itself, so edits by callers change what Serialize emits.
  ''' </summary>
  Public Function GetEntries() As List(Of AttributeAccess)
    Return _entries
  End Function

  Public Function Serialize() As List(Of Byte)
    Dim res As New List(Of Byte)
    Dim i As Integer
    With res
      .AddRange(TextFormatter.EncodeLength(_entries.Count))
      For i = 0 To _entries.Count - 1
        ' Each entry contributes only the output of its SelectorBytes, appended after the encoded
        ' count.
        .AddRange(_entries(i).SelectorBytes())
      Next
    End With
    Return res
  End Function

  Public Overrides Function ToString() As String
    Dim res As New StringBuilder
    Dim i As Integer
    With res
      .AppendLine(StringResolver.ResolveString(-1299207913) & CStr(_entries.Count) & StringResolver.ResolveString(-1299207834))
      ' Loops to Count - 2 so that afterwards i holds the last index. That entry is then written
      ' without a trailing newline.
      For i = 0 To _entries.Count - 2
        .AppendLine(TextFormatter.ToText(StringResolver.ResolveString(-1299207850), i + 1))
        .AppendLine(TextFormatter.ToText(_entries(i).ToString()))
      Next
      ' An empty list returns just the header, which avoids indexing entry 0.
      If _entries.Count = 0 Then Return .ToString()
      .AppendLine(TextFormatter.ToText(StringResolver.ResolveString(-1299207850), i + 1))
      .Append(TextFormatter.ToText(_entries(i).ToString()))
      Return .ToString()
    End With
  End Function

End Class
