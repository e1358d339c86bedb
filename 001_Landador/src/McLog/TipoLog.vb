Namespace McLog

    ''' <summary>
    ''' Tipologia di una riga di log, una per ogni metodo Write* di <see cref="Log"/>.
    ''' Attraversa il canale WCF (SendLog), quindi è identica nei due programmi.
    ''' </summary>
    Public Enum TipoLog
        Info = 0
        [Error] = 1
        Trace = 2
        [Exception] = 3
    End Enum

End Namespace
