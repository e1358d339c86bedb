Namespace Driver
    ''' <summary>
    ''' Una voce pubblicata come tag OPC (Variabile, VarInternal). ServerOPC crea il tag con
    ''' ItemID, Value e IsWritable, ne conserva l'Handle e gira al tag le scritture dei client.
    ''' </summary>
    Public Interface IVariable
        ''' <summary>
        ''' Scrittura richiesta da un client OPC; False se il valore è rifiutato.
        ''' </summary>
        Function WriteValue(ByRef value As Object) As Boolean
        ''' <summary>
        ''' True mentre almeno un client ha richiesto il tag.
        ''' </summary>
        Property Subscribed() As Boolean
        ReadOnly Property IsWritable() As Boolean
        ''' <summary>
        ''' Nome del tag nel server OPC; vuoto finché la voce non ha un percorso completo.
        ''' </summary>
        ReadOnly Property ItemID() As String
        ''' <summary>
        ''' Handle del tag nel server: 0 se non registrato, -1 se la creazione è fallita.
        ''' </summary>
        Property Handle() As Integer
        Property Value() As Object
    End Interface
End Namespace
