Imports System.Text
Imports Landador.Driver.Cosem

''' <summary>
''' ReadRequest (tag 5) of short-name referencing: the count, then each variable access
''' specification (AccessRequest).
''' </summary>
Friend NotInheritable Class ReadRequest
    Inherits Pdu

    Private ReadOnly mAccessRequests As New List(Of AccessRequest)

    Public Sub New()
        MyBase.New()
        _pduType = PduType.ReadRequest
    End Sub

    ''' <summary>
    ''' Starts after the tag, which Pdu.Decode has removed.
    ''' </summary>
    Public Sub New(ByVal bytes As List(Of Byte))
        Me.New()
        Dim count As Integer = TextFormatter.ToText(bytes)
        For i As Integer = 0 To count - 1
            mAccessRequests.Add(New AccessRequest(bytes))
        Next
    End Sub

    Public Function GetAccessRequests() As List(Of AccessRequest)
        Return mAccessRequests
    End Function

    Public Overrides Function ToBytes() As List(Of Byte)
        Dim result As New List(Of Byte)
        With result
            .Add(CByte(_pduType))
            .AddRange(TextFormatter.ToText(mAccessRequests.Count))
            For Each ar As AccessRequest In mAccessRequests
                .AddRange(ar.ToBytes)
            Next
        End With
        Return result
    End Function

    Public Overrides Function ToString() As String
        Dim sb As New StringBuilder
        With sb
            .AppendLine("ReadRequest (" & mAccessRequests.Count.ToString & ")")
            For i As Integer = 0 To mAccessRequests.Count - 1
                .AppendLine(TextFormatter.ToText((i + 1).ToString, mAccessRequests(i)))
            Next
        End With
        Return sb.ToString
    End Function
End Class

''' <summary>
''' ReadResponse (tag 12): the count, then one result per requested variable. Choices 0 (data) and
''' 1 (data-access-error) have the same wire form as GetDataResultPdu; data-block-result (2) and
''' block-number (3) are not supported.
''' </summary>
Friend NotInheritable Class ReadResponse
    Inherits Pdu

    Private ReadOnly mResultItems As New List(Of GetDataResultPdu)

    Public Sub New()
        MyBase.New()
        _pduType = PduType.ReadResponse
    End Sub

    Public Sub New(ByVal bytes As List(Of Byte))
        Me.New()
        Dim count As Integer = TextFormatter.ToText(bytes)
        For i As Integer = 0 To count - 1
            If bytes.Count > 0 AndAlso bytes(0) > 1 Then
                Throw New PduException("ReadResponse: choice not supported " & bytes(0).ToString)
            End If
            mResultItems.Add(New GetDataResultPdu(bytes))
        Next
    End Sub

    Public Function GetResultItems() As List(Of GetDataResultPdu)
        Return mResultItems
    End Function

    Public Overrides Function ToBytes() As List(Of Byte)
        Dim result As New List(Of Byte)
        With result
            .Add(CByte(_pduType))
            .AddRange(TextFormatter.ToText(mResultItems.Count))
            For Each item As GetDataResultPdu In mResultItems
                .AddRange(item.Bytes)
            Next
        End With
        Return result
    End Function

    Public Overrides Function ToString() As String
        Dim sb As New StringBuilder
        With sb
            .AppendLine("ReadResponse (" & mResultItems.Count.ToString & ")")
            For i As Integer = 0 To mResultItems.Count - 1
                .AppendLine(TextFormatter.ToText((i + 1).ToString, mResultItems(i)))
            Next
        End With
        Return sb.ToString
    End Function
End Class
