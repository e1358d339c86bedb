Namespace Driver
    ''' <summary>
    ''' Proprietario delle tag interne (VarInternal): ne fornisce il prefisso dell'ItemID e decide
    ''' le scritture dei client su di esse.
    ''' </summary>
    Public Interface IParentObject
        ReadOnly Property ItemID() As String
        ''' <summary>
        ''' Applica la scrittura di una tag interna; il valore normalizzato torna in value.
        ''' </summary>
        Function WriteVarInternal(ByVal r As VarInternal, ByRef value As Object) As Boolean
    End Interface
End Namespace
