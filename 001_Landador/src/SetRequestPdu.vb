' Parses and builds the Set-Request APDU: a PDU-type byte, a set-type byte, then one of five
' request bodies. The byte-list constructor reads the set-type byte and checks it against
' SetTypeEnum. It then hands the rest of the list to the matching request class, which parses its
' own fields. ToBytes writes the PDU type and set type ahead of the body's Bytes, and ToString
' casts the body by the same set type. SetType and SubPdu therefore have to describe the same
' variant.
Imports Landador.Driver.Cosem

''' <summary>Set-Request APDU.</summary>
''' <remarks>
''' ============================================================================
''' SetRequest
''' ============================================================================
'''
''' SetRequest = Choice
'''	{
'''     setRequestNormal                     SetRequestNormal,
''' 	setRequestWithFirstDatablock         SetRequestWithFirstDatablock,
''' 	setRequestWithDatablock              SetRequestWithDatablock,
'''     setRequestNormalWithList             SetRequestNormalWithList,
''' 	setRequestWithListAndFirstDatablock  SetRequestWithListAndFirstDatablock
'''	}
'''
''' SetRequestNormal::=
'''	SEQUENCE
'''	{
'''     invoke-id-and-priority Invoke-Id-And-Priority,
'''     cosem-attribute-descriptor Cosem-Attribute-Descriptor,
'''     access-selection Selective-Access-Descriptor OPTIONAL,
'''     value-data    Data
'''	}
'''
''' SetRequestWithFirstDatablock::=
'''	SEQUENCE
'''	{
'''     invoke-id-and-priority Invoke-Id-And-Priority
'''     cosem-attribute-descriptor Cosem-Attribute-Descriptor,
'''     access-selection Selective-Access-Descriptor OPTIONAL,
'''     datablock-SA DataBlock-SA
'''	}
'''
''' SetRequestWithDatablock ::=
''' 	SEQUENCE
'''	{
'''     invoke-id-and-priority Invoke-Id-And-Priority,
'''     datablock-SA DataBlock-SA
'''	}
'''
''' SetRequestNormalWithList ::=
''' 	SEQUENCE
'''	{
'''     invoke-id-and-priority Invoke-Id-And-Priority,
'''     attribute-list,
'''     value-list
'''	}
'''
''' SetRequestWithListAndFirstDatablock::=
''' 	SEQUENCE
'''	{
'''     invoke-id-and-priority Invoke-Id-And-Priority,
'''     attribute-list,
'''     datablock-SA DataBlock-SA
'''	}
'''
''' </remarks>
Friend NotInheritable Class SetRequestPdu
    Inherits Pdu
#Region "Setup"

    ''' <summary>
    ''' Chooses which body class SubPdu holds. The setters below do not keep the two fields in step,
    ''' so callers must set both consistently.
    ''' </summary>
    Protected SetType As SetTypeEnum
    Protected SubPdu As SubPDU

    Public Sub New()
        Me._pduType = Pdu.PduType.SetRequest
    End Sub

    ''' <summary>
    ''' Expects the list to start at the set-type byte, because the PDU-type byte that ToBytes
    ''' writes first is not read here. An empty list makes bytes(0) throw before any check.
    ''' </summary>
    Public Sub New(ByVal bytes As List(Of Byte))
        Me.New()

        Dim typeByte As Byte
        typeByte = bytes(0)

        ' The type byte is removed before dispatch so that each body constructor starts at its
        ' first field, the invoke-id-and-priority.
        bytes.RemoveAt(0)

        ' Values outside SetTypeEnum raise PduException. By then the byte has already been removed
        ' from the caller's list.
        If System.Enum.IsDefined(GetType(SetTypeEnum), typeByte) Then
            Me.SetType = CType(typeByte, SetTypeEnum)

            ' Each defined set type selects exactly one body class, and ToString below relies on
            ' the same pairs.
            Select Case Me.SetType
                Case SetTypeEnum.Normal
                    Me.SubPdu = New NormalSetRequest(bytes)

                Case SetTypeEnum.WithFirstDataBlock
                    Me.SubPdu = New WithFirstDataBlockSetRequest(bytes)

                Case SetTypeEnum.WithDataBlock
                    Me.SubPdu = New WithDataBlockSetRequest(bytes)

                Case SetTypeEnum.NormalWithList
                    Me.SubPdu = New NormalWithListSetRequest(bytes)

                Case SetTypeEnum.WithListAndWithFirstDatablock
                    Me.SubPdu = New WithListAndFirstDataBlockSetRequest(bytes)
            End Select
        Else
            Throw New PduException("Unsupported SetResquest Type: " & typeByte.ToString())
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
    ''' Mirrors the parser but puts the PDU-type byte in front. Feeding this output back into the
    ''' constructor therefore requires dropping that first byte.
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

    ''' <summary>
    ''' Each case casts SubPdu to the class the constructor creates for that set type. A body of any
    ''' other class makes DirectCast throw InvalidCastException.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim strBuilder As New System.Text.StringBuilder()
        With strBuilder
            .AppendLine("Set Type: " & Me.SetType.ToString())
            Select Case Me.SetType
                Case SetTypeEnum.Normal
                    .Append(TextFormatter.ToText(DirectCast(Me.SubPdu, NormalSetRequest).ToString()))
                    Exit Select

                Case SetTypeEnum.WithFirstDataBlock
                    .Append(TextFormatter.ToText(DirectCast(Me.SubPdu, WithFirstDataBlockSetRequest).ToString()))
                    Exit Select

                Case SetTypeEnum.WithDataBlock
                    .Append(TextFormatter.ToText(DirectCast(Me.SubPdu, WithDataBlockSetRequest).ToString()))
                    Exit Select

                Case SetTypeEnum.NormalWithList
                    .Append(TextFormatter.ToText(DirectCast(Me.SubPdu, NormalWithListSetRequest).ToString()))
                    Exit Select

                Case SetTypeEnum.WithListAndWithFirstDatablock
                    .Append(TextFormatter.ToText(DirectCast(Me.SubPdu, WithListAndFirstDataBlockSetRequest).ToString()))
                    Exit Select
            End Select
        End With

        Return strBuilder.ToString()
    End Function

#End Region

End Class
