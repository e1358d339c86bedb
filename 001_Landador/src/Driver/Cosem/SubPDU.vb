Imports System.Xml.Serialization

Namespace Driver.Cosem

    ''' <summary>
    ''' Kind of a sub-PDU. It only tells the classes apart; it is never written on the wire.
    ''' </summary>
    Public Enum SubPduType
        Undefined = 0
        AttributeId
        AuthenticationValue
        BerBitStr
        BitStr
        BlockNumberAccess
        CaptureObject
        ClassId
        DataBlockG
        DataBlockGResult
        DataBlockSA
        GetDataResult
        GetRequestNext
        GetRequestNormal
        GetRequestWithList
        GetResponseNormal
        GetResponseWithDataBlock
        GetResponseWithList
        SetRequestNormal
        SetRequestNormalWithList
        SetRequestWithDataBlock
        SetRequestWithFirstDataBlock
        SetRequestWithListAndWithFirstDatablock
        SetResponseForDataBlock
        SetResponseForLastDataBlock
        SetResponseForLastDataBlockWithList
        SetResponseNormal
        SetResponseWithList
        SingleWriteResponse
        WriteDataBlockAccess
        OctetString
        VisibleString
        TypeBoolean
        TypeUnsigned8
        TypeUnsigned16
        TypeUnsigned32
        TypeUnsigned64
        TypeInteger8
        TypeInteger16
        TypeInteger32
        TypeInteger64
        TypeEnum
        TypeFloat32
        TypeFloat64
        TypeDateTime
        TypeDate
        TypeTime
        DataAccessResult
        ObjectName
        InstanceId
        SequenceArray
        SequenceStructure
        ParametrisedAccess
        ReadDataBlockAccess
        RangeDescriptor
    End Enum

    ''' <summary>
    ''' Base of every encodable part of a PDU. Bytes is the A-XDR encoding of the value without the
    ''' Data CHOICE tag (Cosem.Data writes the tag). A parsing constructor New(List(Of Byte)) of a
    ''' subclass consumes its bytes from the front of the shared list. The value classes a Data
    ''' can hold are listed for XmlSerializer (ProfileGeneric.Buffer is saved with the project).
    ''' </summary>
    <XmlInclude(GetType(SequenceArray)), XmlInclude(GetType(SequenceStructure)), XmlInclude(GetType(OctetString)), _
     XmlInclude(GetType(VisibleString)), XmlInclude(GetType(BitStr)), XmlInclude(GetType(TypeBoolean)), _
     XmlInclude(GetType(TypeUnsigned8)), XmlInclude(GetType(TypeUnsigned16)), XmlInclude(GetType(TypeUnsigned32)), _
     XmlInclude(GetType(TypeUnsigned64)), XmlInclude(GetType(TypeInteger8)), XmlInclude(GetType(TypeInteger16)), _
     XmlInclude(GetType(TypeInteger32)), XmlInclude(GetType(TypeInteger64)), XmlInclude(GetType(TypeEnum)), _
     XmlInclude(GetType(TypeFloat32)), XmlInclude(GetType(TypeFloat64)), XmlInclude(GetType(TypeDateTime)), _
     XmlInclude(GetType(TypeDate)), XmlInclude(GetType(TypeTime))> _
    Public MustInherit Class SubPDU
        Protected mSubPduType As SubPduType

#Region "Costruttori"
        Public Sub New()
            mSubPduType = SubPduType.Undefined
        End Sub

        Public Sub New(ByVal kind As SubPduType)
            mSubPduType = kind
        End Sub
#End Region

        Public MustOverride ReadOnly Property Bytes() As List(Of Byte)

        Public MustOverride Function GetValue() As Object

    End Class

End Namespace
