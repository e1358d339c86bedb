Namespace Driver

    ''' <summary>
    ''' Data type code of a variable (Variabile.TipoDati, the ObisDS rows' type codes). The codes up
    ''' to 27 are the A-XDR tags of the Data CHOICE and the Array* codes the typed arrays, numbered
    ''' as Cosem.Data.DataType, so CByte(Element.DataType) can be stored and compared here. The
    ''' other members are display formats of octet strings and other values, with codes from 110
    ''' that no tag uses.
    ''' </summary>
    Public Enum ProtocolDataType As Integer
        NullData = Cosem.Data.DataType.NullData
        SequenceArray = Cosem.Data.DataType.SequenceArray
        SequenceStructure = Cosem.Data.DataType.SequenceStructure
        TypeBoolean = Cosem.Data.DataType.TypeBoolean
        BitString = Cosem.Data.DataType.BitString
        TypeInteger32 = Cosem.Data.DataType.TypeInteger32
        TypeUnsigned32 = Cosem.Data.DataType.TypeUnsigned32
        OctetString = Cosem.Data.DataType.OctetString
        TypeVisibleString = Cosem.Data.DataType.VisibleString
        ''' <summary>The same code as TypeVisibleString (visible-string, tag 10).</summary>
        VisibleString = Cosem.Data.DataType.VisibleString
        TypeInteger8 = Cosem.Data.DataType.TypeInteger8
        TypeInteger16 = Cosem.Data.DataType.TypeInteger16
        TypeUnsigned8 = Cosem.Data.DataType.TypeUnsigned8
        TypeUnsigned16 = Cosem.Data.DataType.TypeUnsigned16
        TypeInteger64 = Cosem.Data.DataType.TypeInteger64
        TypeUnsigned64 = Cosem.Data.DataType.TypeUnsigned64
        TypeEnum = Cosem.Data.DataType.TypeEnum
        TypeFloat32 = Cosem.Data.DataType.TypeFloat32
        TypeFloat64 = Cosem.Data.DataType.TypeFloat64
        TypeDateTime = Cosem.Data.DataType.TypeDateTime
        TypeDate = Cosem.Data.DataType.TypeDate
        TypeTime = Cosem.Data.DataType.TypeTime
        ArrayUnsigned8 = Cosem.Data.DataType.ArrayUnsigned8
        ArrayUnsigned16 = Cosem.Data.DataType.ArrayUnsigned16
        ArrayUnsigned32 = Cosem.Data.DataType.ArrayUnsigned32
        ArrayUnsigned64 = Cosem.Data.DataType.ArrayUnsigned64
        ArrayInteger8 = Cosem.Data.DataType.ArrayInteger8
        ArrayInteger16 = Cosem.Data.DataType.ArrayInteger16
        ArrayInteger32 = Cosem.Data.DataType.ArrayInteger32
        ArrayInteger64 = Cosem.Data.DataType.ArrayInteger64
        ''' <summary>A signed integer of the IEC readout (written as Integer).</summary>
        UTypeInteger = 110
        CosemDateFormat = 111
        CosemTimeFormat = 112
        CosemDateTimeFormat = 113
        ObisCode = 114
        ScalerUnit = 115
        CaptureObjects = 116
        SortObject = 117
        StatusMask = 118
    End Enum

End Namespace
