Namespace Driver
    ''' <summary>
    ''' Stato di connessioni, dispositivi e variabili. I nomi sono anche le chiavi delle immagini
    ''' dell'albero e delle griglie.
    ''' </summary>
    Public Enum StatoEnum
        Disconnesso
        Connesso
        Errore
        Indefinito
        LastKnowValue
    End Enum
End Namespace
