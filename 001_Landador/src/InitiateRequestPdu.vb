Imports System.Text
Imports Landador.Driver.Cosem

''' <summary>
''' Initiate request with three optional fields, each preceded on the wire by a presence byte,
''' followed by three required fields: DLMS version, conformance and max PDU size.
''' </summary>
Friend NotInheritable Class InitiateRequestPdu
  Inherits Pdu

  Private _dedicatedKey As OctetString
  Private _responseAllowed As TypeBoolean
  Private _proposedQualityOfService As TypeInteger8
  Private _proposedDlmsVersion As TypeUnsigned8
  Private _proposedConformance As Conformance
  Private _proposedMaxPduSize As TypeUnsigned16

  ''' <summary>
  ''' The optional fields start absent, the version defaults to 6 and the max PDU size to 0. The
  ''' parse constructor overwrites all of these.
  ''' </summary>
  Sub New()
    _dedicatedKey = Nothing
    _responseAllowed = Nothing
    _proposedQualityOfService = Nothing
    _proposedDlmsVersion = New TypeUnsigned8
    _proposedConformance = New Conformance(24)
    _proposedMaxPduSize = New TypeUnsigned16
    MyBase._pduType = PduType.InitiateRequest

    _proposedDlmsVersion.Value = 6
    _proposedMaxPduSize.Value = 0
  End Sub
  ''' <summary>
  ''' Reads req as a stream. It removes each flag byte it inspects and passes the same list to the
  ''' field constructors in the order ToBytes writes them. The PDU type byte is not read here, so
  ''' req must begin at the first presence flag. An empty or short list makes Item(0) throw.
  ''' </summary>
  Sub New(ByVal req As List(Of Byte))
    MyClass.New()
    Dim flag As Byte
    flag = req.Item(0)
    req.RemoveAt(0)
    ' Any nonzero flag marks the field as present, while ToBytes always writes 1 for a present
    ' field.
    If flag <> 0 Then
      Me._dedicatedKey = New OctetString(req)
    End If
    flag = req.Item(0)
    req.RemoveAt(0)
    If flag <> 0 Then
      Me._responseAllowed = New TypeBoolean(req)
    End If
    flag = req.Item(0)
    req.RemoveAt(0)
    If flag <> 0 Then
      Me._proposedQualityOfService = New TypeInteger8(req)
    End If
    ' These three fields carry no presence byte and are always parsed, replacing the defaults set
    ' by MyClass.New.
    Me._proposedDlmsVersion = New TypeUnsigned8(req)
    Me._proposedConformance = New Conformance(req)
    Me._proposedMaxPduSize = New TypeUnsigned16(req)
  End Sub


  Public Function GetDedicatedKey() As OctetString
    Return Me._dedicatedKey
  End Function
  Public Sub SetDedicatedKey(ByVal value As OctetString)
    Me._dedicatedKey = value
  End Sub
  Public Function GetResponseAllowed() As TypeBoolean
    Return Me._responseAllowed
  End Function
  Public Sub SetResponseAllowed(ByVal value As TypeBoolean)
    Me._responseAllowed = value
  End Sub
  Public Function GetProposedQualityOfService() As TypeInteger8
    Return Me._proposedQualityOfService
  End Function
  Public Sub SetProposedQualityOfService(ByVal value As TypeInteger8)
    Me._proposedQualityOfService = value
  End Sub
  Public Function GetProposedDlmsVersion() As TypeUnsigned8
    Return Me._proposedDlmsVersion
  End Function
  ''' <summary>
  ''' Private, so the version can be changed only through the constructors. The max PDU size setter
  ''' below is private as well.
  ''' </summary>
  Private Sub SetProposedDlmsVersion(ByVal value As TypeUnsigned8)
    Me._proposedDlmsVersion = value
  End Sub
  Public Function GetProposedConformance() As Conformance
    Return Me._proposedConformance
  End Function
  Public Sub SetProposedConformance(ByVal value As Conformance)
    Me._proposedConformance = value
  End Sub
  Public Function GetProposedMaxPduSize() As TypeUnsigned16
    Return Me._proposedMaxPduSize
  End Function
  Private Sub SetProposedMaxPduSize(ByVal value As TypeUnsigned16)
    Me._proposedMaxPduSize = value
  End Sub

  ''' <summary>
  ''' Output begins with the InitiateRequest type byte, which the parse constructor does not read.
  ''' Feeding this output back into New(req) therefore needs that first byte removed.
  ''' </summary>
  Public Overrides Function ToBytes() As List(Of Byte)
    Dim res As New List(Of Byte)
    With res
      .Add(PduType.InitiateRequest)
      ' A Nothing field becomes a single 0 byte, and a set field becomes 1 followed by its bytes.
      ' For example, no key, responseAllowed set and no QoS gives 0, 1, the boolean bytes, then 0,
      ' before the version.
      If _dedicatedKey IsNot Nothing Then
        .Add(1)
        .AddRange(_dedicatedKey.Bytes)
      Else
        .Add(0)
      End If
      If _responseAllowed IsNot Nothing Then
        .Add(1)
        .AddRange(_responseAllowed.Bytes)
      Else
        .Add(0)
      End If
      If _proposedQualityOfService IsNot Nothing Then
        .Add(1)
        .AddRange(_proposedQualityOfService.Bytes)
      Else
        .Add(0)
      End If
      .AddRange(_proposedDlmsVersion.Bytes)
      .AddRange(_proposedConformance.Bytes)
      .AddRange(_proposedMaxPduSize.Bytes)
    End With
    Return res
  End Function

  ''' <summary>
  ''' Absent optional fields are still passed to ToText as Nothing. The last line uses Append, so
  ''' the text has no trailing newline.
  ''' </summary>
  Public Overrides Function ToString() As String
    Dim res As New StringBuilder
    With res
      .AppendLine(TextFormatter.ToText(StringResolver.ResolveString(-1299212441), _dedicatedKey))
      .AppendLine(TextFormatter.ToText(StringResolver.ResolveString(-1299212462), _responseAllowed))
      .AppendLine(TextFormatter.ToText(StringResolver.ResolveString(-1299208008), _proposedQualityOfService))
      .AppendLine(TextFormatter.ToText(StringResolver.ResolveString(-1299208033), _proposedDlmsVersion))
      .AppendLine(TextFormatter.ToText(StringResolver.ResolveString(-1299207937), _proposedConformance))
      .Append(TextFormatter.ToText(StringResolver.ResolveString(-1299207967), _proposedMaxPduSize))
    End With
    Return res.ToString
  End Function
End Class
