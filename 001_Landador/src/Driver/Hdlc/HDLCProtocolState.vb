Namespace Driver.Hdlc

    ''' <summary>
    ''' Mode of the HDLC link (IEC 62056-46): disconnected, or normal response mode after SNRM/UA.
    ''' </summary>
    Public Enum HDLCProtocolState
        NDM = 0
        NRM = 1
    End Enum

End Namespace
