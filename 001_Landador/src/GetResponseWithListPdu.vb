Imports System.Text
Imports Landador.Driver.Cosem

''' <summary>
''' Sub-PDU of type GetResponseWithList, made of an invoke id/priority part followed by an
''' AccessEntryList payload.
''' </summary>
Friend NotInheritable Class GetResponseWithListPdu
  Inherits SubPDU

  Private _invokeIdAndPriority As InvokeIdAndPriority
  Private _payload As AccessEntryList

  Sub New()
    MyBase.New(SubPduType.GetResponseWithList)
  End Sub

  ''' <summary>
  ''' Parses in wire order from the same list: the invoke id and priority first, then the entry
  ''' list. This order must match the order Bytes writes.
  ''' </summary>
  Sub New(ByVal resp As List(Of Byte))
    MyClass.New()
    _invokeIdAndPriority = New InvokeIdAndPriority(resp)
    _payload = New AccessEntryList(resp)
  End Sub

  Public Function GetInvokeIdAndPriority() As InvokeIdAndPriority
    Return _invokeIdAndPriority
  End Function

  Public Sub SetInvokeIdAndPriority(ByVal value As InvokeIdAndPriority)
    _invokeIdAndPriority = value
  End Sub

  Public Function GetPayload() As AccessEntryList
    Return _payload
  End Function

  Public Sub SetPayload(ByVal value As AccessEntryList)
    _payload = value
  End Sub

  ''' <summary>
  ''' Emits only the invoke id/priority bytes followed by the payload bytes, with no type byte of
  ''' its own. Both parts must be set before reading this, because the parameterless constructor
  ''' leaves them Nothing.
  ''' </summary>
  Public Overrides ReadOnly Property Bytes() As System.Collections.Generic.List(Of Byte)
    Get
      Dim Retval As New List(Of Byte)
      With Retval
        .AddRange(_invokeIdAndPriority.Bytes)
        .AddRange(_payload.ToBytes())
      End With
      Return Retval
    End Get
  End Property

  Public Overrides Function ToString() As String
    Dim retval As New StringBuilder
    With retval
      .AppendLine(TextFormatter.ToText(StringResolver.ResolveString(-1299212308), _invokeIdAndPriority))
      .AppendLine(TextFormatter.ToText(StringResolver.ResolveString(-1299213277), _payload))
    End With
    Return retval.ToString
  End Function

  ''' <summary>
  ''' Returns Nothing, since this sub-PDU exposes no single value.
  ''' </summary>
  Public Overrides Function GetValue() As Object
    Return Nothing
  End Function

End Class
