Namespace Obis

    ''' <summary>
    ''' Valori speciali del gruppo A (il mezzo) nelle righe di ObisCodes.
    ''' </summary>
    Public Enum GroupAcodes As Byte
        ''' <summary>
        ''' La riga vale per ogni valore di A.
        ''' </summary>
        All = 255
    End Enum

End Namespace
