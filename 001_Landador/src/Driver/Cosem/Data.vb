Imports System.Xml.Serialization

Namespace Driver.Cosem

    ''' <summary>
    ''' The A-XDR Data CHOICE: a tag (DataType) followed by the value's Bytes. This is the value
    ''' type; the COSEM interface class 1 is CosemIC.Data.
    ''' </summary>
    Public Class Data

        ''' <summary>
        ''' The A-XDR tags of the Data CHOICE. The Array* members are not tags: they name the typed
        ''' arrays a sequence of one element type is shown as, with codes 100 to 107 that no tag
        ''' uses. Landador.Driver.ProtocolDataType shares this numbering.
        ''' </summary>
        Public Enum DataType As Byte
            NullData = 0
            SequenceArray = 1
            SequenceStructure = 2
            TypeBoolean = 3
            BitString = 4
            TypeInteger32 = 5
            TypeUnsigned32 = 6
            OctetString = 9
            VisibleString = 10
            UTF8String = 12
            BCD = 13
            TypeInteger8 = 15
            TypeInteger16 = 16
            TypeUnsigned8 = 17
            TypeUnsigned16 = 18
            CompactArray = 19
            TypeInteger64 = 20
            TypeUnsigned64 = 21
            TypeEnum = 22
            TypeFloat32 = 23
            TypeFloat64 = 24
            TypeDateTime = 25
            TypeDate = 26
            TypeTime = 27
            ArrayUnsigned8 = 100
            ArrayUnsigned16 = 101
            ArrayUnsigned32 = 102
            ArrayUnsigned64 = 103
            ArrayInteger8 = 104
            ArrayInteger16 = 105
            ArrayInteger32 = 106
            ArrayInteger64 = 107
            DontCare = 255
        End Enum

        Private mType As DataType = DataType.NullData
        Private mValue As SubPDU

#Region "Property e Costruttori"
        Public Sub New()
        End Sub

        ''' <summary>
        ''' Reads the tag and then the value from the front of the shared list. Compact arrays and
        ''' unknown tags throw PduException.
        ''' </summary>
        Public Sub New(ByVal bytes As List(Of Byte))
            Me.New()
            If bytes.Count = 0 Then Throw New PduException("Data: no tag")
            Dim tag As Byte = bytes(0)
            bytes.RemoveAt(0)
            mType = CType(tag, DataType)
            Select Case mType
                Case DataType.NullData, DataType.DontCare
                    mValue = Nothing
                Case DataType.SequenceArray
                    mValue = New SequenceArray(bytes)
                Case DataType.SequenceStructure
                    mValue = New SequenceStructure(bytes)
                Case DataType.TypeBoolean
                    mValue = New TypeBoolean(bytes)
                Case DataType.BitString
                    mValue = New BitStr(bytes)
                Case DataType.TypeInteger32
                    mValue = New TypeInteger32(bytes)
                Case DataType.TypeUnsigned32
                    mValue = New TypeUnsigned32(bytes)
                Case DataType.OctetString, DataType.UTF8String
                    mValue = New OctetString(bytes)
                Case DataType.VisibleString
                    mValue = New VisibleString(bytes)
                Case DataType.TypeInteger8, DataType.BCD
                    mValue = New TypeInteger8(bytes)
                Case DataType.TypeInteger16
                    mValue = New TypeInteger16(bytes)
                Case DataType.TypeUnsigned8
                    mValue = New TypeUnsigned8(bytes)
                Case DataType.TypeUnsigned16
                    mValue = New TypeUnsigned16(bytes)
                Case DataType.TypeInteger64
                    mValue = New TypeInteger64(bytes)
                Case DataType.TypeUnsigned64
                    mValue = New TypeUnsigned64(bytes)
                Case DataType.TypeEnum
                    mValue = New TypeEnum(bytes)
                Case DataType.TypeFloat32
                    mValue = New TypeFloat32(bytes)
                Case DataType.TypeFloat64
                    mValue = New TypeFloat64(bytes)
                Case DataType.TypeDateTime
                    mValue = New TypeDateTime(bytes)
                Case DataType.TypeDate
                    mValue = New TypeDate(bytes)
                Case DataType.TypeTime
                    mValue = New TypeTime(bytes)
                Case Else
                    Throw New PduException("Data: tag not supported " & tag.ToString)
            End Select
        End Sub

        Public Property Type() As DataType
            Get
                Return mType
            End Get
            Set(ByVal value As DataType)
                mType = value
            End Set
        End Property

        ''' <summary>
        ''' Setting a value whose class fixes the tag (for example an OctetString, a TypeDateTime or a
        ''' RangeDescriptor) sets Type as well; for other classes Type stays as it is.
        ''' </summary>
        Public Property Value() As SubPDU
            Get
                Return mValue
            End Get
            Set(ByVal value As SubPDU)
                mValue = value
                Dim t As DataType
                If TypeFor(value, t) Then mType = t
            End Set
        End Property

        ''' <summary>
        ''' The tag followed by the value's encoding.
        ''' </summary>
        <XmlIgnore()> _
        Public ReadOnly Property Bytes() As List(Of Byte)
            Get
                Dim result As New List(Of Byte)
                result.Add(CByte(mType))
                If mValue IsNot Nothing Then result.AddRange(mValue.Bytes)
                Return result
            End Get
        End Property
