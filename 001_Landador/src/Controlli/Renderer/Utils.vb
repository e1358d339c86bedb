Namespace Controlli.Renderer

    ''' <summary>
    ''' Scelta del renderer con cui ToolStripManager disegna menu e barre di tutta l'applicazione.
    ''' </summary>
    Public NotInheritable Class Utils

        Public Enum RendererType
            ''' <summary>Renderer professionale, senza bordi arrotondati.</summary>
            Large
        End Enum

        Private Sub New()
        End Sub

        Public Shared Sub SetManagerRenderer(ByVal tipo As RendererType)
            Select Case tipo
                Case RendererType.Large
                    ToolStripManager.Renderer = New ToolStripProfessionalRenderer() With {.RoundedEdges = False}
            End Select
        End Sub

    End Class

End Namespace
