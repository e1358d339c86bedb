Imports System.Text
Imports Landador.Driver.Cosem

''' <summary>
''' Initiate response with one optional QoS field behind a presence byte, followed by the negotiated
''' version, conformance, server max receive PDU size and an object name, all of them required.
''' </summary>
Friend NotInheritable Class InitiateResponsePdu
  Inherits Pdu

  Private _negotiatedQualityOfService As TypeInteger8
  Private _negotiatedDlms_version_number As TypeUnsigned8
  Private _negotiatedConformance As Conformance
  Private _serverMaxReceivePduSize As TypeUnsigned16
  Private _vaaName As ObjectName

  ''' <summary>
  ''' Leaves every field Nothing. ToBytes null-checks only QoS, so the version, conformance, max
  ''' size and name must be set before calling it.
  ''' </summary>
  Sub New()
    MyBase._pduType = PduType.InitiateResponse
  End Sub
  ''' <summary>
  ''' Expects req to start after the PDU type byte. It removes the QoS flag byte, then hands the
  ''' list to each field constructor in wire order.
  ''' </summary>
  Sub New(ByVal req As List(Of Byte))
    MyClass.New()
    Dim flag As Byte
    flag = req.Item(0)
    req.RemoveAt(0)
    ' Any nonzero flag counts as present, matching the 1 that ToBytes writes.
    If flag <> 0 Then
      Me._negotiatedQualityOfService = New TypeInteger8(req)
    End If
    Me._negotiatedDlms_version_number = New TypeUnsigned8(req)
    Me._negotiatedConformance = New Conformance(req)
    Me._serverMaxReceivePduSize = New TypeUnsigned16(req)
    Me._vaaName = New ObjectName(req)
  End Sub


  Public Function GetConformance() As Conformance
    Return Me._negotiatedConformance
  End Function
  Public Sub SetConformance(ByVal value As Conformance)
    Me._negotiatedConformance = value
  End Sub
  Public Function GetDlmsVersion() As TypeUnsigned8
    Return Me._negotiatedDlms_version_number
  End Function
  Public Sub SetDlmsVersion(ByVal value As TypeUnsigned8)
    Me._negotiatedDlms_version_number = value
  End Sub
  Public Function GetMaxReceivePduSize() As TypeUnsigned16
    Return Me._serverMaxReceivePduSize
  End Function
  Public Sub SetMaxReceivePduSize(ByVal value As TypeUnsigned16)
    Me._serverMaxReceivePduSize = value
  End Sub
  Public Function GetQualityOfService() As TypeInteger8
    Return Me._negotiatedQualityOfService
  End Function
  Public Sub SetQualityOfService(ByVal value As TypeInteger8)
    Me._negotiatedQualityOfService = value
  End Sub
  Public Function GetVaaName() As ObjectName
    Return Me._vaaName
  End Function
  Public Sub SetVaaName(ByVal value As ObjectName)
    Me._vaaName = value
  End Sub

  ''' <summary>
  ''' Starts with the InitiateResponse type byte, which the parse constructor does not consume, so a
  ''' round trip must drop that byte first.
  ''' </summary>
  Public Overrides Function ToBytes() As List(Of Byte)
    Dim res As New List(Of Byte)
    With res
      .Add(PduType.InitiateResponse)
      ' An absent QoS is encoded as a single 0, and a present one as 1 followed by its bytes.
      If _negotiatedQualityOfService IsNot Nothing Then
        .Add(1)
        .AddRange(_negotiatedQualityOfService.Bytes)
      Else
        .Add(0)
      End If
      .AddRange(_negotiatedDlms_version_number.Bytes)
      .AddRange(_negotiatedConformance.Bytes)
      .AddRange(_serverMaxReceivePduSize.Bytes)
      .AddRange(_vaaName.Bytes)
    End With
    Return res
  End Function

  ''' <summary>
  ''' Each field is labelled through ToText, and the final Append leaves no trailing newline.
  ''' </summary>
  Public Overrides Function ToString() As String
    Dim res As New StringBuilder
    With res
      .AppendLine(TextFormatter.ToText(StringResolver.ResolveString(-1299207990), _negotiatedQualityOfService))
      .AppendLine(TextFormatter.ToText(StringResolver.ResolveString(-1299208149), _negotiatedDlms_version_number))
      .AppendLine(TextFormatter.ToText(StringResolver.ResolveString(-1299208187), _negotiatedConformance))
      .AppendLine(TextFormatter.ToText(StringResolver.ResolveString(-1299208087), _serverMaxReceivePduSize))
      .Append(TextFormatter.ToText(StringResolver.ResolveString(-1299208116), _vaaName))
    End With
    Return res.ToString
  End Function
End Class
