' Dialog that shows license and application data. On load, the constructor flag picks device
' labels or points labels. The two option rows appear only when their description texts are
' non-empty. The license fields come from Application2.ConnectionCounter, or fixed texts when no
' valid license exists. The device count and version come from the application. The license-type
' button writes the SoftwareLicence setting to the common config file.
Partial Friend NotInheritable Class LicenseInfoDialog

    Private mLicenza As Boolean = False

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Public Sub New(ByVal licenza As Boolean)
        Me.New()
        mLicenza = licenza
    End Sub

    Private Sub frmInfo_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Me.Icon = AppSettingsModule.frmIcon
        ' When the flag is set, the device labels replace the points labels and take over their
        ' exact bounds, so the layout stays unchanged.
        If (mLicenza) Then
            Me.LicensePointsLabel.Visible = False
            Me.UsedPointsLabel.Visible = False
            Me.DeviceLicenseLabel.Visible = True
            Me.UsedDevicesLabel.Visible = True
            Dim lbl1 As Label = LicensePointsLabel
            Me.DeviceLicenseLabel.SetBounds(lbl1.Left, lbl1.Top, lbl1.Width, lbl1.Height)
            lbl1 = Nothing
            Dim lbl2 As Label = UsedPointsLabel
            Me.UsedDevicesLabel.SetBounds(lbl2.Left, lbl2.Top, lbl2.Width, lbl2.Height)
            lbl2 = Nothing
        End If
        Dim adt As List(Of String) = AppSettingsModule.AppDataTestoList()
        ' AppDataTestoList must hold at least two items, or indexing throws
        ' ArgumentOutOfRangeException.
        If (Not String.IsNullOrEmpty(adt(0))) Then
            Me.Option0DescLabel.Text = adt(0)
            Me.Option0DescLabel.Visible = True
        End If
        If (Not String.IsNullOrEmpty(adt(1))) Then
            Me.Option1DescLabel.Text = adt(1)
            Me.Option1DescLabel.Visible = True
        End If
        adt = Nothing
        ' Runs after the description checks, so each option value label is shown only beside a
        ' visible description.
        Me.Option0Label.Visible = Me.Option0DescLabel.Visible
        Me.Option1Label.Visible = Me.Option1DescLabel.Visible
        ' Called before IsValidLicence and the other license reads below.
        Application2.ConnectionCounter.UserFirstLicense()
        If (Application2.ConnectionCounter.IsValidLicence) Then
            Me.UserLabel.Text = Application2.ConnectionCounter.LicenceUser
            ' A points value of 0 shows the PuntiIllimitati text instead of the number.
            If (Application2.ConnectionCounter.LicencePoints() = 0) Then
                Me.PointsLabel.Text = My.Resources.TestiCommon.PuntiIllimitati
            Else
                Me.PointsLabel.Text = Application2.ConnectionCounter.LicencePoints().ToString()
            End If
            ' N0 formats the minor number with group separators and no decimals, so with device 2
            ' and instance 1234 the label reads "2.1,234" under an en-US culture.
            Me.MaxVersionValueLabel.Text = Application2.ConnectionCounter.LicenceMaxDevice().ToString() & "." & Application2.ConnectionCounter.LicenceMaxInstance().ToString("N0")
            If (Application2.ConnectionCounter.IsValidLicenceOptions(0)) Then
                Me.Option0Label.Text = Landador.Testi.TestiComuni.Abilitato
            Else
                Me.Option0Label.Text = Landador.Testi.TestiComuni.Disabilitato
            End If
            If (Application2.ConnectionCounter.IsValidLicenceOptions(1)) Then
                Me.Option1Label.Text = Landador.Testi.TestiComuni.Abilitato
            Else
                Me.Option1Label.Text = Landador.Testi.TestiComuni.Disabilitato
            End If
        Else
            Me.PointsLabel.Text = My.Resources.TestiCommon.LicenzaNonConfigurata
            Me.UserLabel.Text = My.Resources.TestiDlms.LicenzaNonDisponibile
            Me.MaxVersionValueLabel.Text = My.Resources.TestiCommon.LicenzaNonConfigurata
            ' Without a valid license, both options read as Abilitato.
            Me.Option0Label.Text = Landador.Testi.TestiComuni.Abilitato
            Me.Option1Label.Text = Landador.Testi.TestiComuni.Abilitato
        End If
        Me.AppPointsLabel.Text = Application2.CountDevices().ToString()
        Me.AppVersionValueLabel.Text = Landador.Configurazione.App.VersioneMaggiore.ToString() & "." & Landador.Configurazione.App.VersioneMinore.ToString("N0")
    End Sub

    Private Sub btnTipoLicenza_Click(ByVal sender As Object, ByVal e As EventArgs) Handles LicenseTypeButton.Click
        ' The flag is set before Save, so the written file holds the new value.
        Application2.LicenceSettings.SoftwareLicence = True
        Application2.LicenceSettings.Save(Application2.CommonConfigFilePath)
    End Sub
End Class
