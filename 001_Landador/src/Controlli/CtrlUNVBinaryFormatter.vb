Namespace Controlli

    ''' <summary>
    ''' Chiave fissa dell'argomento della guida delle opzioni IEC: frmOpzioniIEC la mette nel Tag e
    ''' il pulsante Aiuto la passa a VisualizzaTopic.
    ''' </summary>
    Public NotInheritable Class CtrlUNVBinaryFormatter

        Private Sub New()
        End Sub

        Public Shared ReadOnly Property Guid() As String
            Get
                Return "HMNU_Dlms_Opzioni_IEC"
            End Get
        End Property

    End Class

End Namespace
