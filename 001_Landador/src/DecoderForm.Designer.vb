<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DecoderForm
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
        Me.btnClose = New System.Windows.Forms.Button
        Me.txtInput = New System.Windows.Forms.TextBox
        Me.lblInput = New System.Windows.Forms.Label
        Me.lblOutput = New System.Windows.Forms.Label
        Me.txtOutput = New System.Windows.Forms.TextBox
        Me.btnDecode = New System.Windows.Forms.Button
        Me.chkOnlyCosem = New System.Windows.Forms.CheckBox
        Me.btnInputCopy = New System.Windows.Forms.Button
        Me.btnOutputCopy = New System.Windows.Forms.Button
        Me.btnTest = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.Location = New System.Drawing.Point(853, 476)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(95, 22)
        Me.btnClose.TabIndex = 0
        Me.btnClose.Text = "关闭(&Close)"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'txtInput
        '
        Me.txtInput.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtInput.Location = New System.Drawing.Point(12, 28)
        Me.txtInput.Multiline = True
        Me.txtInput.Name = "txtInput"
        Me.txtInput.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtInput.Size = New System.Drawing.Size(935, 102)
        Me.txtInput.TabIndex = 1
        Me.txtInput.Text = "01000196000F19990831140000F4026316B93D2601020A0C001A0F8437200005021200050407120007"& _
            "02120000000500583ACF0A0000410000887D1A1FD78000"
        '
        'lblInput
        '
        Me.lblInput.AutoSize = True
        Me.lblInput.Location = New System.Drawing.Point(12, 12)
        Me.lblInput.Name = "lblInput"
        Me.lblInput.Size = New System.Drawing.Size(70, 13)
        Me.lblInput.TabIndex = 2
        Me.lblInput.Text = "Input(&I)："
        '
        'lblOutput
        '
        Me.lblOutput.AutoSize = True
        Me.lblOutput.Location = New System.Drawing.Point(13, 139)
        Me.lblOutput.Name = "lblOutput"
        Me.lblOutput.Size = New System.Drawing.Size(41, 13)
        Me.lblOutput.TabIndex = 4
        Me.lblOutput.Text = "输出："
        '
        'txtOutput
        '
        Me.txtOutput.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtOutput.Location = New System.Drawing.Point(13, 155)
        Me.txtOutput.Multiline = True
        Me.txtOutput.Name = "txtOutput"
        Me.txtOutput.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtOutput.Size = New System.Drawing.Size(935, 310)
        Me.txtOutput.TabIndex = 3
        '
        'btnDecode
        '
        Me.btnDecode.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnDecode.Location = New System.Drawing.Point(12, 476)
        Me.btnDecode.Name = "btnDecode"
        Me.btnDecode.Size = New System.Drawing.Size(95, 22)
        Me.btnDecode.TabIndex = 5
        Me.btnDecode.Text = "解码(&Decode)"
        Me.btnDecode.UseVisualStyleBackColor = True
        '
        'chkOnlyCosem
        '
        Me.chkOnlyCosem.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkOnlyCosem.AutoSize = True
        Me.chkOnlyCosem.Location = New System.Drawing.Point(113, 480)
        Me.chkOnlyCosem.Name = "chkOnlyCosem"
        Me.chkOnlyCosem.Size = New System.Drawing.Size(84, 17)
        Me.chkOnlyCosem.TabIndex = 6
        Me.chkOnlyCosem.Text = "解码Cosem"
        Me.chkOnlyCosem.UseVisualStyleBackColor = True
        '
        'btnInputCopy
        '
        Me.btnInputCopy.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnInputCopy.Location = New System.Drawing.Point(852, 3)
        Me.btnInputCopy.Name = "btnInputCopy"
        Me.btnInputCopy.Size = New System.Drawing.Size(95, 22)
        Me.btnInputCopy.TabIndex = 7
        Me.btnInputCopy.Text = "Copy&&Decode"
        Me.btnInputCopy.UseVisualStyleBackColor = True
        '
        'btnOutputCopy
        '
        Me.btnOutputCopy.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOutputCopy.Location = New System.Drawing.Point(752, 476)
        Me.btnOutputCopy.Name = "btnOutputCopy"
        Me.btnOutputCopy.Size = New System.Drawing.Size(95, 22)
        Me.btnOutputCopy.TabIndex = 8
        Me.btnOutputCopy.Text = "&Copy"
        Me.btnOutputCopy.UseVisualStyleBackColor = True
        '
        'btnTest
        '
        Me.btnTest.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnTest.Location = New System.Drawing.Point(651, 476)
        Me.btnTest.Name = "btnTest"
        Me.btnTest.Size = New System.Drawing.Size(95, 22)
        Me.btnTest.TabIndex = 9
        Me.btnTest.Text = "Test"
        Me.btnTest.UseVisualStyleBackColor = True
        '
        'DecoderForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(960, 505)
        Me.Controls.Add(Me.btnTest)
        Me.Controls.Add(Me.btnOutputCopy)
        Me.Controls.Add(Me.btnInputCopy)
        Me.Controls.Add(Me.chkOnlyCosem)
        Me.Controls.Add(Me.txtInput)
        Me.Controls.Add(Me.txtOutput)
        Me.Controls.Add(Me.btnDecode)
        Me.Controls.Add(Me.lblOutput)
        Me.Controls.Add(Me.lblInput)
        Me.Controls.Add(Me.btnClose)
        Me.Font = New System.Drawing.Font("宋体", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = StringResolver.ResolveString(-1299189484)
        Me.ShowInTaskbar = False
        Me.Text = StringResolver.ResolveString(-1299189484)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents txtInput As System.Windows.Forms.TextBox
    Friend WithEvents lblInput As System.Windows.Forms.Label
    Friend WithEvents lblOutput As System.Windows.Forms.Label
    Friend WithEvents txtOutput As System.Windows.Forms.TextBox
    Friend WithEvents btnDecode As System.Windows.Forms.Button
    Friend WithEvents chkOnlyCosem As System.Windows.Forms.CheckBox
    Friend WithEvents btnInputCopy As System.Windows.Forms.Button
    Friend WithEvents btnOutputCopy As System.Windows.Forms.Button
    Friend WithEvents btnTest As System.Windows.Forms.Button
End Class
