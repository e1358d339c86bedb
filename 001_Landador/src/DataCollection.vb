Imports System.Text

''' <summary>
''' Holds a count-prefixed sequence of Cosem Data items. The byte constructor reads this layout and
''' Serialize writes it: a length from TextFormatter, then each item's bytes in list order.
''' </summary>
Friend NotInheritable Class DataCollection

  Protected _items As List(Of Landador.Driver.Cosem.Data)

  Sub New()
    _items = New List(Of Landador.Driver.Cosem.Data)
  End Sub

  ''' <summary>
  ''' Reads the count with ReadLength, then hands the same list to each Data constructor in turn, so
  ''' the items must follow the length back to back.
  ''' </summary>
  Sub New(ByVal bytes As List(Of Byte))
    MyClass.New()
    Dim i As Integer
    Dim count As Integer = TextFormatter.ReadLength(bytes)
    _items.Clear()
    For i = 0 To count - 1
      _items.Add(New Landador.Driver.Cosem.Data(bytes))
    Next
  End Sub

  ''' <summary>
  ''' Returns the live list rather than a copy, so changes made by callers show up in Serialize and
  ''' ToString.
  ''' </summary>
  Public Function GetItems() As List(Of Landador.Driver.Cosem.Data)
    Return _items
  End Function

  Public Function Serialize() As List(Of Byte)
    Dim res As New List(Of Byte)
    Dim i As Integer
    With res
      .AddRange(TextFormatter.EncodeLength(_items.Count))
      For i = 0 To _items.Count - 1
        .AddRange(_items(i).Bytes)
      Next
    End With
    Return res
  End Function

  Public Overrides Function ToString() As String
    Dim res As New StringBuilder
    Dim i As Integer
    With res
      .AppendLine(StringResolver.ResolveString(-1299207868) & CStr(_items.Count) & StringResolver.ResolveString(-1299207834))
      ' Stops one short of the end so the last item is written with Append and leaves no trailing
      ' newline. With 3 items the loop runs for i = 0 and 1 and exits with i = 2, the last index.
      For i = 0 To _items.Count - 2
        .AppendLine(TextFormatter.ToText(StringResolver.ResolveString(-1299207850), i + 1))
        .AppendLine(TextFormatter.ToText(_items(i).ToString()))
      Next
      ' With no items the loop never runs and i stays 0, so without this return _items(0) would
      ' throw.
      If _items.Count = 0 Then Return .ToString()
      .AppendLine(TextFormatter.ToText(StringResolver.ResolveString(-1299207850), i + 1))
      .Append(TextFormatter.ToText(_items(i).ToString()))
      Return .ToString()
    End With
  End Function

End Class
