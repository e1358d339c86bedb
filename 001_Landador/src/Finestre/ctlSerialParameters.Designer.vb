Namespace Finestre
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctlSerialParameters
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ctlSerialParameters))
        Me.cmbParità = New System.Windows.Forms.ComboBox
        Me.lblParità = New System.Windows.Forms.Label
        Me.cmbStopBits = New System.Windows.Forms.ComboBox
        Me.cmbDataBits = New System.Windows.Forms.ComboBox
        Me.lblDataBits = New System.Windows.Forms.Label
        Me.cmbBaudrate = New System.Windows.Forms.ComboBox
        Me.lblBaudrate = New System.Windows.Forms.Label
        Me.lblStopBits = New System.Windows.Forms.Label
        Me.gbSerialParameters = New System.Windows.Forms.GroupBox
        Me.gbSerialParameters.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmbParità
        '
        Me.cmbParità.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cmbParità, "cmbParità")
        Me.cmbParità.Name = "cmbParità"
        '
        'lblParità
        '
        resources.ApplyResources(Me.lblParità, "lblParità")
        Me.lblParità.Name = "lblParità"
        '
        'cmbStopBits
        '
        resources.ApplyResources(Me.cmbStopBits, "cmbStopBits")
        Me.cmbStopBits.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbStopBits.Name = "cmbStopBits"
        '
        'cmbDataBits
        '
        resources.ApplyResources(Me.cmbDataBits, "cmbDataBits")
        Me.cmbDataBits.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDataBits.Name = "cmbDataBits"
        '
        'lblDataBits
        '
        resources.ApplyResources(Me.lblDataBits, "lblDataBits")
        Me.lblDataBits.Name = "lblDataBits"
        '
        'cmbBaudrate
        '
        Me.cmbBaudrate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cmbBaudrate, "cmbBaudrate")
        Me.cmbBaudrate.Name = "cmbBaudrate"
        '
        'lblBaudrate
        '
        resources.ApplyResources(Me.lblBaudrate, "lblBaudrate")
        Me.lblBaudrate.Name = "lblBaudrate"
        '
        'lblStopBits
        '
        resources.ApplyResources(Me.lblStopBits, "lblStopBits")
        Me.lblStopBits.Name = "lblStopBits"
        '
        'gbSerialParameters
        '
        Me.gbSerialParameters.Controls.Add(Me.cmbBaudrate)
        Me.gbSerialParameters.Controls.Add(Me.cmbParità)
        Me.gbSerialParameters.Controls.Add(Me.lblStopBits)
        Me.gbSerialParameters.Controls.Add(Me.lblParità)
        Me.gbSerialParameters.Controls.Add(Me.lblBaudrate)
        Me.gbSerialParameters.Controls.Add(Me.cmbStopBits)
        Me.gbSerialParameters.Controls.Add(Me.lblDataBits)
        Me.gbSerialParameters.Controls.Add(Me.cmbDataBits)
        resources.ApplyResources(Me.gbSerialParameters, "gbSerialParameters")
        Me.gbSerialParameters.Name = "gbSerialParameters"
        Me.gbSerialParameters.TabStop = False
        '
        'ctlSerialParameters
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.gbSerialParameters)
        Me.Name = "ctlSerialParameters"
        Me.gbSerialParameters.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cmbParità As System.Windows.Forms.ComboBox
    Friend WithEvents lblParità As System.Windows.Forms.Label
    Friend WithEvents cmbStopBits As System.Windows.Forms.ComboBox
    Friend WithEvents cmbDataBits As System.Windows.Forms.ComboBox
    Friend WithEvents lblDataBits As System.Windows.Forms.Label
    Friend WithEvents cmbBaudrate As System.Windows.Forms.ComboBox
    Friend WithEvents lblBaudrate As System.Windows.Forms.Label
    Friend WithEvents lblStopBits As System.Windows.Forms.Label
    Friend WithEvents gbSerialParameters As System.Windows.Forms.GroupBox

End Class
End Namespace
