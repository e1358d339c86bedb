Namespace Testi

    ''' <summary>
    ''' Testi brevi comuni a più finestre (intestazioni delle griglie, stato delle opzioni).
    ''' </summary>
    Public NotInheritable Class TestiComuni

        Public Shared ReadOnly Abilitato As String = "Abilitato"
        Public Shared ReadOnly Disabilitato As String = "Disabilitato"
        Public Shared ReadOnly Active As String = "Attivo"
        Public Shared ReadOnly Nome As String = "Nome"
        Public Shared ReadOnly Descrizione As String = "Descrizione"
        Public Shared ReadOnly Valore As String = "Valore"
        Public Shared ReadOnly Indirizzo As String = "Indirizzo"
        Public Shared ReadOnly TipoDato As String = "Tipo dato"

        Private Sub New()
        End Sub

    End Class

End Namespace
