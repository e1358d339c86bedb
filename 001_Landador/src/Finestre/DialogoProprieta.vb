''' <summary>
''' Base of the property dialogs of part 001 (connection, device, variable, software licence):
''' a column of labelled fields laid out in code, and OK / Cancel. OK calls <see cref="Salva"/>;
''' the dialog closes only when it returns True.
''' </summary>
Friend Class DialogoProprieta
    Inherits System.Windows.Forms.Form

    Protected ReadOnly tlpCampi As TableLayoutPanel
    Protected ReadOnly pnlPulsanti As FlowLayoutPanel
    Friend WithEvents btnOK As Button
    Friend WithEvents btnAnnulla As Button

    Public Sub New()
        tlpCampi = New TableLayoutPanel
        pnlPulsanti = New FlowLayoutPanel
        btnOK = New Button
        btnAnnulla = New Button
        SuspendLayout()
        With tlpCampi
            .Dock = DockStyle.Fill
            .ColumnCount = 2
            .ColumnStyles.Add(New ColumnStyle(SizeType.Absolute, 170))
            .ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 100))
            .Padding = New Padding(8)
            .AutoScroll = True
        End With
        With pnlPulsanti
            .Dock = DockStyle.Bottom
            .FlowDirection = FlowDirection.RightToLeft
            .Height = 40
            .Padding = New Padding(6)
        End With
        btnOK.Text = My.Resources.TestiCommon.btnOK
        btnAnnulla.Text = My.Resources.TestiCommon.btnAnnulla
        btnAnnulla.DialogResult = DialogResult.Cancel
        pnlPulsanti.Controls.Add(btnAnnulla)
        pnlPulsanti.Controls.Add(btnOK)
        Controls.Add(tlpCampi)
        Controls.Add(pnlPulsanti)
        AcceptButton = btnOK
        CancelButton = btnAnnulla
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        ShowInTaskbar = False
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(460, 300)
        ResumeLayout(False)
    End Sub

    ''' <summary>Adds a row: a label and its field (the field fills the second column).</summary>
    Protected Function AggiungiCampo(Of T As Control)(ByVal etichetta As String, ByVal campo As T) As T
        Dim riga As Integer = tlpCampi.RowCount
        tlpCampi.RowCount = riga + 1
        tlpCampi.RowStyles.Add(New RowStyle(SizeType.AutoSize))
        Dim lbl As New Label
        lbl.Text = etichetta
        lbl.AutoSize = True
        lbl.Anchor = AnchorStyles.Left
        campo.Anchor = AnchorStyles.Left Or AnchorStyles.Right
        tlpCampi.Controls.Add(lbl, 0, riga)
        tlpCampi.Controls.Add(campo, 1, riga)
        Return campo
    End Function

    ''' <summary>Adds a control spanning both columns (a group, a row of buttons).</summary>
    Protected Function AggiungiRiga(Of T As Control)(ByVal campo As T) As T
        Dim riga As Integer = tlpCampi.RowCount
        tlpCampi.RowCount = riga + 1
        tlpCampi.RowStyles.Add(New RowStyle(SizeType.AutoSize))
        campo.Anchor = AnchorStyles.Left Or AnchorStyles.Right
        tlpCampi.Controls.Add(campo, 0, riga)
        tlpCampi.SetColumnSpan(campo, 2)
        Return campo
    End Function

    ''' <summary>A NumericUpDown with that range and value (clamped into the range).</summary>
    Protected Shared Function Numero(ByVal minimo As Integer, ByVal massimo As Integer, ByVal valore As Integer) As NumericUpDown
        Dim n As New NumericUpDown
        n.Minimum = minimo
        n.Maximum = massimo
        n.Value = Math.Max(minimo, Math.Min(massimo, valore))
        Return n
    End Function

    ''' <summary>Writes the fields into the model; False keeps the dialog open (the reason is shown).</summary>
    Friend Overridable Function Salva() As Boolean
        Return True
    End Function

    ''' <summary>Shows why the fields can't be saved.</summary>
    Protected Sub Avviso(ByVal testo As String)
        MessageBox.Show(Me, testo, Configurazione.App.Descrizione, MessageBoxButtons.OK, MessageBoxIcon.Warning)
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        If Salva() Then
            DialogResult = DialogResult.OK
        End If
    End Sub

End Class
