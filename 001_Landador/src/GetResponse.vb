' Models a get-response PDU. A selector byte after the PDU tag picks one of three sub-PDU types,
' and that sub-PDU parses the rest of the byte list. ToBytes writes the tag, the selector and the
' payload bytes. ToString casts the payload back to the type the selector names, so the selector
' and the payload must agree.
Option Explicit On
Option Strict On

Imports System.Text
Imports Landador.Driver.Cosem

Friend NotInheritable Class GetResponse
    Inherits Pdu

    Protected mGetType As GetTypeEnum

    Protected mSubPDU As SubPDU

    Public Sub New()
        _pduType = Pdu.PduType.GetResponse
    End Sub

    ''' <summary>
    ''' b starts after the PDU tag. The selector byte is removed first, and the shortened list is
    ''' then handed to the chosen sub-PDU.
    ''' </summary>
    Public Sub New(ByVal b As List(Of Byte))

        Me.New()

        Dim selector As Byte = b(0)

        b.RemoveAt(0)

        If ([Enum].IsDefined(GetType(GetTypeEnum), selector) = False) Then

            Throw New PduException(StringResolver.ResolveString(-1299212492) + selector.ToString())
        Else
            Me.mGetType = CType(selector, GetTypeEnum)

            Select Case (Me.mGetType)

                Case GetTypeEnum.Normal
                    Me.mSubPDU = New GetResponseNormalPdu(b)

                Case GetTypeEnum.Next
                    ' The Next selector is paired with the data-block response type, not with a
                    ' separate next-response type.
                    Me.mSubPDU = New GetResponseDataBlockPdu(b)

                Case GetTypeEnum.WithList
                    Me.mSubPDU = New GetResponseWithListPdu(b)

            End Select
        End If
    End Sub

    Public Function GetSelector() As GetTypeEnum

        Return Me.mGetType
    End Function

    Public Sub SetSelector(ByVal value As GetTypeEnum)

        Me.mGetType = value
    End Sub


    Public Function GetPayload() As SubPDU

        Return Me.mSubPDU
    End Function

    ''' <summary>
    ''' The selector and the payload are set independently. If they do not match, ToBytes writes the
    ''' mismatched pair as is, and ToString throws InvalidCastException.
    ''' </summary>
    Public Sub SetPayload(ByVal value As SubPDU)

        Me.mSubPDU = value
    End Sub


    ''' <summary>
    ''' Unlike ConfirmedServiceError, the tag here comes from _pduType as set by the constructor.
    ''' mSubPDU must not be Nothing when this runs.
    ''' </summary>
    Public Overrides Function ToBytes() As List(Of Byte)

        Dim result As New List(Of Byte)
        With result

            .Add(CType(Me._pduType, Byte))
            .Add(CType(Me.mGetType, Byte))
            .AddRange(Me.mSubPDU.Bytes)
        End With

        Return result
    End Function

    Public Overrides Function ToString() As String

        Dim result As New StringBuilder()
        With result

            .AppendLine(StringResolver.ResolveString(-1299212530) + Me.mGetType.ToString())

            Select Case (Me.mGetType)

                Case GetTypeEnum.Normal

                    .Append(TextFormatter.ToText(CType(Me.mSubPDU, GetResponseNormalPdu).ToString()))

                Case GetTypeEnum.Next
                    .Append(TextFormatter.ToText(CType(Me.mSubPDU, GetResponseDataBlockPdu).ToString()))

                Case GetTypeEnum.WithList
                    .Append(TextFormatter.ToText(CType(Me.mSubPDU, GetResponseWithListPdu).ToString()))
            End Select
        End With

        Return result.ToString()
    End Function
End Class
