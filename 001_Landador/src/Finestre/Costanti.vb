Namespace Finestre

    ''' <summary>
    ''' Texts of the stop-bit choices in ctlSerialParameters (StopBitEnum One and Two).
    ''' </summary>
    Friend NotInheritable Class Costanti
        Public Const One As String = "1"
        Public Const Two As String = "2"

        Private Sub New()
        End Sub
    End Class

End Namespace
