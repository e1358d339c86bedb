''' <summary>
''' Registration of the software licence: shows the installation code and takes the registration
''' code, saved in LicenceSettings. The licence counter decides whether the code is valid (the
''' stand-in never grants one). "Licenza USB" switches back to the dongle licence and returns
''' Cancel, so frmMain opens the dongle dialog instead; closing the window returns Abort.
''' </summary>
Friend Class SoftwareLicenceForm
    Inherits DialogoProprieta

    Friend ReadOnly txtInstallazione As TextBox
    Friend ReadOnly txtRegistrazione As TextBox
    Friend ReadOnly lblStato As Label
    Friend WithEvents btnTipoLicenza As Button
    Private mCambioTipo As Boolean

    ''' <param name="mostraTipo">True shows the button that switches to the dongle licence.</param>
    Public Sub New(ByVal mostraTipo As Boolean)
        Text = My.Resources.TestiCommon.StrLicFormat(Configurazione.App.Descrizione)
        Icon = AppSettingsModule.frmIcon
        txtInstallazione = AggiungiCampo("Codice di installazione", New TextBox)
        txtRegistrazione = AggiungiCampo("Codice di registrazione", New TextBox)
        lblStato = AggiungiRiga(New Label With {.AutoSize = True})
        txtInstallazione.ReadOnly = True
        btnTipoLicenza = New Button With {.Text = My.Resources.TestiCommon.LicenzaUSB, .AutoSize = True, .Visible = mostraTipo}
        pnlPulsanti.Controls.Add(btnTipoLicenza)

        With Application2.LicenceSettings
            txtInstallazione.Text = .InstallationCode
            txtRegistrazione.Text = .RegistrationCode
        End With
        lblStato.Text = If(Application2.CheckLicence(), My.Resources.TestiCommon.LicenzaSingola, My.Resources.TestiCommon.strDemoMode)
        ClientSize = New Size(460, 170)
    End Sub

    ''' <summary>Saves the registration code and hands it to the licence counter.</summary>
    Friend Overrides Function Salva() As Boolean
        With Application2.LicenceSettings
            .RegistrationCode = txtRegistrazione.Text.Trim
            .SoftwareLicence = True
            .Save(Application2.CommonConfigFilePath)
            Application2.LicenceCounter.SetSerialNumber(.InstallationCode)
            Application2.LicenceCounter.SetLicenceNumber(.RegistrationCode)
        End With
        If Not Application2.CheckLicence() Then
            Avviso(My.Resources.TestiCommon.RegistrazioneError)
        End If
        Return True
    End Function

    Private Sub btnTipoLicenza_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnTipoLicenza.Click
        Application2.LicenceSettings.SoftwareLicence = False
        Application2.LicenceSettings.Save(Application2.CommonConfigFilePath)
        mCambioTipo = True
        DialogResult = DialogResult.Cancel
    End Sub

    ''' <summary>Only the licence-type button returns Cancel (frmMain reopens the licence dialog on Cancel).</summary>
    Protected Overrides Sub OnFormClosing(ByVal e As FormClosingEventArgs)
        If Not mCambioTipo AndAlso (DialogResult = DialogResult.Cancel OrElse DialogResult = DialogResult.None) Then DialogResult = DialogResult.Abort
        MyBase.OnFormClosing(e)
    End Sub

End Class
