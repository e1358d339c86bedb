' Lets the user pick one generic profile of a device, see its capture objects and choose a time
' range, then writes a buffer-export request into the device's variables. Loading fills the
' profile grid from the device and restores the column widths kept in application settings.
' Closing stores the window bounds in shared fields and the column widths back into the settings,
' so the next instance reopens the same way. Selecting a grid row fills the capture-object grid.
' ReadButton_Click reads that same selection again when it writes the profile name, the range
' bounds and the export flag.
Imports System.ComponentModel
Imports Landador.Driver
Imports Landador.Driver.CosemIC

Partial Friend NotInheritable Class ProfileReadForm

    ''' <summary>
    ''' These are shared by every instance and hold the bounds of the form closed last; -1 means no
    ''' instance has closed yet.
    ''' </summary>
    Private Shared _x As Integer = -1
    Private Shared _y As Integer = -1
    Private Shared _W As Integer = -1
    Private Shared _H As Integer = -1
    Private _device As Dispositivo
    Private _conn As Connessione
    Private _deviceNode As DeviceTreeNode
    Private myParent As ConnectionTreeNode
    Private _paramsChanged As Boolean
    Private _canCheck As Boolean
    Private myErrProv As New System.Windows.Forms.ErrorProvider
    Private _pg As New List(Of ProfileGeneric)

    Public Sub New(conn As ConnectionTreeNode, ByVal deviceNode As DeviceTreeNode)

        ' Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()

        ' Aggiungere le eventuali istruzioni di inizializzazione nel punto seguente alla chiamata InitializeComponent().
        myParent = conn
        _conn = myParent.GetConnection()
        _deviceNode = deviceNode

        ' deviceNode may be Nothing; _device then stays Nothing, and SetProfilo and
        ' ReadButton_Click return early.
        If deviceNode IsNot Nothing Then
            _device = _deviceNode.GetDevice()
        End If
        Init()

    End Sub

    Private Sub Init()

        ' One field other than -1 is enough, since Closing always sets all four together.
        If _x <> -1 OrElse _y <> -1 OrElse _W <> -1 OrElse _H <> -1 Then
            Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
            Me.SetBounds(_x, _y, _W, _H)
        End If

    End Sub
    Private Sub OkButton_Click(sender As Object, e As EventArgs) Handles OkButton.Click

        If _paramsChanged Then
            If _canCheck Then
            End If
        End If

        Me.DialogResult = DialogResult.OK
        Close()

    End Sub
    Private Sub SetHelpToolTip()

        ToolTip.SetToolTip(HelpButton, My.Resources.TestiCommon.btnHelp)

    End Sub
    ''' <summary>
    ''' Adds a new line such as " (comm: sigla)" after the tooltip text the control already has.
    ''' </summary>
    Private Sub AddToolTipText(ctrl As Control, comm As String, sigla As String)
        ToolTip.SetToolTip(ctrl, ToolTip.GetToolTip(ctrl) + ControlChars.NewLine + " (" + comm + ": " + sigla + ")")
    End Sub

    Private Sub ProfileReadForm_Load(sender As Object, e As EventArgs) Handles Me.Load

        Icon = AppSettingsModule.ProfileGeneric16()

        SetHelpToolTip()

        SetProfilo()

        ' Taking the smaller count keeps a saved list of a different length from going out of
        ' range; with 5 saved widths and 3 columns, only the first 3 widths are applied.
        For i As Integer = 0 To Math.Min(Application2.Settings().GenericProfileColumnsWidths.Count, GenericProfileGrid.Cols.Count) - 1
            GenericProfileGrid.Cols(i).Width = Application2.Settings().GenericProfileColumnsWidths(i)
        Next

        ' The handler below runs only if this changes the radio's state, and it disables the
        ' explicit pickers; the defaults then span from one day ago to now.
        RangeLastRadio.Checked = True
        ToDatePicker.Value = Now
        FromDatePicker.Value = Now.AddDays(-1)

    End Sub

    Private Sub Controllo_Validated(sender As Object, e As EventArgs)
        Dim t As Landador.Controlli.RegExTextBox = sender
        If t.IsValid Then
            myErrProv.SetError(t, String.Empty)
        Else
            myErrProv.SetError(t, t.GetErrorMessage())
        End If
        SetParamsChanged(True)

    End Sub

    Private Sub HelpButton_Click(sender As Object, e As EventArgs) Handles HelpButton.Click
        Application2.HelpDocument().VisualizzaTopic(Me.Tag.ToString(), Nothing)
    End Sub


    Private Sub ProfileReadForm_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing

        ' Saved while closing so that Init of the next instance can reopen the form at this place
        ' and size.
        _x = Left
        _y = Top
        _H = Height
        _W = Width

        ' Cleared first so that the list is rebuilt in column order, not appended to the old
        ' widths.
        Application2.Settings().GenericProfileColumnsWidths.Clear()

        For i As Integer = 0 To GenericProfileGrid.Cols.Count - 1
            Application2.Settings().GenericProfileColumnsWidths.Add(GenericProfileGrid.Cols(i).Width)
        Next

    End Sub

    Private Sub SetProfilo()
        If _device Is Nothing Then
            Return
        End If
        With _device

            DeviceNameLabel.Text = .Name
            GenericProfileSource.DataSource = _device.GenericProfileList
        End With

        SetParamsChanged(False)

        ' Selects the text of whatever control has focus once the data is bound.
        Controllo_GotFocus(ActiveControl)
    End Sub

    Private Sub Controllo_Validating(sender As Object, e As EventArgs)
        SetParamsChanged(True)
    End Sub

    ''' <summary>
    ''' Clamps the value into Minimum..Maximum before assigning it, because NumericUpDown.Value
    ''' throws outside that range; for example, 120 with Maximum 100 sets 100.
    ''' </summary>
    Private Sub SetNumerUpDownVal(ByVal ctrl As NumericUpDown, value As Integer)
        Dim newValue As New Decimal(value)

        If value < ctrl.Minimum Then
            newValue = ctrl.Minimum
        End If

        If value > ctrl.Maximum Then
            newValue = ctrl.Maximum
        End If


        ctrl.Value = newValue

    End Sub

    ''' <summary>
    ''' Whatever b is, _canCheck is set and the OK button enabled.
    ''' </summary>
    Private Sub SetParamsChanged(ByVal b As Boolean)
        _paramsChanged = b

        _canCheck = True
        OkButton.Enabled = True

    End Sub

    Private Sub Controllo_GotFocus(ByVal ctrl As Object)

        If ctrl Is Nothing Then
            Exit Sub
        End If

        ' The comparison is on the exact type, so any other TextBox subclass gets no selection.
        If ctrl.GetType() Is GetType(TextBox) OrElse ctrl.GetType() Is GetType(Landador.Controlli.RegExTextBox) Then
            DirectCast(ctrl, TextBox).SelectAll()
        Else


            If ctrl.GetType() Is GetType(NumericUpDown) Then
                Dim numct As NumericUpDown = ctrl
                numct.Select(0, numct.Text.Length)
            End If
        End If

    End Sub

    Public Function GetDevice() As Landador.Driver.Dispositivo
        Return _device
    End Function

    Private Sub GenericProfileGrid_SelChange(sender As Object, e As EventArgs) Handles GenericProfileGrid.SelChange
        ' With an invalid selection, such as an empty grid, the capture grid keeps its old
        ' content.
        If Not GenericProfileGrid.Selection.IsValid Then Return

        ' With a selection of several rows, only the bound ProfileGeneric of the top row is used.
        Dim profilo As CosemIC.ProfileGeneric = DirectCast(GenericProfileGrid.Rows(GenericProfileGrid.Selection.TopRow).DataSource, CosemIC.ProfileGeneric)

        If profilo Is Nothing Then Return
        CaptureObjectGrid.DataSource = profilo.CaptureObjects

    End Sub

    ''' <summary>
    ''' Legge il Profilo generico selezionato dalla griglia
    ''' </summary>
    Private Function GetProfiloSelezionato() As ProfileGeneric
        Dim igd As C1.Win.C1FlexGrid.C1FlexGrid = GenericProfileGrid
        If Not igd.Selection.IsValid Then Return Nothing
        Return DirectCast(igd.Rows(igd.Selection.TopRow).DataSource, ProfileGeneric)
    End Function


    ''' <summary>
    ''' Each bound joins the day from the date picker with the hour and minute from the time picker
    ''' and sets seconds to zero; a time picker showing 14:35:50 gives 14:35:00 on the chosen day.
    ''' </summary>
    Private Sub ReadButton_Click(sender As Object, e As EventArgs) Handles ReadButton.Click
        ' Nothing to read without a device and a chosen profile.
        If _device Is Nothing OrElse GetProfiloSelezionato() Is Nothing Then Return

        With _device

            'CREAZIONE COSEM BUFFER
            .GetProfileName().Value = GetProfiloSelezionato().LogicalName.ToString

            Dim SelectionLowerValue As VarInternal = .GetFromDate()
            SelectionLowerValue.Value = New DateTime(FromDatePicker.Value.Year, FromDatePicker.Value.Month, FromDatePicker.Value.Day, FromTimePicker.Value.Hour, FromTimePicker.Value.Minute, 0)

            Dim SelectionUpperValue As VarInternal = .GetToDate()
            SelectionUpperValue.Value = New DateTime(ToDatePicker.Value.Year, ToDatePicker.Value.Month, ToDatePicker.Value.Day, ToTimePicker.Value.Hour, ToTimePicker.Value.Minute, 0)
            ' The export flag is set last, once the profile name and both bounds are in place.
            .GetExportRequest().Value = True
        End With

        ' When tag writing is enabled, the form stays open and only repaints; otherwise it closes
        ' with Yes so the caller can act on the values written above.
        If Application2.IsTagWriteEnabled() Then

            Refresh()
        Else
            Me.DialogResult = DialogResult.Yes
            Close()
        End If
    End Sub

    ''' <summary>
    ''' Last-days mode enables only the day count, and the other mode enables only the explicit date
    ''' and time pickers.
    ''' </summary>
    Private Sub RangeLastRadio_CheckedChanged(sender As Object, e As EventArgs) Handles RangeLastRadio.CheckedChanged
        Dim checked As Boolean = RangeLastRadio.Checked
        RangeDaysInput.Enabled = checked
        ToDatePicker.Enabled = Not checked
        FromDatePicker.Enabled = Not checked
        ToTimePicker.Enabled = Not checked
        FromTimePicker.Enabled = Not checked
    End Sub

    ''' <summary>
    ''' A value of 7 sets From to seven days before now and To to now; the time pickers are not
    ''' touched, so ReadButton_Click still uses their hour and minute.
    ''' </summary>
    Private Sub RangeDaysInput_ValueChanged(sender As Object, e As EventArgs) Handles RangeDaysInput.ValueChanged
        ToDatePicker.Value = Now
        FromDatePicker.Value = Now.AddDays(-RangeDaysInput.Value)
    End Sub
End Class