#End Region

        Public Overrides Function ToString() As String
            If mValue Is Nothing Then Return mType.ToString
            Return mType.ToString & ": " & mValue.ToString
        End Function

        ''' <summary>
        ''' The tag a value class is written with; False when the class leaves it open.
        ''' </summary>
        Private Shared Function TypeFor(ByVal value As SubPDU, ByRef type As DataType) As Boolean
            If value Is Nothing Then
                type = DataType.NullData
            ElseIf TypeOf value Is SequenceStructure OrElse TypeOf value Is RangeDescriptor OrElse TypeOf value Is CaptureObject Then
                type = DataType.SequenceStructure
            ElseIf TypeOf value Is SequenceArray Then
                type = DataType.SequenceArray
            ElseIf TypeOf value Is TypeBoolean Then
                type = DataType.TypeBoolean
            ElseIf TypeOf value Is BitStr Then
                type = DataType.BitString
            ElseIf TypeOf value Is TypeInteger32 Then
                type = DataType.TypeInteger32
            ElseIf TypeOf value Is TypeUnsigned32 Then
                type = DataType.TypeUnsigned32
            ElseIf TypeOf value Is VisibleString Then
                type = DataType.VisibleString
            ElseIf TypeOf value Is OctetString Then
                type = DataType.OctetString
            ElseIf TypeOf value Is TypeInteger8 Then
                type = DataType.TypeInteger8
            ElseIf TypeOf value Is TypeInteger16 Then
                type = DataType.TypeInteger16
            ElseIf TypeOf value Is TypeUnsigned8 Then
                type = DataType.TypeUnsigned8
            ElseIf TypeOf value Is TypeUnsigned16 Then
                type = DataType.TypeUnsigned16
            ElseIf TypeOf value Is TypeInteger64 Then
                type = DataType.TypeInteger64
            ElseIf TypeOf value Is TypeUnsigned64 Then
                type = DataType.TypeUnsigned64
            ElseIf TypeOf value Is TypeEnum Then
                type = DataType.TypeEnum
            ElseIf TypeOf value Is TypeFloat32 Then
                type = DataType.TypeFloat32
            ElseIf TypeOf value Is TypeFloat64 Then
                type = DataType.TypeFloat64
            ElseIf TypeOf value Is TypeDateTime Then
                type = DataType.TypeDateTime
            ElseIf TypeOf value Is TypeDate Then
                type = DataType.TypeDate
            ElseIf TypeOf value Is TypeTime Then
                type = DataType.TypeTime
            Else
                Return False
            End If
            Return True
        End Function
    End Class

    ''' <summary>
    ''' The A-XDR counted list of arrays, structures and the READ PDUs: the count
    ''' (TextFormatter.ReadLength, EncodeLength), then the items.
    ''' </summary>
    Friend NotInheritable Class CountedList
        Private Sub New()
        End Sub

        ''' <summary>
        ''' Reads the count, then that many items with readItem, from the front of the shared list.
        ''' </summary>
        Public Shared Sub Read(Of T)(ByVal bytes As List(Of Byte), ByVal items As List(Of T), ByVal readItem As Func(Of List(Of Byte), T))
            Dim count As Integer = TextFormatter.ReadLength(bytes)
            For i As Integer = 0 To count - 1
                items.Add(readItem(bytes))
            Next
        End Sub

        ''' <summary>
        ''' Appends the count, then the encoding of each item.
        ''' </summary>
        Public Shared Sub Write(Of T)(ByVal result As List(Of Byte), ByVal items As List(Of T), ByVal itemBytes As Func(Of T, List(Of Byte)))
            result.AddRange(TextFormatter.EncodeLength(items.Count))
            For Each item As T In items
                result.AddRange(itemBytes(item))
            Next
        End Sub
    End Class

    ''' <summary>
    ''' A-XDR array (tag 1): the element count (CountedList) followed by each element as
    ''' Data, tag included.
    ''' </summary>
    Public Class SequenceArray
        Inherits SubPDU

        Private ReadOnly mElements As New List(Of Data)

        Public Sub New()
            MyBase.New(SubPduType.SequenceArray)
        End Sub

        Public Sub New(ByVal bytes As List(Of Byte))
            Me.New()
            CountedList.Read(bytes, mElements, Function(b As List(Of Byte)) New Data(b))
        End Sub

        Public ReadOnly Property Elements() As List(Of Data)
            Get
                Return mElements
            End Get
        End Property

        <XmlIgnore()> _
        Public Overrides ReadOnly Property Bytes() As List(Of Byte)
            Get
                Dim result As New List(Of Byte)
                CountedList.Write(result, mElements, Function(d As Data) d.Bytes)
                Return result
            End Get
        End Property

        ''' <summary>
        ''' The elements' values (GetValue of each), as an Object array.
        ''' </summary>
        Public Overrides Function GetValue() As Object
            Dim result(mElements.Count - 1) As Object
            For i As Integer = 0 To mElements.Count - 1
                If mElements(i).Value IsNot Nothing Then result(i) = mElements(i).Value.GetValue
            Next
            Return result
        End Function

        ''' <summary>
        ''' One line: "[a, b]" for an array, "{a, b}" for a structure.
        ''' </summary>
        Public Overrides Function ToString() As String
            Dim items As New List(Of String)
            For Each d As Data In mElements
                items.Add(If(d.Value Is Nothing, d.Type.ToString, d.Value.ToString))
            Next
            Dim text As String = String.Join(", ", items.ToArray)
            If TypeOf Me Is SequenceStructure Then Return "{" & text & "}"
            Return "[" & text & "]"
        End Function
    End Class

    ''' <summary>
    ''' A-XDR structure (tag 2): the same wire form as an array.
    ''' </summary>
    Public Class SequenceStructure
        Inherits SequenceArray

        Public Sub New()
            MyBase.New()
            mSubPduType = SubPduType.SequenceStructure
        End Sub

        Public Sub New(ByVal bytes As List(Of Byte))
            MyBase.New(bytes)
            mSubPduType = SubPduType.SequenceStructure
        End Sub
    End Class

    ''' <summary>
    ''' Range_descriptor of the profile generic buffer (selective access by range, selector 1): a
    ''' structure of restricting object, from value, to value and selected values. Bytes starts at
    ''' the element count; the structure tag 2 is written by the Data that carries it.
    ''' </summary>
    Public Class RangeDescriptor
        Inherits SubPDU

        Private mRestrictingObject As CaptureObject
        Private ReadOnly mFromValue As New Data
        Private ReadOnly mToValue As New Data
        Private ReadOnly mSelectedValues As New List(Of CaptureObject)

        Public Sub New()
            MyBase.New(SubPduType.RangeDescriptor)
        End Sub

        Public Property RestrictingObject() As CaptureObject
            Get
                Return mRestrictingObject
            End Get
            Set(ByVal value As CaptureObject)
                mRestrictingObject = value
            End Set
        End Property

        Public ReadOnly Property FromValue() As Data
            Get
                Return mFromValue
            End Get
        End Property

        Public ReadOnly Property ToValue() As Data
            Get
                Return mToValue
            End Get
        End Property

        ''' <summary>
        ''' Columns to return; empty means all.
        ''' </summary>
        Public ReadOnly Property SelectedValues() As List(Of CaptureObject)
            Get
                Return mSelectedValues
            End Get
        End Property

        <XmlIgnore()> _
        Public Overrides ReadOnly Property Bytes() As List(Of Byte)
            Get
                If mRestrictingObject Is Nothing Then Throw New PduException("RangeDescriptor: no restricting object")
                Dim result As New List(Of Byte)
                With result
                    .Add(4)
                    .Add(CByte(Data.DataType.SequenceStructure))
                    .AddRange(mRestrictingObject.Bytes)
                    .AddRange(mFromValue.Bytes)
                    .AddRange(mToValue.Bytes)
                    .Add(CByte(Data.DataType.SequenceArray))
                    .AddRange(TextFormatter.EncodeLength(mSelectedValues.Count))
                    For Each co As CaptureObject In mSelectedValues
                        .Add(CByte(Data.DataType.SequenceStructure))
                        .AddRange(co.Bytes)
                    Next
                End With
                Return result
            End Get
        End Property

        Public Overrides Function GetValue() As Object
            Return Nothing
        End Function

        Public Overrides Function ToString() As String
            Dim sb As New Text.StringBuilder
            With sb
                .AppendLine(TextFormatter.ToText("RestrictingObject", mRestrictingObject))
                .AppendLine(TextFormatter.ToText("FromValue", mFromValue))
                .AppendLine(TextFormatter.ToText("ToValue", mToValue))
                .Append(TextFormatter.ToText("SelectedValues", mSelectedValues.Count))
            End With
            Return sb.ToString
        End Function
    End Class

End Namespace
