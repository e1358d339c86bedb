Namespace Driver
    ''' <summary>
    ''' Protocollo con cui si dialoga con il dispositivo.
    ''' </summary>
    Public Enum ProtocolType
        ''' <summary>IEC 62056-21 (modo C, modo programmazione)</summary>
        IEC = 0
        ''' <summary>DLMS/COSEM su HDLC (IEC 62056-46/-53)</summary>
        DLMS = 1
    End Enum
End Namespace
