Imports Landador.Driver.Cosem

''' <summary>
''' The reason of a release request (RLRQ-apdu, tag 0x80 inside 0x62).
''' </summary>
Friend NotInheritable Class ReleaseRequestValues

    Public Enum ReleaseRequestReasonValues As Byte
        Normal = 0
        Urgent = 1
        UserDefined = 30
    End Enum

    Private mValue As ReleaseRequestReasonValues

    Public Function GetReasonValue() As ReleaseRequestReasonValues
        Return mValue
    End Function

    Public Sub SetReasonValue(ByVal value As ReleaseRequestReasonValues)
        mValue = value
    End Sub

    Public Overrides Function ToString() As String
        Return mValue.ToString
    End Function
End Class

''' <summary>
''' Shared reader of the release PDUs: length, then tagged elements; only the reason (0x80) is
''' kept, other elements (user-information 0xBE) are skipped.
''' </summary>
Friend NotInheritable Class ReleaseReader
    Private Sub New()
    End Sub

    ''' <summary>
    ''' Consumes the whole PDU body and returns the reason byte, or Nothing when it is absent.
    ''' </summary>
    Public Shared Function ReadReason(ByVal bytes As List(Of Byte)) As Byte?
        Dim length As Integer = TextFormatter.ReadLength(bytes)
        If bytes.Count < length Then Throw New PduException("RLRQ/RLRE: length " & length.ToString & " > " & bytes.Count.ToString)
        Dim content As List(Of Byte) = bytes.GetRange(0, length)
        bytes.RemoveRange(0, length)
        Dim reason As Byte? = Nothing
        While content.Count > 0
            Dim tag As Byte = content(0)
            content.RemoveAt(0)
            Dim l As Integer = TextFormatter.ReadLength(content)
            If content.Count < l Then Throw New PduException("RLRQ/RLRE: element truncated")
            If tag = &H80 AndAlso l = 1 Then reason = content(0)
            content.RemoveRange(0, l)
        End While
        Return reason
    End Function

    ''' <summary>
    ''' tag, length, then "80 01 reason" when a reason is given.
    ''' </summary>
    Public Shared Function Write(ByVal tag As Byte, ByVal reason As Byte?) As List(Of Byte)
        Dim result As New List(Of Byte)
        result.Add(tag)
        If reason.HasValue Then
            result.AddRange(New Byte() {3, &H80, 1, reason.Value})
        Else
            result.Add(0)
        End If
        Return result
    End Function
End Class

''' <summary>
''' RLRQ-apdu (tag 0x62), e.g. "62 03 80 01 00" for a normal release. The parsing constructor
''' starts at the length byte.
''' </summary>
Friend NotInheritable Class ReleaseRequest
    Inherits Pdu

    Private mReason As ReleaseRequestValues

    Public Sub New()
        MyBase.New()
        _pduType = PduType.ReleaseRequest
    End Sub

    Public Sub New(ByVal bytes As List(Of Byte))
        Me.New()
        Dim reason As Byte? = ReleaseReader.ReadReason(bytes)
        If reason.HasValue Then
            mReason = New ReleaseRequestValues
            mReason.SetReasonValue(CType(reason.Value, ReleaseRequestValues.ReleaseRequestReasonValues))
        End If
    End Sub

    ''' <summary>
    ''' Nothing when the request carries no reason.
    ''' </summary>
    Public Function GetReason() As ReleaseRequestValues
        Return mReason
    End Function

    Public Sub SetReason(ByVal value As ReleaseRequestValues)
        mReason = value
    End Sub

    Public Overrides Function ToBytes() As List(Of Byte)
        If mReason Is Nothing Then Return ReleaseReader.Write(CByte(_pduType), Nothing)
        Return ReleaseReader.Write(CByte(_pduType), CByte(mReason.GetReasonValue()))
    End Function

    Public Overrides Function ToString() As String
        Return "RLRQ " & TextFormatter.ToText("reason", mReason)
    End Function
End Class

''' <summary>
''' RLRE-apdu (tag 0x63), e.g. "63 03 80 01 00". The parsing constructor starts at the length
''' byte.
''' </summary>
Friend NotInheritable Class ReleaseResponse
    Inherits Pdu

    Public Enum ReleaseResponseReasonValues As Byte
        Normal = 0
        NotFinished = 1
        UserDefined = 30
    End Enum

    Private mReason As ReleaseResponseReasonValues?

    Public Sub New()
        MyBase.New()
        _pduType = PduType.ReleaseResponse
    End Sub

    Public Sub New(ByVal bytes As List(Of Byte))
        Me.New()
        Dim reason As Byte? = ReleaseReader.ReadReason(bytes)
        If reason.HasValue Then mReason = CType(reason.Value, ReleaseResponseReasonValues)
    End Sub

    Public Overrides Function ToBytes() As List(Of Byte)
        If mReason.HasValue Then Return ReleaseReader.Write(CByte(_pduType), CByte(mReason.Value))
        Return ReleaseReader.Write(CByte(_pduType), Nothing)
    End Function

    Public Overrides Function ToString() As String
        Return "RLRE " & TextFormatter.ToText("reason", If(mReason.HasValue, CObj(mReason.Value), Nothing))
    End Function
End Class
