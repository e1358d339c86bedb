Namespace McLog

    ''' <summary>
    ''' Finestra (costruita in codice) che modifica una copia di ImpostazioniLog; con OK la copia
    ''' aggiornata è in <see cref="Impostazioni"/>.
    ''' </summary>
    Friend Class frmImpostazioniLog
        Inherits Form

#Region "Variabili Private"
        ''' <summary>
        ''' The instance received from the caller, edited in place by btnOK_Click;
        ''' Log.ShowSettingForm passes a clone, so Cancel leaves the settings in use untouched.
        ''' </summary>
        Private ReadOnly mImpostazioni As ImpostazioniLog
        Private ReadOnly chkInfo As New CheckBox With {.Text = "Informazioni"}
        Private ReadOnly chkErrori As New CheckBox With {.Text = "Errori"}
        Private ReadOnly chkTrace As New CheckBox With {.Text = "Trace"}
        Private ReadOnly chkEccezioni As New CheckBox With {.Text = "Eccezioni"}
        Private ReadOnly lblMaxRighe As New Label With {.Text = "Righe massime (0 = nessun limite)", .AutoSize = True}
        Private ReadOnly nudMaxRighe As New NumericUpDown With {.Minimum = 0, .Maximum = 1000000, .Width = 90}
        Private ReadOnly chkFile As New CheckBox With {.Text = "Scrivi su file"}
        ''' <summary>
        ''' WithEvents so that btnOK_Click runs on click; the handler runs before ShowDialog
        ''' returns, so the copy is already filled when the caller reads Impostazioni.
        ''' </summary>
        Private WithEvents btnOK As New Button With {.Text = "OK", .DialogResult = DialogResult.OK}
        Private ReadOnly btnAnnulla As New Button With {.Text = "Annulla", .DialogResult = DialogResult.Cancel}
#End Region

        Public Sub New(ByVal titolo As String, ByVal impostazioni As ImpostazioniLog,
                       ByVal abilitaInfo As Boolean, ByVal abilitaErrori As Boolean, ByVal abilitaTrace As Boolean,
                       ByVal abilitaEccezioni As Boolean, ByVal abilitaMaxRighe As Boolean, ByVal abilitaFile As Boolean)
            mImpostazioni = impostazioni
            Me.Text = titolo
            Me.FormBorderStyle = FormBorderStyle.FixedDialog
            Me.StartPosition = FormStartPosition.CenterParent
            Me.MinimizeBox = False
            Me.MaximizeBox = False
            Me.ShowInTaskbar = False
            Me.ClientSize = New Size(280, 230)

            ' Four checkboxes stacked 26 pixels apart from y = 12 leave y = 116, so the label
            ' lands at 120, the NumericUpDown at 140 and chkFile at 170, above the buttons at 190.
            Dim y As Integer = 12
            For Each chk As CheckBox In New CheckBox() {chkInfo, chkErrori, chkTrace, chkEccezioni}
                chk.SetBounds(16, y, 240, 22)
                y += 26
            Next
            lblMaxRighe.Location = New Point(16, y + 4)
            nudMaxRighe.Location = New Point(16, y + 24)
            chkFile.SetBounds(16, y + 54, 240, 22)
            btnOK.SetBounds(108, 190, 75, 26)
            btnAnnulla.SetBounds(192, 190, 75, 26)
            Me.Controls.AddRange(New Control() {chkInfo, chkErrori, chkTrace, chkEccezioni, lblMaxRighe, nudMaxRighe, chkFile, btnOK, btnAnnulla})
            Me.AcceptButton = btnOK
            Me.CancelButton = btnAnnulla

            chkInfo.Checked = impostazioni.ScriviInfo
            chkErrori.Checked = impostazioni.ScriviErrori
            chkTrace.Checked = impostazioni.ScriviTrace
            chkEccezioni.Checked = impostazioni.ScriviEccezioni
            ' NumericUpDown.Value rejects values outside Minimum and Maximum, so the value is
            ' clamped first. A negative MaxRighe (no limit) shows as 0, which also means no limit,
            ' and 2,000,000 shows as 1,000,000 and is saved that way on OK.
            nudMaxRighe.Value = Math.Max(0, Math.Min(impostazioni.MaxRighe, CInt(nudMaxRighe.Maximum)))
            chkFile.Checked = impostazioni.ScriviSuFile

            ' Disabling only blocks editing: btnOK_Click still copies every control back, so a
            ' disabled option keeps its loaded value.
            chkInfo.Enabled = abilitaInfo
            chkErrori.Enabled = abilitaErrori
            chkTrace.Enabled = abilitaTrace
            chkEccezioni.Enabled = abilitaEccezioni
            lblMaxRighe.Enabled = abilitaMaxRighe
            nudMaxRighe.Enabled = abilitaMaxRighe
            chkFile.Enabled = abilitaFile
        End Sub

        ''' <summary>
        ''' Le impostazioni modificate (valide dopo OK).
        ''' </summary>
        Public ReadOnly Property Impostazioni() As ImpostazioniLog
            Get
                ' Same object passed to the constructor; after Cancel it still holds the values it
                ' came in with.
                Return mImpostazioni
            End Get
        End Property

        Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
            mImpostazioni.ScriviInfo = chkInfo.Checked
            mImpostazioni.ScriviErrori = chkErrori.Checked
            mImpostazioni.ScriviTrace = chkTrace.Checked
            mImpostazioni.ScriviEccezioni = chkEccezioni.Checked
            ' Value is a Decimal kept between 0 and 1,000,000, so CInt cannot overflow.
            mImpostazioni.MaxRighe = CInt(nudMaxRighe.Value)
            mImpostazioni.ScriviSuFile = chkFile.Checked
        End Sub

    End Class

End Namespace
