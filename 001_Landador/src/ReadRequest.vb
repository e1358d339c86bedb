Imports System.Text
Imports Landador.Driver.Cosem

''' <summary>
''' Base of the short-name READ PDUs: the tag, the count (CountedList), then the items.
''' ToBytes and ToString are built on ItemBytes.
''' </summary>
Friend MustInherit Class CountedListPdu(Of TItem)
    Inherits Pdu

    Protected ReadOnly mItems As New List(Of TItem)

    Protected Sub New(ByVal type As PduType)
        MyBase.New()
        _pduType = type
    End Sub

    ''' <summary>
    ''' Starts after the tag, which Pdu.Decode has removed: reads the count, then each item with
    ''' readItem.
    ''' </summary>
    Protected Sub New(ByVal type As PduType, ByVal bytes As List(Of Byte), ByVal readItem As Func(Of List(Of Byte), TItem))
        Me.New(type)
        CountedList.Read(bytes, mItems, readItem)
    End Sub

    ''' <summary>The encoding of one item.</summary>
    Protected MustOverride Function ItemBytes(ByVal item As TItem) As List(Of Byte)

    Public Overrides Function ToBytes() As List(Of Byte)
        Dim result As New List(Of Byte)
        result.Add(CByte(_pduType))
        CountedList.Write(result, mItems, AddressOf ItemBytes)
        Return result
    End Function

    Public Overrides Function ToString() As String
        Dim sb As New StringBuilder
        With sb
            .AppendLine(_pduType.ToString & " (" & mItems.Count.ToString & ")")
            For i As Integer = 0 To mItems.Count - 1
                .AppendLine(TextFormatter.ToText((i + 1).ToString, mItems(i)))
            Next
        End With
        Return sb.ToString
    End Function
End Class

''' <summary>
''' ReadRequest (tag 5) of short-name referencing: the count, then each variable access
''' specification (AccessRequest).
''' </summary>
Friend NotInheritable Class ReadRequest
    Inherits CountedListPdu(Of AccessRequest)

    Public Sub New()
        MyBase.New(PduType.ReadRequest)
    End Sub

    ''' <summary>
    ''' Starts after the tag, which Pdu.Decode has removed.
    ''' </summary>
    Public Sub New(ByVal bytes As List(Of Byte))
        MyBase.New(PduType.ReadRequest, bytes, Function(b As List(Of Byte)) New AccessRequest(b))
    End Sub

    Public Function GetAccessRequests() As List(Of AccessRequest)
        Return mItems
    End Function

    Protected Overrides Function ItemBytes(ByVal item As AccessRequest) As List(Of Byte)
        Return item.ToBytes
    End Function
End Class

''' <summary>
''' ReadResponse (tag 12): the count, then one result per requested variable. Choices 0 (data) and
''' 1 (data-access-error) have the same wire form as GetDataResultPdu; data-block-result (2) and
''' block-number (3) are not supported.
''' </summary>
Friend NotInheritable Class ReadResponse
    Inherits CountedListPdu(Of GetDataResultPdu)

    Public Sub New()
        MyBase.New(PduType.ReadResponse)
    End Sub

    Public Sub New(ByVal bytes As List(Of Byte))
        MyBase.New(PduType.ReadResponse, bytes, AddressOf ReadResult)
    End Sub

    Private Shared Function ReadResult(ByVal bytes As List(Of Byte)) As GetDataResultPdu
        If bytes.Count > 0 AndAlso bytes(0) > 1 Then
            Throw New PduException("ReadResponse: choice not supported " & bytes(0).ToString)
        End If
        Return New GetDataResultPdu(bytes)
    End Function

    Public Function GetResultItems() As List(Of GetDataResultPdu)
        Return mItems
    End Function

    Protected Overrides Function ItemBytes(ByVal item As GetDataResultPdu) As List(Of Byte)
        Return item.Bytes
    End Function
End Class
