' Defines the binary form of a write request and its response, plus a comparer that orders object
' list elements by a chosen column. Parsing goes one way: WriteRequest reads a count, builds that
' many AccessRequest items, then reads a second count and builds Data items. Each AccessRequest
' takes a kind byte off the front of the list and hands the rest to the matching sub-PDU
' constructor. ToBytes on each class writes the fields in the same order that parsing reads them.
Imports Landador.Driver.Cosem
Imports Landador.Driver
Imports Landador.Driver.CosemIC

''' <summary>
''' Wraps one sub-PDU together with its kind tag. SetSubPdu and the byte constructor both keep _kind
''' in step with the runtime type of _subPdu.
''' </summary>
Friend Class AccessRequest
    Inherits Pdu
    ''' <summary>
    ''' These values are the tag bytes written by ToBytes, so they must stay within 0 to 255.
    ''' </summary>
    Public Enum SubPduKind As Integer
        ObjectName = &H2
        ParametrisedAccess = &H4
        BlockNumberAccess = &H5
        ReadDataBlockAccess = &H6
        WriteDataBlockAccess = &H7
    End Enum

    Private _kind As SubPduKind

    Private _subPdu As Landador.Driver.Cosem.SubPDU
    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(Variable As Landador.Driver.Cosem.SubPDU)
        Me.New()
        SetSubPdu(Variable)
    End Sub

    ''' <summary>
    ''' The list must not be empty, because reading Bytes(0) on an empty list throws
    ''' ArgumentOutOfRangeException. The tag byte is removed before the sub-PDU constructor sees the
    ''' list. For example, a list starting with &amp;H4 builds a ParametrisedAccess from the bytes
    ''' after it.
    ''' </summary>
    Public Sub New(Bytes As List(Of Byte))
        Me.New()

        Dim type As Integer = Bytes(0)
        Bytes.RemoveAt(0)

        Select Case type
            Case SubPduKind.ObjectName
                _subPdu = New Landador.Driver.Cosem.ObjectName(Bytes)
            Case SubPduKind.ParametrisedAccess
                _subPdu = New ParametrisedAccess(Bytes)
            Case SubPduKind.BlockNumberAccess
                _subPdu = New BlockNumberAccess(Bytes)
            Case SubPduKind.ReadDataBlockAccess
                _subPdu = New ReadDataBlockAccess(Bytes)
            Case SubPduKind.WriteDataBlockAccess
                _subPdu = New WriteDataBlockAccess(Bytes)
            ' An unknown tag throws, with the tag value appended to the message, so _kind never
            ' holds a value outside the enum.
            Case Else : Throw New Landador.Driver.Cosem.PduException(StringResolver.ResolveString(-1299209976) + type.ToString)
        End Select

        ' _kind is assigned only after the sub-PDU has been built, so a failing sub-PDU
        ' constructor leaves no half-built object.
        _kind = CType(type, SubPduKind)
    End Sub

    Public Function SubPdu() As Landador.Driver.Cosem.SubPDU
        Return _subPdu
    End Function

    ''' <summary>
    ''' A SubPDU of any other type is rejected before assignment, so _subPdu is left unchanged. A
    ''' Nothing argument fails every TypeOf test and throws NullReferenceException at
    ''' Variable.GetType.
    ''' </summary>
    Public Sub SetSubPdu(Variable As Landador.Driver.Cosem.SubPDU)
        If TypeOf Variable Is Landador.Driver.Cosem.ObjectName Then
            Me._kind = SubPduKind.ObjectName
        ElseIf TypeOf Variable Is ParametrisedAccess Then
            Me._kind = SubPduKind.ParametrisedAccess
        ElseIf TypeOf Variable Is BlockNumberAccess Then
            Me._kind = SubPduKind.BlockNumberAccess
        ElseIf TypeOf Variable Is ReadDataBlockAccess Then
            Me._kind = SubPduKind.ReadDataBlockAccess
        ElseIf TypeOf Variable Is WriteDataBlockAccess Then
            Me._kind = SubPduKind.WriteDataBlockAccess
        Else
            Throw New Landador.Driver.Cosem.PduException(StringResolver.ResolveString(-1299209899) + Variable.GetType.Name)
        End If
        Me._subPdu = Variable
    End Sub

    Public Function GetPduKind() As SubPduKind
        Return _kind
    End Function

    ''' <summary>
    ''' The output is the tag byte followed by the sub-PDU bytes, matching what the byte constructor
    ''' reads. For example, a BlockNumberAccess starts with &amp;H5. The parameterless constructor
    ''' leaves _subPdu as Nothing, so SetSubPdu must be called before this.
    ''' </summary>
    Public Overrides Function ToBytes() As List(Of Byte)
        Dim Bytes As New List(Of Byte)
        With Bytes
            .Add(CByte(_kind))
            .AddRange(_subPdu.Bytes)
        End With
        Return Bytes
    End Function


    Public Overrides Function ToString() As String
        Dim sb As New System.Text.StringBuilder
        With sb
            .Append(TextFormatter.ToText(_kind.ToString, _subPdu.ToString))
        End With
        Return sb.ToString
    End Function
End Class

Friend Class WriteRequest
    Inherits Pdu
    Protected _accessRequests As List(Of AccessRequest)
    Protected _dataItems As List(Of Landador.Driver.Cosem.Data)

    ''' <summary>
    ''' This constructor is protected, so code outside derived classes gets instances only by
    ''' parsing bytes.
    ''' </summary>
    Protected Sub New()
        MyBase.New()

        _accessRequests = New List(Of AccessRequest)
        _dataItems = New List(Of Landador.Driver.Cosem.Data)

        Me._pduType = PduType.WriteRequest
    End Sub

    ''' <summary>
    ''' The layout is a length, that many access requests, a second length, and then that many data
    ''' items. ToBytes writes the same order.
    ''' </summary>
    Public Sub New(Bytes As List(Of Byte))
        Me.New()

        Dim i As Integer
        Dim count As Integer

        count = TextFormatter.ReadLength(Bytes)

        _accessRequests.Clear()

        For i = 0 To count - 1
            _accessRequests.Add(New AccessRequest(Bytes))
        Next

        count = TextFormatter.ReadLength(Bytes)

        _dataItems.Clear()

        For i = 0 To count - 1
            _dataItems.Add(New Landador.Driver.Cosem.Data(Bytes))
        Next
    End Sub

    Public Function GetAccessRequests() As List(Of AccessRequest)
        Return _accessRequests
    End Function

    Public Function GetDataItems() As List(Of Landador.Driver.Cosem.Data)
        Return _dataItems
    End Function

    ''' <summary>
    ''' Each list is prefixed by its own count. The two counts are written independently of each
    ''' other.
    ''' </summary>
    Public Overrides Function ToBytes() As List(Of Byte)
        Dim Bytes As New List(Of Byte)
        Dim i As Integer

        With Bytes
            .AddRange(TextFormatter.EncodeLength(_accessRequests.Count))

            For i = 0 To _accessRequests.Count - 1
                .AddRange(_accessRequests.Item(i).ToBytes)
            Next

            .AddRange(TextFormatter.EncodeLength(_dataItems.Count))

            For i = 0 To _dataItems.Count - 1
                .AddRange(_dataItems.Item(i).Bytes)
            Next
        End With

        Return Bytes
    End Function
End Class

''' <summary>
''' Carries one length-prefixed list of per-item write results.
''' </summary>
Friend Class WriteResponse
    Inherits Pdu
    Protected _resultItems As List(Of SingleWriteResponse)

    Public Sub New()
        MyBase.New()

        _resultItems = New List(Of SingleWriteResponse)

        Me._pduType = PduType.WriteResponse
    End Sub

    ''' <summary>
    ''' Reads a count, then builds that many SingleWriteResponse items from the same list.
    ''' </summary>
    Public Sub New(Bytes As List(Of Byte))
        Me.New()

        Dim i As Integer
        Dim count As Integer

        count = TextFormatter.ReadLength(Bytes)

        _resultItems.Clear()

        For i = 0 To count - 1
            _resultItems.Add(New SingleWriteResponse(Bytes))
        Next
    End Sub

    Public Function GetResultItems() As List(Of SingleWriteResponse)
        Return _resultItems
    End Function

    Public Overrides Function ToBytes() As List(Of Byte)
        Dim Bytes As New List(Of Byte)
        Dim i As Integer

        With Bytes
            .AddRange(TextFormatter.EncodeLength(_resultItems.Count))

            For i = 0 To _resultItems.Count - 1
                .AddRange(_resultItems.Item(i).Bytes)
            Next
        End With

        Return Bytes
    End Function
End Class

''' <summary>
''' The shared Default instance holds the sort column and direction, so SetSortColumn on it affects
''' every caller that sorts with Default.
''' </summary>
Friend Class ObjectListSorter
    Implements IComparer(Of ObjectListElement)

    Public Shared ReadOnly [Default] As New ObjectListSorter
    ''' <summary>
    ''' A new instance starts by sorting on LN in ascending order.
    ''' </summary>
    Private ascending As Boolean = True
    Enum SortColumn
        LN = 1
        ID = 2
        Description = 3
        ClassName = 4
        DataType = 5
        View = 6
        Value = 7
    End Enum
    Private _sortColumn As SortColumn = SortColumn.LN

    ''' <summary>
    ''' Choosing the current column again flips the direction. A different column keeps the current
    ''' direction. For example, with LN ascending, choosing LN gives descending, and then choosing
    ''' Value sorts Value descending.
    ''' </summary>
    Public Sub SetSortColumn(ByVal newColumn As SortColumn)

        If _sortColumn = newColumn Then
            ascending = Not ascending
        Else
            _sortColumn = newColumn
        End If
    End Sub

    ''' <summary>
    ''' Every column is compared with CompareTo on the element's own property. LN is compared as its
    ''' string form, so its order is textual. For descending order the result is negated, so 1
    ''' becomes -1.
    ''' </summary>
    Function Compare(ByVal x As ObjectListElement, ByVal y As ObjectListElement) As Integer Implements _
        System.Collections.Generic.IComparer(Of ObjectListElement).Compare

        Dim result As Integer
        ' A column value outside the enum leaves result at 0, so every pair compares as equal.
        Select Case _sortColumn
            Case SortColumn.LN
                result = x.LogicalName.ToString.CompareTo(y.LogicalName.ToString)
            Case SortColumn.ID
                result = x.BaseName.CompareTo(y.BaseName)
            Case SortColumn.Description
                result = x.Description.CompareTo(y.Description)
            Case SortColumn.ClassName
                result = x.ClassIDToString.CompareTo(y.ClassIDToString)
            Case SortColumn.DataType
                result = x.DataType.CompareTo(y.DataType)
            Case SortColumn.View
                result = x.AttributeIDToString.CompareTo(y.AttributeIDToString)
            Case SortColumn.Value
                result = x.ValueString.CompareTo(y.ValueString)
        End Select
        If ascending Then Return result
        Return -result
    End Function

End Class
