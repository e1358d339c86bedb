Namespace Driver
    ''' <summary>
    ''' Testi degli errori OPC DA che il driver scrive nel log quando rifiuta una scrittura.
    ''' </summary>
    Public NotInheritable Class OPCError
        Private Sub New()
        End Sub

        ''' <summary>Tipo del valore non scrivibile sulla variabile (0xC0040004)</summary>
        Public Const OPC_E_BADTYPE As String = "OPC_E_BADTYPE (0xC0040004)"
        ''' <summary>Valore fuori intervallo (0xC004000B)</summary>
        Public Const OPC_E_RANGE As String = "OPC_E_RANGE (0xC004000B)"
    End Class
End Namespace
