Imports Landador.Controlli

Namespace Finestre
    <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
    Partial Class frmOpzioniIEC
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
        'Può essere modificata in Progettazione finestre di dialogo.
        'Non modificarla nell'editor del codice.
        <System.Diagnostics.DebuggerStepThrough()> _
        Private Sub InitializeComponent()
            Me.components = New System.ComponentModel.Container
            Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmOpzioniIEC))
            Me.BtnApplica = New System.Windows.Forms.Button
            Me.BtnHelp = New System.Windows.Forms.Button
            Me.BtnCancel = New System.Windows.Forms.Button
            Me.BtnOk = New System.Windows.Forms.Button
            Me.TipProvider = New System.Windows.Forms.ToolTip(Me.components)
            Me.CmbMaxRetries = New System.Windows.Forms.ComboBox
            Me.LblDataLabel = New System.Windows.Forms.Label
            Me.LblTimeLabel = New System.Windows.Forms.Label
            Me.LblDateTimeLabel = New System.Windows.Forms.Label
            Me.TxtData = New System.Windows.Forms.TextBox
            Me.TxtTime = New System.Windows.Forms.TextBox
            Me.TxtDateTime = New System.Windows.Forms.TextBox
            Me.Label4 = New System.Windows.Forms.Label
            Me.TxtDelayBetweenMessages = New Landador.Controlli.NumericUpDownEx
            Me.lblDelayBetweenMessages = New System.Windows.Forms.Label
            CType(Me.TxtDelayBetweenMessages, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.SuspendLayout()
            '
            'btnApplica
            '
            resources.ApplyResources(Me.BtnApplica, "btnApplica")
            Me.BtnApplica.Name = "btnApplica"
            Me.TipProvider.SetToolTip(Me.BtnApplica, resources.GetString("btnApplica.ToolTip"))
            '
            'btnHelp
            '
            resources.ApplyResources(Me.BtnHelp, "btnHelp")
            Me.BtnHelp.Name = "btnHelp"
            Me.TipProvider.SetToolTip(Me.BtnHelp, resources.GetString("btnHelp.ToolTip"))
            '
            'btnAnnulla
            '
            resources.ApplyResources(Me.BtnCancel, "btnAnnulla")
            Me.BtnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
            Me.BtnCancel.Name = "btnAnnulla"
            Me.TipProvider.SetToolTip(Me.BtnCancel, resources.GetString("btnAnnulla.ToolTip"))
            '
            'btnOK
            '
            resources.ApplyResources(Me.BtnOk, "btnOK")
            Me.BtnOk.Name = "btnOK"
            Me.TipProvider.SetToolTip(Me.BtnOk, resources.GetString("btnOK.ToolTip"))
            '
            'cmbMaxRetriesOnLRCError
            '
            resources.ApplyResources(Me.CmbMaxRetries, "cmbMaxRetriesOnLRCError")
            Me.CmbMaxRetries.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            Me.CmbMaxRetries.Name = "cmbMaxRetriesOnLRCError"
            Me.TipProvider.SetToolTip(Me.CmbMaxRetries, resources.GetString("cmbMaxRetriesOnLRCError.ToolTip"))
            '
            'lblDataLbl
            '
            resources.ApplyResources(Me.LblDataLabel, "lblDataLbl")
            Me.LblDataLabel.Name = "lblDataLbl"
            Me.TipProvider.SetToolTip(Me.LblDataLabel, resources.GetString("lblDataLbl.ToolTip"))
            '
            'lblTimeLbl
            '
            resources.ApplyResources(Me.LblTimeLabel, "lblTimeLbl")
            Me.LblTimeLabel.Name = "lblTimeLbl"
            Me.TipProvider.SetToolTip(Me.LblTimeLabel, resources.GetString("lblTimeLbl.ToolTip"))
            '
            'lblDateTimeLbl
            '
            resources.ApplyResources(Me.LblDateTimeLabel, "lblDateTimeLbl")
            Me.LblDateTimeLabel.Name = "lblDateTimeLbl"
            Me.TipProvider.SetToolTip(Me.LblDateTimeLabel, resources.GetString("lblDateTimeLbl.ToolTip"))
            '
            'txtData
            '
            resources.ApplyResources(Me.TxtData, "txtData")
            Me.TxtData.Name = "txtData"
            Me.TipProvider.SetToolTip(Me.TxtData, resources.GetString("txtData.ToolTip"))
            '
            'txtTime
            '
            resources.ApplyResources(Me.TxtTime, "txtTime")
            Me.TxtTime.Name = "txtTime"
            Me.TipProvider.SetToolTip(Me.TxtTime, resources.GetString("txtTime.ToolTip"))
            '
            'txtDateTime
            '
            resources.ApplyResources(Me.TxtDateTime, "txtDateTime")
            Me.TxtDateTime.Name = "txtDateTime"
            Me.TipProvider.SetToolTip(Me.TxtDateTime, resources.GetString("txtDateTime.ToolTip"))
            '
            'Label4
            '
            resources.ApplyResources(Me.Label4, "Label4")
            Me.Label4.Name = "Label4"
            Me.TipProvider.SetToolTip(Me.Label4, resources.GetString("Label4.ToolTip"))
            '
            'txtDelayBetweenMessages
            '
            resources.ApplyResources(Me.TxtDelayBetweenMessages, "txtDelayBetweenMessages")
            Me.TxtDelayBetweenMessages.Maximum = New Decimal(New Integer() {500, 0, 0, 0})
            Me.TxtDelayBetweenMessages.Name = "txtDelayBetweenMessages"
            Me.TipProvider.SetToolTip(Me.TxtDelayBetweenMessages, resources.GetString("txtDelayBetweenMessages.ToolTip"))
            '
            'lblDelayBetweenMessages
            '
            resources.ApplyResources(Me.lblDelayBetweenMessages, "lblDelayBetweenMessages")
            Me.lblDelayBetweenMessages.Name = "lblDelayBetweenMessages"
            Me.TipProvider.SetToolTip(Me.lblDelayBetweenMessages, resources.GetString("lblDelayBetweenMessages.ToolTip"))
            '
            'frmOpzioniIEC
            '
            resources.ApplyResources(Me, "$this")
            Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
            Me.Controls.Add(Me.TxtDelayBetweenMessages)
            Me.Controls.Add(Me.lblDelayBetweenMessages)
            Me.Controls.Add(Me.CmbMaxRetries)
            Me.Controls.Add(Me.Label4)
            Me.Controls.Add(Me.TxtDateTime)
            Me.Controls.Add(Me.TxtTime)
            Me.Controls.Add(Me.TxtData)
            Me.Controls.Add(Me.LblDateTimeLabel)
            Me.Controls.Add(Me.LblTimeLabel)
            Me.Controls.Add(Me.LblDataLabel)
            Me.Controls.Add(Me.BtnApplica)
            Me.Controls.Add(Me.BtnHelp)
            Me.Controls.Add(Me.BtnCancel)
            Me.Controls.Add(Me.BtnOk)
            Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
            Me.MaximizeBox = False
            Me.MinimizeBox = False
            Me.Name = "frmOpzioniIEC"
            Me.ShowInTaskbar = False
            Me.Tag = GuidaOpzioniIEC.Argomento
            Me.TipProvider.SetToolTip(Me, resources.GetString("$this.ToolTip"))
            CType(Me.TxtDelayBetweenMessages, System.ComponentModel.ISupportInitialize).EndInit()
            Me.ResumeLayout(False)
            Me.PerformLayout()

        End Sub
        Friend WithEvents BtnApplica As System.Windows.Forms.Button
        Friend WithEvents BtnHelp As System.Windows.Forms.Button
        Friend WithEvents BtnCancel As System.Windows.Forms.Button
        Friend WithEvents BtnOk As System.Windows.Forms.Button
        Friend WithEvents TipProvider As System.Windows.Forms.ToolTip
        Friend WithEvents LblDataLabel As System.Windows.Forms.Label
        Friend WithEvents LblTimeLabel As System.Windows.Forms.Label
        Friend WithEvents LblDateTimeLabel As System.Windows.Forms.Label
        Friend WithEvents TxtData As System.Windows.Forms.TextBox
        Friend WithEvents TxtTime As System.Windows.Forms.TextBox
        Friend WithEvents TxtDateTime As System.Windows.Forms.TextBox
        Friend WithEvents CmbMaxRetries As System.Windows.Forms.ComboBox
        Friend WithEvents Label4 As System.Windows.Forms.Label
        Friend WithEvents TxtDelayBetweenMessages As Landador.Controlli.NumericUpDownEx
        Friend WithEvents lblDelayBetweenMessages As System.Windows.Forms.Label
    End Class
End Namespace
