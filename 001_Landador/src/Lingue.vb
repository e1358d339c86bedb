''' <summary>
''' Lingue dell'interfaccia. Nomi e valori sono gli stessi nelle due parti: il valore viaggia in
''' XML e via WCF.
''' </summary>
Public Enum Lingue
    Italiano = 0
    Inglese = 1
End Enum
