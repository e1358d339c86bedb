Imports System.Globalization
Imports System.Xml.Serialization

Namespace Driver.Cosem

    ''' <summary>
    ''' COSEM date and time helpers (Blue Book 4.1.6.1). A field of all ones (0xFF, year 0xFFFF,
    ''' deviation 0x8000) is "not specified" and reads back as the smallest value of that field.
    ''' </summary>
    Friend NotInheritable Class CosemDate
        Private Sub New()
        End Sub

        Public Const NotSpecified As Byte = &HFF

        ''' <summary>
        ''' Year, month and day octets as a Date at midnight. Day 0xFE is the last and 0xFD the
        ''' second last day of the month.
        ''' </summary>
        Public Shared Function DecodeDate(ByVal raw As Byte(), ByVal offset As Integer) As Date
            Dim year As Integer = raw(offset) * 256 + raw(offset + 1)
            If year = &HFFFF OrElse year < 1 OrElse year > 9999 Then year = 1
            Dim month As Integer = raw(offset + 2)
            If month < 1 OrElse month > 12 Then month = 1
            Dim last As Integer = Date.DaysInMonth(year, month)
            Dim day As Integer = raw(offset + 3)
            If day = &HFE Then
                day = last
            ElseIf day = &HFD Then
                day = last - 1
            ElseIf day < 1 OrElse day > last Then
                day = 1
            End If
            Return New Date(year, month, day)
        End Function

        ''' <summary>
        ''' Hour, minute, second and hundredths octets as a TimeSpan.
        ''' </summary>
        Public Shared Function DecodeTime(ByVal raw As Byte(), ByVal offset As Integer) As TimeSpan
            Dim hour As Integer = raw(offset)
            If hour > 23 Then hour = 0
            Dim minute As Integer = raw(offset + 1)
            If minute > 59 Then minute = 0
            Dim second As Integer = raw(offset + 2)
            If second > 59 Then second = 0
            Dim hundredths As Integer = raw(offset + 3)
            If hundredths > 99 Then hundredths = 0
            Return New TimeSpan(0, hour, minute, second, hundredths * 10)
        End Function

        ''' <summary>
        ''' Year (2 octets), month, day and day of week (Monday 1 to Sunday 7).
        ''' </summary>
        Public Shared Function EncodeDate(ByVal value As Date) As Byte()
            Dim dow As Integer = CInt(value.DayOfWeek)
            If dow = 0 Then dow = 7
            Return New Byte() {CByte(value.Year \ 256), CByte(value.Year Mod 256), CByte(value.Month), CByte(value.Day), CByte(dow)}
        End Function

        Public Shared Function EncodeTime(ByVal value As Date) As Byte()
            Return New Byte() {CByte(value.Hour), CByte(value.Minute), CByte(value.Second), CByte(value.Millisecond \ 10)}
        End Function

        Public Shared Function Take(ByVal bytes As List(Of Byte), ByVal count As Integer) As Byte()
            Return BigEndian.Consume(bytes, count, "COSEM date/time")
        End Function
    End Class

    ''' <summary>
    ''' Base of the COSEM date and time types: the raw octets, kept as read, with Value as a Date
    ''' built on two overrides, Decode and Encode. ToString writes Value in the invariant format
    ''' the subclass gives.
    ''' </summary>
    Public MustInherit Class CosemDateTimeType
        Inherits SubPDU

        Protected mRaw As Byte()
        Private ReadOnly mFormat As String

        ''' <summary>
        ''' notSpecified is the raw value of a new instance; format is the one ToString uses.
        ''' </summary>
        Protected Sub New(ByVal kind As SubPduType, ByVal notSpecified As Byte(), ByVal format As String)
            MyBase.New(kind)
            mRaw = notSpecified
            mFormat = format
        End Sub

        Public Property Value() As Date
            Get
                Return Decode()
            End Get
            Set(ByVal value As Date)
                mRaw = Encode(value)
            End Set
        End Property

        <XmlIgnore()> _
        Public Overrides ReadOnly Property Bytes() As List(Of Byte)
            Get
                Return New List(Of Byte)(mRaw)
            End Get
        End Property

        Public Overrides Function GetValue() As Object
            Return Value
        End Function

        Public Overrides Function ToString() As String
            Return Value.ToString(mFormat, CultureInfo.InvariantCulture)
        End Function

        ''' <summary>The raw octets as a Date.</summary>
        Protected MustOverride Function Decode() As Date

        ''' <summary>A Date as raw octets.</summary>
        Protected MustOverride Function Encode(ByVal value As Date) As Byte()
    End Class

    ''' <summary>
    ''' COSEM date-time, 12 octets: year (2), month, day of month, day of week, hour, minute, second,
    ''' hundredths, deviation (signed, 2, 0x8000 not specified), clock status. Bytes are the raw
    ''' octets without a length, so as an attribute value it is wrapped in an OctetString (or sent
    ''' with tag 25).
    ''' </summary>
    Public Class TypeDateTime
        Inherits CosemDateTimeType

        Private Const Length As Integer = 12

        Public Sub New()
            MyBase.New(SubPduType.TypeDateTime, New Byte() {&HFF, &HFF, &HFF, &HFF, &HFF, &HFF, &HFF, &HFF, &HFF, &H80, &H0, &HFF}, "yyyy-MM-dd HH:mm:ss")
        End Sub

        ''' <summary>
        ''' Consumes 12 octets from the front of the shared list.
        ''' </summary>
        Public Sub New(ByVal bytes As List(Of Byte))
            Me.New()
            mRaw = CosemDate.Take(bytes, Length)
        End Sub

        ''' <summary>
        ''' Reads the first 12 octets of the array, e.g. an octet string's value.
        ''' </summary>
        Public Sub New(ByVal raw As Byte())
            Me.New(New List(Of Byte)(raw))
        End Sub

        ''' <summary>
        ''' Date and time as written by the meter; deviation and clock status are kept but not
        ''' applied.
        ''' </summary>
        Protected Overrides Function Decode() As Date
            Return CosemDate.DecodeDate(mRaw, 0).Add(CosemDate.DecodeTime(mRaw, 5))
        End Function

        ''' <summary>
        ''' Writes deviation "not specified" and clock status 0xFF.
        ''' </summary>
        Protected Overrides Function Encode(ByVal value As Date) As Byte()
            Dim raw As New List(Of Byte)
            raw.AddRange(CosemDate.EncodeDate(value))
            raw.AddRange(CosemDate.EncodeTime(value))
            raw.AddRange(New Byte() {&H80, &H0, &HFF})
            Return raw.ToArray
        End Function
    End Class

    ''' <summary>
    ''' COSEM date, 5 octets: year (2), month, day of month, day of week.
    ''' </summary>
    Public Class TypeDate
        Inherits CosemDateTimeType

        Public Sub New()
            MyBase.New(SubPduType.TypeDate, New Byte() {&HFF, &HFF, &HFF, &HFF, &HFF}, "yyyy-MM-dd")
        End Sub

        Public Sub New(ByVal bytes As List(Of Byte))
            Me.New()
            mRaw = CosemDate.Take(bytes, 5)
        End Sub

        Protected Overrides Function Decode() As Date
            Return CosemDate.DecodeDate(mRaw, 0)
        End Function

        Protected Overrides Function Encode(ByVal value As Date) As Byte()
            Return CosemDate.EncodeDate(value)
        End Function
    End Class

    ''' <summary>
    ''' COSEM time, 4 octets: hour, minute, second, hundredths. Value is that time on 1 January of
    ''' year 1.
    ''' </summary>
    Public Class TypeTime
        Inherits CosemDateTimeType

        Public Sub New()
            MyBase.New(SubPduType.TypeTime, New Byte() {&HFF, &HFF, &HFF, &HFF}, "HH:mm:ss.ff")
        End Sub

        Public Sub New(ByVal bytes As List(Of Byte))
            Me.New()
            mRaw = CosemDate.Take(bytes, 4)
        End Sub

        Protected Overrides Function Decode() As Date
            Return Date.MinValue.Add(CosemDate.DecodeTime(mRaw, 0))
        End Function

        Protected Overrides Function Encode(ByVal value As Date) As Byte()
            Return CosemDate.EncodeTime(value)
        End Function
    End Class

End Namespace
