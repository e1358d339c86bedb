Namespace Controlli

    ''' <summary>
    ''' Chiave fissa dell'argomento della guida delle opzioni IEC: frmOpzioniIEC la mette nel Tag e
    ''' il pulsante Aiuto la passa a VisualizzaTopic.
    ''' </summary>
    Public NotInheritable Class GuidaOpzioniIEC

        Private Sub New()
        End Sub

        Public Shared ReadOnly Property Argomento() As String
            Get
                Return "HMNU_Dlms_Opzioni_IEC"
            End Get
        End Property

    End Class

End Namespace
