Namespace Finestre

    ''' <summary>
    ''' Finestra Informazioni, costruita nel codice (nessun .resx): mostra il logo e i dati che
    ''' il chiamante imposta prima di ShowDialog; sito ed e-mail sono link.
    ''' </summary>
    Public Class frmAbout
        Inherits Form

#Region " Campi "
        ''' <summary>
        ''' Start empty, and the setters turn Nothing into empty, so the getters never return
        ''' Nothing.
        ''' </summary>
        Private mWeb As String = String.Empty
        Private mEmail As String = String.Empty
        Private mVersion As String = String.Empty
        Private mByLandador As Boolean

        ''' <summary>
        ''' The logo and button are created here; the labels are created in the constructor through
        ''' aggiungi, which needs ClientSize already set.
        ''' </summary>
        Private ReadOnly picLogo As New PictureBox
        Private ReadOnly lblApplicazione As Label
        Private ReadOnly lblVersione As Label
        Private ReadOnly lblAzienda As Label
        Private ReadOnly lblCopyright As Label
        Private ReadOnly lnkWeb As LinkLabel
        Private ReadOnly lnkEmail As LinkLabel
        Private ReadOnly lblByLandador As Label
        Private ReadOnly btnOK As New Button
#End Region

        Public Sub New()
            ' Layout is suspended while the controls are placed; ResumeLayout(False) at the end
            ' resumes it without forcing an immediate layout pass.
            SuspendLayout()
            Text = "Informazioni"
            FormBorderStyle = FormBorderStyle.FixedDialog
            MaximizeBox = False
            MinimizeBox = False
            ShowInTaskbar = False
            StartPosition = FormStartPosition.CenterParent
            ' Set before aggiungi and the OK button, whose bounds are computed from ClientSize.
            ClientSize = New Size(360, 290)

            picLogo.SetBounds(12, 12, 160, 60)
            picLogo.SizeMode = PictureBoxSizeMode.Zoom
            Controls.Add(picLogo)

            ' Each row is at y = 84 + row * 24: row 0 at 84, just below the logo that ends at 72,
            ' row 6 at 228, which ends at 248, above the button.
            lblApplicazione = aggiungi(New Label, 0)
            lblApplicazione.Font = New Font(Font, FontStyle.Bold)
            lblVersione = aggiungi(New Label, 1)
            lblAzienda = aggiungi(New Label, 2)
            lblCopyright = aggiungi(New Label, 3)
            lnkWeb = aggiungi(New LinkLabel, 4)
            lnkEmail = aggiungi(New LinkLabel, 5)
            lblByLandador = aggiungi(New Label, 6)
            lblByLandador.Text = "Un prodotto Landador"
            lblByLandador.Visible = False
            ' Both links share one handler, which tells them apart by sender.
            AddHandler lnkWeb.LinkClicked, AddressOf link_LinkClicked
            AddHandler lnkEmail.LinkClicked, AddressOf link_LinkClicked

            btnOK.Text = "OK"
            btnOK.DialogResult = DialogResult.OK
            ' 360 - 87 = 273 plus width 75 ends at 348, and 290 - 35 = 255 plus height 23 ends at
            ' 278, leaving a 12-pixel margin right and bottom.
            btnOK.SetBounds(ClientSize.Width - 87, ClientSize.Height - 35, 75, 23)
            btnOK.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
            Controls.Add(btnOK)
            ' Both Enter and Esc close the dialog with OK.
            AcceptButton = btnOK
            CancelButton = btnOK
            ResumeLayout(False)
        End Sub

#Region " Proprietà "
        Public Property LogoImage() As Image
            Get
                Return picLogo.Image
            End Get
            Set(ByVal value As Image)
                picLogo.Image = value
            End Set
        End Property

        Public Property ApplicationName() As String
            Get
                Return lblApplicazione.Text
            End Get
            Set(ByVal value As String)
                lblApplicazione.Text = value
                Text = "Informazioni su " & value
            End Set
        End Property

        Public Property Version() As String
            Get
                Return mVersion
            End Get
            Set(ByVal value As String)
                mVersion = If(value, String.Empty)
                ' An empty version leaves the label blank instead of showing the prefix alone.
                lblVersione.Text = If(mVersion = String.Empty, String.Empty, "Versione " & mVersion)
            End Set
        End Property

        Public Property Company() As String
            Get
                Return lblAzienda.Text
            End Get
            Set(ByVal value As String)
                lblAzienda.Text = value
            End Set
        End Property

        Public Property Copyright() As String
            Get
                Return lblCopyright.Text
            End Get
            Set(ByVal value As String)
                lblCopyright.Text = value
            End Set
        End Property

        Public Property Web() As String
            Get
                Return mWeb
            End Get
            Set(ByVal value As String)
                mWeb = If(value, String.Empty)
                ' The click handler reads the stored field, not the label text.
                lnkWeb.Text = mWeb
            End Set
        End Property

        Public Property Email() As String
            Get
                Return mEmail
            End Get
            Set(ByVal value As String)
                mEmail = If(value, String.Empty)
                lnkEmail.Text = mEmail
            End Set
        End Property

        ''' <summary>
        ''' True mostra la riga "Un prodotto Landador".
        ''' </summary>
        Public Property ByLandador() As Boolean
            Get
                Return mByLandador
            End Get
            Set(ByVal value As Boolean)
                mByLandador = value
                ' Hidden until set, as the constructor makes it invisible.
                lblByLandador.Visible = value
            End Set
        End Property
#End Region

        ''' <summary>
        ''' Aggiunge un'etichetta alla riga indicata, sotto il logo, larga quanto la finestra.
        ''' </summary>
        Private Function aggiungi(Of T As Label)(ByVal lbl As T, ByVal riga As Integer) As T
            ' Width is the client width minus 24, a 12-pixel margin on each side; AutoEllipsis
            ' cuts longer text with an ellipsis.
            lbl.SetBounds(12, 84 + riga * 24, ClientSize.Width - 24, 20)
            lbl.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
            lbl.AutoEllipsis = True
            Controls.Add(lbl)
            Return lbl
        End Function

        ''' <summary>
        ''' Apre il sito o il programma di posta; se il sistema non sa aprirli lo dice.
        ''' </summary>
        Private Sub link_LinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs)
            Dim destinazione As String = If(sender Is lnkEmail, "mailto:" & mEmail, mWeb)
            ' "mailto:" alone means the e-mail is empty, so nothing is opened.
            If destinazione = String.Empty OrElse destinazione = "mailto:" Then Return
            Try
                Process.Start(destinazione)
            Catch ex As Exception
                ' Any failure to open the link is shown as a warning titled with the window's
                ' caption.
                MessageBox.Show(Me, ex.Message, Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try
        End Sub

    End Class

End Namespace
