''' <summary>
''' Holds an ordered list of GetDataResultPdu entries and converts it to and from a count-prefixed
''' byte form. The raw constructor reads a length through TextFormatter and then builds that many
''' entries from the same byte list. This mirrors ToBytes, which writes the encoded count and then
''' each entry's Bytes in order. ToString renders a header with the count and a numbered block for
''' each entry.
''' </summary>
Friend NotInheritable Class AccessEntryList
    Protected Entries As List(Of GetDataResultPdu)

    Public Sub New()
        Entries = New List(Of GetDataResultPdu)
    End Sub

    Public Sub New(ByVal raw As List(Of Byte))
        Me.New()
        Dim len = TextFormatter.ReadLength(raw) 'Length
        ' The list starts empty, so only entries read here are held; a length of zero runs the
        ' loop no times.
        Entries.Clear()
        For index As Integer = 0 To len - 1
            Entries.Add(New GetDataResultPdu(raw))
        Next
    End Sub

    Public Function GetEntries() As List(Of GetDataResultPdu)
        ' Returns the internal list itself, so changes made through it show up in ToBytes and
        ' ToString.
        Return Entries
    End Function

    Public Function ToBytes() As List(Of Byte)
        Dim result As New List(Of Byte)
        With result
            .AddRange(TextFormatter.EncodeLength(Entries.Count))
            For index As Integer = 0 To Entries.Count - 1
                .AddRange(Entries(index).Bytes)
            Next
        End With
        Return result
    End Function

    Public Overrides Function ToString() As String
        Dim result As New System.Text.StringBuilder()
        Dim index As Integer
        With result
            .AppendLine(StringResolver.ResolveString(-1299207530) & Entries.Count & StringResolver.ResolveString(-1299207834))
            For index = 0 To Entries.Count - 2
                .AppendLine(TextFormatter.ToText(StringResolver.ResolveString(-1299207850), index + 1))
                .AppendLine(TextFormatter.ToText(Entries(index).ToString()))
            Next
            ' After the loop, index points at the last entry, which is appended without a trailing
            ' line break. With 3 entries the loop covers 0 and 1 and leaves index at 2.
            If Entries.Count > 0 Then
                .AppendLine(TextFormatter.ToText(StringResolver.ResolveString(-1299207850), index + 1))
                .Append(TextFormatter.ToText(Entries(index).ToString()))
            End If
        End With
        Return result.ToString()
    End Function

End Class
