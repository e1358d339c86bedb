Partial Friend NotInheritable Class LicenseInfoDialog
    Inherits System.Windows.Forms.Form

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    <DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(LicenseInfoDialog))
        Me.OkButton = New System.Windows.Forms.Button
        Me.NameLabel = New System.Windows.Forms.Label
        Me.UserLabel = New System.Windows.Forms.Label
        Me.PointsLabel = New System.Windows.Forms.Label
        Me.LicensePointsLabel = New System.Windows.Forms.Label
        Me.AppPointsLabel = New System.Windows.Forms.Label
        Me.UsedPointsLabel = New System.Windows.Forms.Label
        Me.AppVersionValueLabel = New System.Windows.Forms.Label
        Me.AppVerLabel = New System.Windows.Forms.Label
        Me.MaxVersionValueLabel = New System.Windows.Forms.Label
        Me.MaxVersionLabel = New System.Windows.Forms.Label
        Me.LicenseTypeButton = New System.Windows.Forms.Button
        Me.Option0Label = New System.Windows.Forms.Label
        Me.Option0DescLabel = New System.Windows.Forms.Label
        Me.Option1Label = New System.Windows.Forms.Label
        Me.Option1DescLabel = New System.Windows.Forms.Label
        Me.UsedDevicesLabel = New System.Windows.Forms.Label
        Me.DeviceLicenseLabel = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'OkButton
        '
        resources.ApplyResources(Me.OkButton, "cmdOK")
        Me.OkButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.OkButton.Name = "cmdOK"
        '
        'NameLabel
        '
        resources.ApplyResources(Me.NameLabel, "lblNome")
        Me.NameLabel.Name = "lblNome"
        '
        'UserLabel
        '
        Me.UserLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.UserLabel, "lblUser")
        Me.UserLabel.Name = "lblUser"
        '
        'PointsLabel
        '
        Me.PointsLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.PointsLabel, "lblPunti")
        Me.PointsLabel.Name = "lblPunti"
        '
        'LicensePointsLabel
        '
        resources.ApplyResources(Me.LicensePointsLabel, "lblPuntiLicenza")
        Me.LicensePointsLabel.Name = "lblPuntiLicenza"
        '
        'AppPointsLabel
        '
        Me.AppPointsLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.AppPointsLabel, "lblPuntiApp")
        Me.AppPointsLabel.Name = "lblPuntiApp"
        '
        'UsedPointsLabel
        '
        resources.ApplyResources(Me.UsedPointsLabel, "lblPuntiUtilizzati")
        Me.UsedPointsLabel.Name = "lblPuntiUtilizzati"
        '
        'AppVersionValueLabel
        '
        Me.AppVersionValueLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.AppVersionValueLabel, "lblVersioneApp")
        Me.AppVersionValueLabel.Name = "lblVersioneApp"
        '
        'AppVerLabel
        '
        resources.ApplyResources(Me.AppVerLabel, "lblVerApp")
        Me.AppVerLabel.Name = "lblVerApp"
        '
        'MaxVersionValueLabel
        '
        Me.MaxVersionValueLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.MaxVersionValueLabel, "lblVersioneMax")
        Me.MaxVersionValueLabel.Name = "lblVersioneMax"
        '
        'MaxVersionLabel
        '
        resources.ApplyResources(Me.MaxVersionLabel, "lblVersioneMaxLbl")
        Me.MaxVersionLabel.Name = "lblVersioneMaxLbl"
        '
        'LicenseTypeButton
        '
        resources.ApplyResources(Me.LicenseTypeButton, "btnTipoLicenza")
        Me.LicenseTypeButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.LicenseTypeButton.Name = "btnTipoLicenza"
        '
        'Option0Label
        '
        Me.Option0Label.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.Option0Label, "lblOpzione0")
        Me.Option0Label.Name = "lblOpzione0"
        '
        'Option0DescLabel
        '
        resources.ApplyResources(Me.Option0DescLabel, "lblDescOpzione0")
        Me.Option0DescLabel.Name = "lblDescOpzione0"
        '
        'Option1Label
        '
        Me.Option1Label.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.Option1Label, "lblOpzione1")
        Me.Option1Label.Name = "lblOpzione1"
        '
        'Option1DescLabel
        '
        resources.ApplyResources(Me.Option1DescLabel, "lblDescOpzione1")
        Me.Option1DescLabel.Name = "lblDescOpzione1"
        '
        'UsedDevicesLabel
        '
        resources.ApplyResources(Me.UsedDevicesLabel, "lblDispositiviUtilizzati")
        Me.UsedDevicesLabel.Name = "lblDispositiviUtilizzati"
        '
        'DeviceLicenseLabel
        '
        resources.ApplyResources(Me.DeviceLicenseLabel, "lblDispositiviLicenza")
        Me.DeviceLicenseLabel.Name = "lblDispositiviLicenza"
        '
        'LicenseInfoDialog
        '
        Me.AcceptButton = Me.OkButton
        resources.ApplyResources(Me, "$this")
        Me.CancelButton = Me.LicenseTypeButton
        Me.Controls.Add(Me.UsedDevicesLabel)
        Me.Controls.Add(Me.DeviceLicenseLabel)
        Me.Controls.Add(Me.Option1Label)
        Me.Controls.Add(Me.Option1DescLabel)
        Me.Controls.Add(Me.Option0Label)
        Me.Controls.Add(Me.Option0DescLabel)
        Me.Controls.Add(Me.LicenseTypeButton)
        Me.Controls.Add(Me.AppVersionValueLabel)
        Me.Controls.Add(Me.AppVerLabel)
        Me.Controls.Add(Me.MaxVersionValueLabel)
        Me.Controls.Add(Me.MaxVersionLabel)
        Me.Controls.Add(Me.AppPointsLabel)
        Me.Controls.Add(Me.UsedPointsLabel)
        Me.Controls.Add(Me.PointsLabel)
        Me.Controls.Add(Me.LicensePointsLabel)
        Me.Controls.Add(Me.UserLabel)
        Me.Controls.Add(Me.NameLabel)
        Me.Controls.Add(Me.OkButton)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DlmsInfo"
        Me.ShowInTaskbar = False
        Me.Tag = "frmInfo"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents OkButton As System.Windows.Forms.Button
    Friend WithEvents NameLabel As System.Windows.Forms.Label
    Friend WithEvents UserLabel As System.Windows.Forms.Label
    Friend WithEvents PointsLabel As System.Windows.Forms.Label
    Friend WithEvents LicensePointsLabel As System.Windows.Forms.Label
    Friend WithEvents AppPointsLabel As System.Windows.Forms.Label
    Friend WithEvents UsedPointsLabel As System.Windows.Forms.Label
    Friend WithEvents MaxVersionLabel As System.Windows.Forms.Label
    Friend WithEvents AppVersionValueLabel As System.Windows.Forms.Label
    Friend WithEvents AppVerLabel As System.Windows.Forms.Label
    Friend WithEvents LicenseTypeButton As System.Windows.Forms.Button
    Friend WithEvents Option0Label As System.Windows.Forms.Label
    Friend WithEvents Option0DescLabel As System.Windows.Forms.Label
    Friend WithEvents Option1Label As System.Windows.Forms.Label
    Friend WithEvents Option1DescLabel As System.Windows.Forms.Label
    Friend WithEvents UsedDevicesLabel As System.Windows.Forms.Label
    Friend WithEvents DeviceLicenseLabel As System.Windows.Forms.Label
    Friend WithEvents MaxVersionValueLabel As System.Windows.Forms.Label

End Class
