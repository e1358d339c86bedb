Namespace Finestre
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDlmsConformance
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDlmsConformance))
        Me.ApplyButton = New System.Windows.Forms.Button
        Me.btnHelp = New System.Windows.Forms.Button
        Me.CancelButton = New System.Windows.Forms.Button
        Me.OkButton = New System.Windows.Forms.Button
        Me.ToolTipComponent = New System.Windows.Forms.ToolTip(Me.components)
        Me.ReadCheckBox = New System.Windows.Forms.CheckBox
        Me.WriteCheckBox = New System.Windows.Forms.CheckBox
        Me.Attribute0SupportedWithSetCheckBox = New System.Windows.Forms.CheckBox
        Me.UnconfirmedWriteCheckBox = New System.Windows.Forms.CheckBox
        Me.BlockTransferWithSetCheckBox = New System.Windows.Forms.CheckBox
        Me.BlockTransferWithGetCheckBox = New System.Windows.Forms.CheckBox
        Me.chkAttribute0SupportedWithGet = New System.Windows.Forms.CheckBox
        Me.PriorityMgmtSupportedCheckBox = New System.Windows.Forms.CheckBox
        Me.chkEventNotification = New System.Windows.Forms.CheckBox
        Me.SelectiveAccessCheckBox = New System.Windows.Forms.CheckBox
        Me.SetCheckBox = New System.Windows.Forms.CheckBox
        Me.GetCheckBox = New System.Windows.Forms.CheckBox
        Me.ParametrizedAccessCheckBox = New System.Windows.Forms.CheckBox
        Me.InformationReportCheckBox = New System.Windows.Forms.CheckBox
        Me.MultipleReferencesCheckBox = New System.Windows.Forms.CheckBox
        Me.BlockTransferWithActionCheckBox = New System.Windows.Forms.CheckBox
        Me.ActionCheckBox = New System.Windows.Forms.CheckBox
        Me.SuspendLayout()
        '
        'ApplyButton
        '
        resources.ApplyResources(Me.ApplyButton, "btnApplica")
        Me.ApplyButton.Name = "btnApplica"
        '
        'btnHelp
        '
        resources.ApplyResources(Me.btnHelp, "btnHelp")
        Me.btnHelp.Name = "btnHelp"
        '
        'CancelButton
        '
        resources.ApplyResources(Me.CancelButton, "btnAnnulla")
        Me.CancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelButton.Name = "btnAnnulla"
        '
        'OkButton
        '
        resources.ApplyResources(Me.OkButton, "btnOK")
        Me.OkButton.Name = "btnOK"
        '
        'ReadCheckBox
        '
        resources.ApplyResources(Me.ReadCheckBox, "chkRead")
        Me.ReadCheckBox.Name = "chkRead"
        Me.ReadCheckBox.UseVisualStyleBackColor = True
        '
        'WriteCheckBox
        '
        resources.ApplyResources(Me.WriteCheckBox, "chkWrite")
        Me.WriteCheckBox.Name = "chkWrite"
        Me.WriteCheckBox.UseVisualStyleBackColor = True
        '
        'Attribute0SupportedWithSetCheckBox
        '
        resources.ApplyResources(Me.Attribute0SupportedWithSetCheckBox, "chkAttribute0SupportedWithSet")
        Me.Attribute0SupportedWithSetCheckBox.Name = "chkAttribute0SupportedWithSet"
        Me.Attribute0SupportedWithSetCheckBox.UseVisualStyleBackColor = True
        '
        'UnconfirmedWriteCheckBox
        '
        resources.ApplyResources(Me.UnconfirmedWriteCheckBox, "chkUnconfirmedWrite")
        Me.UnconfirmedWriteCheckBox.Name = "chkUnconfirmedWrite"
        Me.UnconfirmedWriteCheckBox.UseVisualStyleBackColor = True
        '
        'BlockTransferWithSetCheckBox
        '
        resources.ApplyResources(Me.BlockTransferWithSetCheckBox, "chkBlockTransferWithSet")
        Me.BlockTransferWithSetCheckBox.Name = "chkBlockTransferWithSet"
        Me.BlockTransferWithSetCheckBox.UseVisualStyleBackColor = True
        '
        'BlockTransferWithGetCheckBox
        '
        resources.ApplyResources(Me.BlockTransferWithGetCheckBox, "chkBlockTransferWithGet")
        Me.BlockTransferWithGetCheckBox.Name = "chkBlockTransferWithGet"
        Me.BlockTransferWithGetCheckBox.UseVisualStyleBackColor = True
        '
        'chkAttribute0SupportedWithGet
        '
        resources.ApplyResources(Me.chkAttribute0SupportedWithGet, "chkAttribute0SupportedWithGet")
        Me.chkAttribute0SupportedWithGet.Name = "chkAttribute0SupportedWithGet"
        Me.chkAttribute0SupportedWithGet.UseVisualStyleBackColor = True
        '
        'PriorityMgmtSupportedCheckBox
        '
        resources.ApplyResources(Me.PriorityMgmtSupportedCheckBox, "chkPriorityMgmtSupported")
        Me.PriorityMgmtSupportedCheckBox.Name = "chkPriorityMgmtSupported"
        Me.PriorityMgmtSupportedCheckBox.UseVisualStyleBackColor = True
        '
        'chkEventNotification
        '
        resources.ApplyResources(Me.chkEventNotification, "chkEventNotification")
        Me.chkEventNotification.Name = "chkEventNotification"
        Me.chkEventNotification.UseVisualStyleBackColor = True
        '
        'SelectiveAccessCheckBox
        '
        resources.ApplyResources(Me.SelectiveAccessCheckBox, "chkSelectiveAccess")
        Me.SelectiveAccessCheckBox.Name = "chkSelectiveAccess"
        Me.SelectiveAccessCheckBox.UseVisualStyleBackColor = True
        '
        'SetCheckBox
        '
        resources.ApplyResources(Me.SetCheckBox, "chkSet")
        Me.SetCheckBox.Name = "chkSet"
        Me.SetCheckBox.UseVisualStyleBackColor = True
        '
        'GetCheckBox
        '
        resources.ApplyResources(Me.GetCheckBox, "chkGet")
        Me.GetCheckBox.Name = "chkGet"
        Me.GetCheckBox.UseVisualStyleBackColor = True
        '
        'ParametrizedAccessCheckBox
        '
        resources.ApplyResources(Me.ParametrizedAccessCheckBox, "chkParametrizedAccess")
        Me.ParametrizedAccessCheckBox.Name = "chkParametrizedAccess"
        Me.ParametrizedAccessCheckBox.UseVisualStyleBackColor = True
        '
        'InformationReportCheckBox
        '
        resources.ApplyResources(Me.InformationReportCheckBox, "chkInformationReport")
        Me.InformationReportCheckBox.Name = "chkInformationReport"
        Me.InformationReportCheckBox.UseVisualStyleBackColor = True
        '
        'MultipleReferencesCheckBox
        '
        resources.ApplyResources(Me.MultipleReferencesCheckBox, "chkMultipleReferences")
        Me.MultipleReferencesCheckBox.Name = "chkMultipleReferences"
        Me.MultipleReferencesCheckBox.UseVisualStyleBackColor = True
        '
        'BlockTransferWithActionCheckBox
        '
        resources.ApplyResources(Me.BlockTransferWithActionCheckBox, "chkBlockTransferWithAction")
        Me.BlockTransferWithActionCheckBox.Name = "chkBlockTransferWithAction"
        Me.BlockTransferWithActionCheckBox.UseVisualStyleBackColor = True
        '
        'ActionCheckBox
        '
        resources.ApplyResources(Me.ActionCheckBox, "chkAction")
        Me.ActionCheckBox.Name = "chkAction"
        Me.ActionCheckBox.UseVisualStyleBackColor = True
        '
        'frmDlmsConformance
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ActionCheckBox)
        Me.Controls.Add(Me.chkEventNotification)
        Me.Controls.Add(Me.SelectiveAccessCheckBox)
        Me.Controls.Add(Me.SetCheckBox)
        Me.Controls.Add(Me.GetCheckBox)
        Me.Controls.Add(Me.ParametrizedAccessCheckBox)
        Me.Controls.Add(Me.InformationReportCheckBox)
        Me.Controls.Add(Me.MultipleReferencesCheckBox)
        Me.Controls.Add(Me.BlockTransferWithActionCheckBox)
        Me.Controls.Add(Me.BlockTransferWithSetCheckBox)
        Me.Controls.Add(Me.BlockTransferWithGetCheckBox)
        Me.Controls.Add(Me.chkAttribute0SupportedWithGet)
        Me.Controls.Add(Me.PriorityMgmtSupportedCheckBox)
        Me.Controls.Add(Me.Attribute0SupportedWithSetCheckBox)
        Me.Controls.Add(Me.UnconfirmedWriteCheckBox)
        Me.Controls.Add(Me.WriteCheckBox)
        Me.Controls.Add(Me.ReadCheckBox)
        Me.Controls.Add(Me.ApplyButton)
        Me.Controls.Add(Me.btnHelp)
        Me.Controls.Add(Me.CancelButton)
        Me.Controls.Add(Me.OkButton)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmDlmsConformance"
        Me.ShowInTaskbar = False
        Me.Tag = "HMNU_Dlms_Conformance_Param"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ApplyButton As System.Windows.Forms.Button
    Friend WithEvents btnHelp As System.Windows.Forms.Button
    Friend WithEvents CancelButton As System.Windows.Forms.Button
    Friend WithEvents OkButton As System.Windows.Forms.Button
    Friend WithEvents ToolTipComponent As System.Windows.Forms.ToolTip
    Friend WithEvents ReadCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents WriteCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents Attribute0SupportedWithSetCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents UnconfirmedWriteCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents BlockTransferWithSetCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents BlockTransferWithGetCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents chkAttribute0SupportedWithGet As System.Windows.Forms.CheckBox
    Friend WithEvents PriorityMgmtSupportedCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents chkEventNotification As System.Windows.Forms.CheckBox
    Friend WithEvents SelectiveAccessCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents SetCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents GetCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ParametrizedAccessCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents InformationReportCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents MultipleReferencesCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents BlockTransferWithActionCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ActionCheckBox As System.Windows.Forms.CheckBox
End Class
End Namespace
