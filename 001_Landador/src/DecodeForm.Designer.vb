<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DecodeForm
    Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificato in Progettazione Windows Form.  
    'Non modificarlo mediante l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.CloseButton = New System.Windows.Forms.Button()
        Me.InputTextBox = New System.Windows.Forms.TextBox()
        Me.InputLabel = New System.Windows.Forms.Label()
        Me.OutputLabel = New System.Windows.Forms.Label()
        Me.OutputTextBox = New System.Windows.Forms.TextBox()
        Me.DecodeButton = New System.Windows.Forms.Button()
        Me.RemoveParityCheckBox = New System.Windows.Forms.CheckBox()
        Me.PasteButton = New System.Windows.Forms.Button()
        Me.ReadReadoutButton = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'CloseButton
        '
        Me.CloseButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CloseButton.Location = New System.Drawing.Point(853, 476)
        Me.CloseButton.Name = "btnClose"
        Me.CloseButton.Size = New System.Drawing.Size(95, 22)
        Me.CloseButton.TabIndex = 0
        Me.CloseButton.Text = "Chiudi"
        Me.CloseButton.UseVisualStyleBackColor = True
        '
        'InputTextBox
        '
        Me.InputTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.InputTextBox.Location = New System.Drawing.Point(12, 28)
        Me.InputTextBox.Multiline = True
        Me.InputTextBox.Name = "txtInput"
        Me.InputTextBox.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.InputTextBox.Size = New System.Drawing.Size(935, 102)
        Me.InputTextBox.TabIndex = 1
        Me.InputTextBox.Text = "1D 21 81 85 01 82 86 02 01 02"
        '
        'InputLabel
        '
        Me.InputLabel.AutoSize = True
        Me.InputLabel.Location = New System.Drawing.Point(12, 12)
        Me.InputLabel.Name = "lblInput"
        Me.InputLabel.Size = New System.Drawing.Size(70, 13)
        Me.InputLabel.TabIndex = 2
        Me.InputLabel.Text = "In (Esadecim)"
        '
        'OutputLabel
        '
        Me.OutputLabel.AutoSize = True
        Me.OutputLabel.Location = New System.Drawing.Point(13, 139)
        Me.OutputLabel.Name = "lblOutput"
        Me.OutputLabel.Size = New System.Drawing.Size(41, 13)
        Me.OutputLabel.TabIndex = 4
        Me.OutputLabel.Text = "Out (:)"
        '
        'OutputTextBox
        '
        Me.OutputTextBox.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OutputTextBox.Location = New System.Drawing.Point(13, 155)
        Me.OutputTextBox.Multiline = True
        Me.OutputTextBox.Name = "txtOutput"
        Me.OutputTextBox.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.OutputTextBox.Size = New System.Drawing.Size(935, 310)
        Me.OutputTextBox.TabIndex = 3
        '
        'DecodeButton
        '
        Me.DecodeButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.DecodeButton.Location = New System.Drawing.Point(12, 476)
        Me.DecodeButton.Name = "btnDecode"
        Me.DecodeButton.Size = New System.Drawing.Size(95, 22)
        Me.DecodeButton.TabIndex = 5
        Me.DecodeButton.Text = "Decodifica"
        Me.DecodeButton.UseVisualStyleBackColor = True
        '
        'RemoveParityCheckBox
        '
        Me.RemoveParityCheckBox.AutoSize = True
        Me.RemoveParityCheckBox.Location = New System.Drawing.Point(113, 480)
        Me.RemoveParityCheckBox.Name = "chkTogliParity"
        Me.RemoveParityCheckBox.Size = New System.Drawing.Size(79, 17)
        Me.RemoveParityCheckBox.TabIndex = 7
        Me.RemoveParityCheckBox.Text = "Togli parity"
        Me.RemoveParityCheckBox.UseVisualStyleBackColor = True
        '
        'PasteButton
        '
        Me.PasteButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.PasteButton.Location = New System.Drawing.Point(149, 3)
        Me.PasteButton.Name = "btnIncolla"
        Me.PasteButton.Size = New System.Drawing.Size(151, 22)
        Me.PasteButton.TabIndex = 8
        Me.PasteButton.Text = "Incolla da appunti"
        Me.PasteButton.UseVisualStyleBackColor = True
        '
        'ReadReadoutButton
        '
        Me.ReadReadoutButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ReadReadoutButton.Location = New System.Drawing.Point(354, 3)
        Me.ReadReadoutButton.Name = "btnReadReadout"
        Me.ReadReadoutButton.Size = New System.Drawing.Size(151, 22)
        Me.ReadReadoutButton.TabIndex = 9
        Me.ReadReadoutButton.Text = "b++++++"
        Me.ReadReadoutButton.UseVisualStyleBackColor = True
        '
        'DecodeForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(960, 505)
        Me.Controls.Add(Me.ReadReadoutButton)
        Me.Controls.Add(Me.PasteButton)
        Me.Controls.Add(Me.RemoveParityCheckBox)
        Me.Controls.Add(Me.InputTextBox)
        Me.Controls.Add(Me.OutputTextBox)
        Me.Controls.Add(Me.DecodeButton)
        Me.Controls.Add(Me.OutputLabel)
        Me.Controls.Add(Me.InputLabel)
        Me.Controls.Add(Me.CloseButton)
        Me.Font = New System.Drawing.Font("MS Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "CvtHexToBin"
        Me.ShowInTaskbar = False
        Me.Text = "Conversione HEX to BIN"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents CloseButton As System.Windows.Forms.Button
    Friend WithEvents InputTextBox As System.Windows.Forms.TextBox
    Friend WithEvents InputLabel As System.Windows.Forms.Label
    Friend WithEvents OutputLabel As System.Windows.Forms.Label
    Friend WithEvents OutputTextBox As System.Windows.Forms.TextBox
    Friend WithEvents DecodeButton As System.Windows.Forms.Button
    Friend WithEvents RemoveParityCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents PasteButton As System.Windows.Forms.Button
    Friend WithEvents ReadReadoutButton As System.Windows.Forms.Button
End Class
