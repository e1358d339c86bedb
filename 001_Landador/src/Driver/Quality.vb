Namespace Driver
    ''' <summary>
    ''' Qualità di un tag, con i codici OPC DA (passati al server come Short).
    ''' </summary>
    Public Enum Quality As Short
        ''' <summary>Bad, non specificata</summary>
        Bad = &H0
        ''' <summary>Bad, dispositivo non connesso</summary>
        NotConnected = &H8
        ''' <summary>Bad, ultimo valore noto</summary>
        LastKnownValue = &H14
        ''' <summary>Uncertain, non specificata</summary>
        Uncertain = &H40
        ''' <summary>Good, non specificata</summary>
        Good = &HC0
    End Enum
End Namespace
