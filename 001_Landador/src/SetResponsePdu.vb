' Parses and builds the Set-Response APDU: a PDU-type byte, a set-type byte, then a response body
' chosen by that set type. The constructor reads and removes the set-type byte and passes the rest
' of the list to the body class mapped to it. ToBytes writes the PDU type, the set type and the
' body bytes, and ToString casts the body using the same mapping. Whoever sets SetType and SubPdu
' therefore has to keep them consistent.
Imports Landador.Driver.Cosem

''' <summary>Set-Response APDU.</summary>
''' <remarks>
''' ============================================================================
''' SetResponse
''' ============================================================================
'''
''' Set type                         Response
''' --------------------------------------------------------------------------
''' Normal                           invoke-id-and-priority, result
''' WithFirstDataBlock               invoke-id-and-priority, block-number
''' WithDataBlock                    invoke-id-and-priority, result, block-number
''' NormalWithList                   invoke-id-and-priority, result list, block-number
''' WithListAndWithFirstDatablock    invoke-id-and-priority, result list
'''
''' </remarks>
Friend NotInheritable Class SetResponsePdu
    Inherits Pdu
#Region "Setup"

    ''' <summary>
    ''' Chooses the body class. The setters do not keep it in step with SubPdu.
    ''' </summary>
    Protected SetType As SetTypeEnum
    Protected SubPdu As SubPDU

    Public Sub New()
        Me._pduType = Pdu.PduType.SetResponse
    End Sub

    ''' <summary>
    ''' Expects the list to begin at the set-type byte, because the PDU-type byte written by ToBytes
    ''' is not consumed here. An empty list throws from bytes(0).
    ''' </summary>
    Public Sub New(ByVal bytes As List(Of Byte))
        Me.New()

        Dim typeByte As Byte
        typeByte = bytes(0)

        bytes.RemoveAt(0)

        If System.Enum.IsDefined(GetType(SetTypeEnum), typeByte) Then
            Me.SetType = CType(typeByte, SetTypeEnum)

            ' Each set type maps to one response class. Normal goes to NormalSetResponse,
            ' WithFirstDataBlock to DataBlockSetResponse, WithDataBlock to
            ' LastDataBlockSetResponse, NormalWithList to LastDataBlockWithListSetResponse, and
            ' WithListAndWithFirstDatablock to WithListSetResponse. ToString relies on the same
            ' pairs.
            Select Case Me.SetType
                Case SetTypeEnum.Normal
                    Me.SubPdu = New NormalSetResponse(bytes)

                Case SetTypeEnum.WithFirstDataBlock
                    Me.SubPdu = New DataBlockSetResponse(bytes)

                Case SetTypeEnum.WithDataBlock
                    Me.SubPdu = New LastDataBlockSetResponse(bytes)

                Case SetTypeEnum.NormalWithList
                    Me.SubPdu = New LastDataBlockWithListSetResponse(bytes)

                Case SetTypeEnum.WithListAndWithFirstDatablock
                    Me.SubPdu = New WithListSetResponse(bytes)
            End Select
        Else
            ' Undefined values raise PduException after the byte has already been removed from the
            ' caller's list.
            Throw New PduException("Unsupported SetResponse Type: " & typeByte.ToString())
        End If
    End Sub

#End Region

#Region "Properties"

    Public Function GetSetType() As SetTypeEnum
        Return Me.SetType
    End Function

    Public Sub SetSetType(ByVal value As SetTypeEnum)
        Me.SetType = value
    End Sub

    Public Function GetSubPdu() As SubPDU
        Return Me.SubPdu
    End Function

    Public Sub SetSubPdu(ByVal value As SubPDU)
        Me.SubPdu = value
    End Sub

    ''' <summary>
    ''' Output starts with the PDU-type byte, so feeding it back to the constructor requires
    ''' dropping that byte first.
    ''' </summary>
    Public Overrides Function ToBytes() As List(Of Byte)
        Dim bytes As New List(Of Byte)()
        With bytes
            .Add(CByte(Me._pduType))
            .Add(CByte(Me.SetType))
            .AddRange(Me.SubPdu.Bytes)
        End With

        Return bytes
    End Function

#End Region

#Region "Methods"

    Public Overrides Function ToString() As String
        Dim strBuilder As New System.Text.StringBuilder()
        With strBuilder
            ' type
            .AppendLine("Set Type: " & Me.SetType.ToString())

            ' A body whose class does not match the pair for SetType makes DirectCast throw
            ' InvalidCastException.
            Select Case Me.SetType
                Case SetTypeEnum.Normal
                    .Append(TextFormatter.ToText(DirectCast(Me.SubPdu, NormalSetResponse).ToString()))
                    Exit Select

                Case SetTypeEnum.WithFirstDataBlock
                    .Append(TextFormatter.ToText(DirectCast(Me.SubPdu, DataBlockSetResponse).ToString()))
                    Exit Select

                Case SetTypeEnum.WithDataBlock
                    .Append(TextFormatter.ToText(DirectCast(Me.SubPdu, LastDataBlockSetResponse).ToString()))
                    Exit Select

                Case SetTypeEnum.NormalWithList
                    .Append(TextFormatter.ToText(DirectCast(Me.SubPdu, LastDataBlockWithListSetResponse).ToString()))
                    Exit Select

                Case SetTypeEnum.WithListAndWithFirstDatablock
                    .Append(TextFormatter.ToText(DirectCast(Me.SubPdu, WithListSetResponse).ToString()))
                    Exit Select
            End Select
        End With

        Return strBuilder.ToString()
    End Function

#End Region

End Class
