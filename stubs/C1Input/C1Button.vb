' Stand-in for ComponentOne's C1.Win.C1Input.C1Button (the C1Input library is not served by any package
' registry): a plain Windows Forms Button with the one member part 002 sets.

Imports System.Windows.Forms
Imports System.Drawing

''' <summary>
''' Pulsante con stile visuale. Lo stile Office2007Blue dà al pulsante lo sfondo azzurro di quello
''' stile; System lascia l'aspetto del sistema.
''' </summary>
Public Class C1Button
    Inherits Button

    Private mVisualStyleBaseStyle As VisualStyle = VisualStyle.System

    ''' <summary>
    ''' Stile visuale di base del pulsante.
    ''' </summary>
    Public Property VisualStyleBaseStyle() As VisualStyle
        Get
            Return mVisualStyleBaseStyle
        End Get
        Set(ByVal value As VisualStyle)
            mVisualStyleBaseStyle = value
            If value = VisualStyle.Office2007Blue Then
                Me.BackColor = Color.FromArgb(221, 236, 254)
            Else
                Me.UseVisualStyleBackColor = True
            End If
        End Set
    End Property

End Class
