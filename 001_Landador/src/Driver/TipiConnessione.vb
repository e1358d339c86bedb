Namespace Driver
    ''' <summary>
    ''' Canale fisico di una connessione. I valori sono quelli della tabella TipoConnessione dei
    ''' dati di lingua (ResourceDataLoader.TipoConnessioneManager).
    ''' </summary>
    Public Enum TipiConnessione
        ''' <summary>Porta seriale (PortaCOM)</summary>
        Seriale = 0
        ''' <summary>TCP/IP (HostRemoto, PortaRemota)</summary>
        TCP = 1
    End Enum
End Namespace
