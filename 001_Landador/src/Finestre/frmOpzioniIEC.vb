' Dialog that edits one device's date, time and date-time formats, its LRC retry count and its
' delay between messages. On load, the device passed to the constructor is read into the controls.
' Values are written back only by Apply, or by OK when something changed. Every control change
' goes through anyValueChanged to setModificato, which keeps bModificato and the Apply button in
' step. Filling the form or saving resets the flag to False.
Imports Landador.Descrizioni
Imports Landador.Driver

Namespace Finestre
    Public Class frmOpzioniIEC

#Region "Variabili membro"
        ' Contiene il dispositivo
        Private oDispositivo As Dispositivo
        ''' <summary>
        ''' True while the controls hold edits not yet written to the device; it is reset after the
        ''' form is filled and after each save.
        ''' </summary>
        Private bModificato As Boolean
        Private bFilling As Boolean

#End Region

        Public Sub New(ByVal dispositivo As Dispositivo)
            MyBase.New()
            InitializeComponent()
            oDispositivo = dispositivo

        End Sub

#Region "Gestori standard"
        Private Sub Form_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
            Icon = AppSettingsModule.OptionsIcon
            ' Order matters: FillToolTips adds the retry items that fillForm then selects by
            ' index.
            fillToolTips()
            fillForm()
        End Sub

        Private Sub FillToolTips()

            TipProvider.SetToolTip(BtnOk, My.Resources.TestiCommon.btnOK)
            TipProvider.SetToolTip(BtnCancel, My.Resources.TestiCommon.btnAnnulla)
            TipProvider.SetToolTip(BtnHelp, My.Resources.TestiCommon.btnHelp)
            TipProvider.SetToolTip(BtnApplica, My.Resources.TestiCommon.btnApplica)

            Dim cont As Integer
            ' Items 0 through 8 make each item's index equal to its retry count.
            For cont = 0 To 8 Step 1
                CmbMaxRetries.Items.Add(cont.ToString)
            Next

        End Sub

#End Region


        Private Sub fillForm()

            Dim dispositivo As Dispositivo = oDispositivo
            TxtData.Text = dispositivo.DateFormat
            TxtTime.Text = dispositivo.TimeFormat
            TxtDateTime.Text = dispositivo.DateTimeFormat

            ' RetryOnLRCError is used directly as an index, so it must lie between 0 and 8, or be
            ' -1 for no selection.
            CmbMaxRetries.SelectedIndex = dispositivo.RetryOnLRCError

            TxtDelayBetweenMessages.Value = dispositivo.DelayBetweenMessages

            dispositivo = Nothing

            ' Filling the controls fires anyValueChanged, which sets bModificato; this call clears
            ' that flag and disables Apply.
            setModificato(False)

        End Sub

        Private Sub saveOptionToDevice()

            Dim dispositivo As Dispositivo = oDispositivo

            dispositivo.DateFormat = TxtData.Text
            dispositivo.TimeFormat = TxtTime.Text
            dispositivo.DateTimeFormat = TxtDateTime.Text

            ' With nothing selected, SelectedIndex is -1, and that value is stored as is.
            dispositivo.RetryOnLRCError = CmbMaxRetries.SelectedIndex
            ' Decimal.ToInt32 truncates toward zero, so 2.9 becomes 2.
            dispositivo.DelayBetweenMessages = Decimal.ToInt32(TxtDelayBetweenMessages.Value)

            dispositivo = Nothing
            setModificato(False)

        End Sub


        Private Sub anyValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles TxtData.TextChanged, CmbMaxRetries.SelectedIndexChanged, TxtDelayBetweenMessages.ValueChanged, TxtTime.TextChanged, TxtDateTime.TextChanged
            setModificato(True)
        End Sub


        ''' <summary>
        ''' The argument is the new value of bModificato and drives Apply.
        ''' </summary>
        Private Sub setModificato(ByVal modificato As Boolean)
            bModificato = modificato

            Dim bValido As Boolean = True
            BtnOk.Enabled = bValido
            ' bValido is always True here, so OK stays enabled and Apply follows only the modified
            ' flag.
            BtnApplica.Enabled = If(bValido AndAlso modificato, True, False)
        End Sub


        Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BtnOk.Click
            If bModificato Then
                saveOptionToDevice()
            End If
            Me.DialogResult = DialogResult.OK
            Me.Close()
        End Sub

        Private Sub btnApplica_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BtnApplica.Click
            saveOptionToDevice()
        End Sub


        ''' <summary>
        ''' Reflects only unsaved edits: after Apply, pressing OK without further changes leaves it
        ''' False even though the device was updated.
        ''' </summary>
        Public ReadOnly Property Modificato() As Boolean
            Get
                Return bModificato
            End Get
        End Property

        Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnHelp.Click
            ' Tag must be set on the form, since ToString is called on it directly.
            Application2.HelpDocument.VisualizzaTopic(Me.Tag.ToString, Nothing)
        End Sub


    End Class

End Namespace
