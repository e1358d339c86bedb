Namespace Background

    ''' <summary>
    ''' How <see cref="Stato.Show"/> shows the progress window.
    ''' </summary>
    <Flags()> _
    Public Enum WindowOptions
        None = 0
        ''' <summary>Show blocks until the window is closed, as ShowDialog does.</summary>
        Modal = 1
        ''' <summary>The progress bar is shown and follows Percent.</summary>
        ShowPercent = 2
    End Enum

    ''' <summary>
    ''' The "reading from device" window: a message, an optional progress bar and a Cancel button.
    ''' One instance is shown again for every read, so Close only hides it. Text sets the message
    ''' shown in the window (not the caption).
    ''' </summary>
    Public Class Stato
        Inherits System.Windows.Forms.Form

        ''' <summary>Raised by the Cancel button (or the window's close box).</summary>
        Public Event Cancel(ByVal sender As Object, ByVal e As EventArgs)

        Friend WithEvents lblMessaggio As Label
        Friend WithEvents pbPercentuale As ProgressBar
        Friend WithEvents btnAnnulla As Button

        Private mOptions As WindowOptions = WindowOptions.None
        ''' <summary>Set by Close: the closing that follows is ours, not the user's.</summary>
        Private mChiudi As Boolean

        Public Sub New()
            lblMessaggio = New Label
            pbPercentuale = New ProgressBar
            btnAnnulla = New Button
            SuspendLayout()
            With lblMessaggio
                .AutoSize = False
                .Location = New Point(12, 12)
                .Size = New Size(376, 40)
                .TextAlign = ContentAlignment.MiddleLeft
            End With
            With pbPercentuale
                .Location = New Point(12, 58)
                .Size = New Size(376, 20)
                .Minimum = 0
                .Maximum = 100
                .Visible = False
            End With
            With btnAnnulla
                .Location = New Point(313, 88)
                .Size = New Size(75, 25)
                .Text = My.Resources.TestiCommon.btnAnnulla
                .DialogResult = DialogResult.None
            End With
            Controls.Add(lblMessaggio)
            Controls.Add(pbPercentuale)
            Controls.Add(btnAnnulla)
            ClientSize = New Size(400, 124)
            FormBorderStyle = FormBorderStyle.FixedDialog
            MaximizeBox = False
            MinimizeBox = False
            ShowInTaskbar = False
            StartPosition = FormStartPosition.CenterParent
            MyBase.Text = Configurazione.App.Descrizione
            ResumeLayout(False)
        End Sub

        ''' <summary>Shows the window with a message; with Modal it returns only once the window is closed.</summary>
        Public Overloads Sub Show(ByVal text As String, ByVal opts As WindowOptions)
            Me.Text = text
            mOptions = WindowOptions.None
            Options = opts
            Percent = 0
            If Visible Then Return
            mChiudi = False
            If (opts And WindowOptions.Modal) <> 0 Then
                Dim owner As Form = Application2.MainForm
                If owner IsNot Nothing AndAlso owner.Visible Then
                    ShowDialog(owner)
                Else
                    ShowDialog()
                End If
            Else
                MyBase.Show()
            End If
        End Sub

        ''' <summary>Hides the window (a modal Show returns); the window stays usable for the next Show.</summary>
        Public Shadows Sub Close()
            If Not Visible Then Return
            mChiudi = True
            If Modal Then
                DialogResult = DialogResult.OK
            Else
                Hide()
            End If
        End Sub

        ''' <summary>Modal and ShowPercent; setting it shows or hides the progress bar.</summary>
        Public Property Options() As WindowOptions
            Get
                Return mOptions
            End Get
            Set(ByVal value As WindowOptions)
                ' A read started modal stays modal when a progress report adds ShowPercent.
                mOptions = value Or (mOptions And WindowOptions.Modal)
                pbPercentuale.Visible = (value And WindowOptions.ShowPercent) <> 0
            End Set
        End Property

        ''' <summary>Progress, 0 to 100 (values outside are clamped).</summary>
        Public Property Percent() As Integer
            Get
                Return pbPercentuale.Value
            End Get
            Set(ByVal value As Integer)
                pbPercentuale.Value = Math.Max(0, Math.Min(100, value))
            End Set
        End Property

        ''' <summary>The progress message shown in the window.</summary>
        Public Overrides Property Text() As String
            Get
                If lblMessaggio Is Nothing Then Return MyBase.Text
                Return lblMessaggio.Text
            End Get
            Set(ByVal value As String)
                If lblMessaggio Is Nothing Then
                    MyBase.Text = value
                Else
                    lblMessaggio.Text = value
                End If
            End Set
        End Property

        Private Sub btnAnnulla_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAnnulla.Click
            RaiseEvent Cancel(Me, EventArgs.Empty)
        End Sub

        ''' <summary>The close box acts as Cancel; the window is never disposed by closing.</summary>
        Protected Overrides Sub OnFormClosing(ByVal e As FormClosingEventArgs)
            MyBase.OnFormClosing(e)
            If mChiudi Then Return
            If e.CloseReason = CloseReason.UserClosing Then
                e.Cancel = True
                RaiseEvent Cancel(Me, EventArgs.Empty)
            End If
        End Sub

    End Class

End Namespace
