' Stand-in for ComponentOne's C1.Win.C1Input.C1Label (the C1Input library is not served by any package
' registry): a plain Windows Forms Label with the members part 002 sets.

Imports System.Windows.Forms
Imports System.ComponentModel

''' <summary>
''' Etichetta con stile visuale. Senza origine dati il testo è sempre quello impostato, come con
''' TextDetached = True.
''' </summary>
Public Class C1Label
    Inherits Label
    Implements ISupportInitialize

    Private mTextDetached As Boolean
    Private mVisualStyleBaseStyle As VisualStyle = VisualStyle.System

    ''' <summary>
    ''' Se True il testo mostrato è quello impostato e non il valore di un'origine dati.
    ''' </summary>
    Public Property TextDetached() As Boolean
        Get
            Return mTextDetached
        End Get
        Set(ByVal value As Boolean)
            mTextDetached = value
        End Set
    End Property

    ''' <summary>
    ''' Stile visuale di base; l'etichetta tiene i colori impostati dal form.
    ''' </summary>
    Public Property VisualStyleBaseStyle() As VisualStyle
        Get
            Return mVisualStyleBaseStyle
        End Get
        Set(ByVal value As VisualStyle)
            mVisualStyleBaseStyle = value
        End Set
    End Property

    ''' <summary>
    ''' Sospende il layout durante l'inizializzazione del designer.
    ''' </summary>
    Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        Me.SuspendLayout()
    End Sub

    Public Sub EndInit() Implements ISupportInitialize.EndInit
        Me.ResumeLayout(False)
    End Sub

End Class
