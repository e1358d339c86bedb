' Holds an ordered list of DataAccessResult items and converts it to and from a count-prefixed
' byte form. The raw constructor reads a length with TextFormatter and then builds that many
' results from the same byte list, in the order ToBytes writes them: count first, then each
' result's Bytes. ToString gives a header with the count followed by a numbered text block per
' result.
Imports Landador.Driver.Cosem

Friend NotInheritable Class DataAccessResultList
    Protected Results As List(Of DataAccessResult)

    Public Sub New()
        Results = New List(Of DataAccessResult)
    End Sub

    Public Sub New(ByVal raw As List(Of Byte))
        Me.New()
        Dim len = TextFormatter.ReadLength(raw) 'Length
        ' The list starts empty, so only the results parsed here are held; a length of zero adds
        ' none.
        Results.Clear()
        For index As Integer = 0 To len - 1
            Results.Add(New DataAccessResult(raw))
        Next
    End Sub

    Public Function GetResults() As List(Of DataAccessResult)
        ' Returns the internal list, not a copy, so callers' changes reach ToBytes and ToString.
        Return Results
    End Function

    Public Function ToBytes() As List(Of Byte)
        Dim result As New List(Of Byte)
        With result
            .AddRange(TextFormatter.EncodeLength(Results.Count))
            For index As Integer = 0 To Results.Count - 1
                .AddRange(Results(index).Bytes)
            Next
        End With
        Return result
    End Function

    Public Overrides Function ToString() As String
        Dim result As New System.Text.StringBuilder()
        Dim index As Integer
        With result
            .AppendLine(StringResolver.ResolveString(-1299207497) & Results.Count & StringResolver.ResolveString(-1299207834))
            For index = 0 To Results.Count - 2
                .AppendLine(TextFormatter.ToText(StringResolver.ResolveString(-1299207850), index + 1))
                .AppendLine(TextFormatter.ToText(Results(index).ToString()))
            Next
            ' The loop stops before the last result so that it is appended without a trailing line
            ' break. With 1 result the loop does not run and index stays 0, which is that result's
            ' position.
            If Results.Count > 0 Then
                .AppendLine(TextFormatter.ToText(StringResolver.ResolveString(-1299207850), index + 1))
                .Append(TextFormatter.ToText(Results(index).ToString()))
            End If
        End With
        Return result.ToString()
    End Function

End Class
