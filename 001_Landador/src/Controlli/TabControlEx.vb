Namespace Controlli

    ''' <summary>
    ''' TabControl che, con Bevel impostato, disegna da sé le linguette a rilievo: bordo 3D,
    ''' immagine della lista (ImageKey o ImageIndex della pagina) e testo; la linguetta
    ''' selezionata ha lo sfondo chiaro e il testo in grassetto.
    ''' </summary>
    Public Class TabControlEx
        Inherits TabControl

#Region " Campi "
        Private mBevel As Boolean
#End Region

#Region " Proprietà "
        ''' <summary>
        ''' True: linguette disegnate a rilievo (DrawMode OwnerDrawFixed); False: disegno normale.
        ''' </summary>
        Public Property Bevel() As Boolean
            Get
                Return mBevel
            End Get
            Set(ByVal value As Boolean)
                mBevel = value
                Me.DrawMode = If(value, TabDrawMode.OwnerDrawFixed, TabDrawMode.Normal)
                Me.Invalidate()
            End Set
        End Property
#End Region

        Protected Overrides Sub OnDrawItem(ByVal e As DrawItemEventArgs)
            If mBevel AndAlso e.Index >= 0 AndAlso e.Index < Me.TabPages.Count Then
                disegnaLinguetta(e.Graphics, e.Bounds, Me.TabPages(e.Index), e.Index = Me.SelectedIndex)
            End If
            MyBase.OnDrawItem(e)
        End Sub

        Private Sub disegnaLinguetta(ByVal g As Graphics, ByVal r As Rectangle, ByVal pagina As TabPage, ByVal selezionata As Boolean)
            Using sfondo As New SolidBrush(If(selezionata, SystemColors.Window, SystemColors.Control))
                g.FillRectangle(sfondo, r)
            End Using
            ControlPaint.DrawBorder3D(g, r, If(selezionata, Border3DStyle.Raised, Border3DStyle.Etched))

            Dim x As Integer = r.Left + 6
            Dim immagine As Image = immagineDi(pagina)
            If Not immagine Is Nothing Then
                g.DrawImage(immagine, x, r.Top + (r.Height - immagine.Height) \ 2, immagine.Width, immagine.Height)
                x += immagine.Width + 4
            End If

            Dim testo As New Rectangle(x, r.Top, Math.Max(0, r.Right - x - 4), r.Height)
            Using f As New Font(Me.Font, If(selezionata, FontStyle.Bold, FontStyle.Regular))
                TextRenderer.DrawText(g, pagina.Text, f, testo, Me.ForeColor,
                                      TextFormatFlags.Left Or TextFormatFlags.VerticalCenter Or TextFormatFlags.EndEllipsis Or TextFormatFlags.SingleLine)
            End Using
        End Sub

        ''' <summary>
        ''' L'immagine della pagina nella lista del controllo, o Nothing.
        ''' </summary>
        Private Function immagineDi(ByVal pagina As TabPage) As Image
            Dim lista As ImageList = Me.ImageList
            If lista Is Nothing Then Return Nothing
            If Not String.IsNullOrEmpty(pagina.ImageKey) AndAlso lista.Images.ContainsKey(pagina.ImageKey) Then Return lista.Images(pagina.ImageKey)
            If pagina.ImageIndex >= 0 AndAlso pagina.ImageIndex < lista.Images.Count Then Return lista.Images(pagina.ImageIndex)
            Return Nothing
        End Function

    End Class

End Namespace
