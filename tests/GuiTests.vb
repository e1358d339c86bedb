Imports System.Threading
Imports Landador.Driver
Imports Landador.Finestre

''' <summary>
''' Part 001's windows through their own code: the variables' CSV export and import, the
''' connection / device / variable dialogs' save code, the progress window's Cancel, and the main
''' window's edit commands and polling against the meter stand-in. WinForms: run under xvfb-run.
''' </summary>
Public Class GuiTests
    Implements IDisposable

    ''' <summary>
    ''' Shared by all instances and raised with Interlocked, so each connection NewDevice makes gets
    ''' a different name, even across test instances.
    ''' </summary>
    Private Shared sCounter As Integer
    ''' <summary>
    ''' Each test instance gets a fresh project, installed as the application's project for that
    ''' instance's lifetime.
    ''' </summary>
    Private ReadOnly mProject As New Project
    Private ReadOnly mPrevious As Project

    ''' <summary>
    ''' xUnit creates one instance per test, so each test runs on its own project; the log is
    ''' created only when none exists yet.
    ''' </summary>
    Public Sub New()
        If Application2.Log() Is Nothing Then Application2.SetLog(New Landador.McLog.Log("GuiTests", False))
        ' The previous project is kept so that Dispose can put it back.
        mPrevious = Application2.Project()
        Application2.SetProject(mProject)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The connections are removed first, so nothing made by this test stays in the project
        ' before the old one is restored.
        mProject.Connessioni.RemoveAll()
        Application2.SetProject(mPrevious)
    End Sub

    ''' <summary>A connection of the test project (unique name: all tags share one server) with one IEC device.</summary>
    Private Function NewDevice() As Dispositivo
        Dim c As New Connessione
        ' Names run GT1, GT2 and so on from the shared counter.
        c.Name = "GT" & Interlocked.Increment(sCounter).ToString(Globalization.CultureInfo.InvariantCulture)
        mProject.Connessioni.Add(c)
        Dim d As New Dispositivo
        d.Name = "D1"
        d.ProtocolType = ProtocolType.IEC
        ' Adding the device to the connection's list sets its Connessione, which later tests read
        ' back.
        c.Dispositivi.Add(d)
        Return d
    End Function

    Private Shared Function NewVariable(ByVal name As String, ByVal address As String, ByVal type As ProtocolDataType, ByVal active As Boolean, ByVal description As String) As Variabile
        Dim v As New Variabile
        v.Name = name
        v.Indirizzo = address
        v.TipoDati = type
        v.Attivo = active
        v.Description = description
        Return v
    End Function

    Private Shared Function Snapshot(ByVal d As Dispositivo) As String()
        ' One string per variable, with fields joined by |, in list order, so two snapshots are
        ' equal only when names, addresses, types, active flags, descriptions and order all match.
        Return d.Variabili.Select(Function(v) String.Join("|", v.Name, v.Indirizzo, v.TipoDati, v.Attivo, v.Description)).ToArray()
    End Function

    <Fact>
    Public Sub CsvExport_ThenImportIntoAnotherDevice_GivesTheSameVariables()
        Dim source As Dispositivo = NewDevice()
        source.Variabili.Add(NewVariable("Energia", "1.8.0", ProtocolDataType.TypeFloat32, True, "Energia attiva"))
        source.Variabili.Add(NewVariable("Seriale", "0.0.0", ProtocolDataType.TypeVisibleString, False, "Numero di serie"))
        Dim target As Dispositivo = NewDevice()
        ' A variable of the same name is modified, not added twice.
        target.Variabili.Add(NewVariable("Energia", "2.8.0", ProtocolDataType.TypeFloat32, False, "vecchia"))

        ' Esporta returns the whole CSV as one string, header first, with Environment.NewLine
        ' between rows.
        Dim csv As String = VariabiliCsv.Esporta(source, frmMain.IMP_EXP_INTESTAZIONE, frmMain.IMP_EXP_SEP)
        Dim lines() As String = csv.Split(New String() {Environment.NewLine}, StringSplitOptions.None)
        Assert.Equal(frmMain.IMP_EXP_INTESTAZIONE, lines(0))

        ' Rows are matched by name: Energia already exists in the target and is overwritten,
        ' Seriale is new and appended, so one is added and one modified.
        Dim result As VariabiliCsv.Esito = VariabiliCsv.Importa(target, lines, frmMain.IMP_EXP_INTESTAZIONE, frmMain.IMP_EXP_SEP, Application2.Log())

        Assert.Null(result.Errore)
        Assert.Equal(1, result.Aggiunte)
        Assert.Equal(1, result.Modificate)
        ' The modified Energia took all of the source's fields, and the appended Seriale comes
        ' second, as it does in the source.
        Assert.Equal(Snapshot(source), Snapshot(target))
        ' An appended variable is linked to the device it was imported into.
        Assert.Same(target, target.Variabili(1).Dispositivo)
    End Sub

    <Fact>
    Public Sub CsvImport_IntoTheSameDevice_ModifiesEveryVariable()
        Dim d As Dispositivo = NewDevice()
        ' Scaled with a type whose default value is no number: only a type change may reset it.
        Dim scaled As Variabile = NewVariable("Nulla", "1.8.0", ProtocolDataType.NullData, True, "")
        scaled.Scaling.Enabled = True
        d.Variabili.Add(scaled)
        d.Variabili.Add(NewVariable("Dopo", "2.8.0", ProtocolDataType.TypeFloat32, True, ""))
        Dim lines() As String = VariabiliCsv.Esporta(d, frmMain.IMP_EXP_INTESTAZIONE, frmMain.IMP_EXP_SEP).Split(New String() {Environment.NewLine}, StringSplitOptions.None)

        ' Nothing is accepted as the log, and both rows match existing names, so both count as
        ' modified.
        Dim result As VariabiliCsv.Esito = VariabiliCsv.Importa(d, lines, frmMain.IMP_EXP_INTESTAZIONE, frmMain.IMP_EXP_SEP, Nothing)

        Assert.Null(result.Errore)
        Assert.Equal(2, result.Modificate)
    End Sub

    <Fact>
    Public Sub CsvImport_WrongHeader_IsRejectedAndChangesNothing()
        Dim d As Dispositivo = NewDevice()
        d.Variabili.Add(NewVariable("V1", "1.8.0", ProtocolDataType.TypeFloat32, True, "uno"))
        ' The header does not match IMP_EXP_INTESTAZIONE, so the import stops before the data row
        ' is read.
        Dim lines() As String = {"Name;Indirizzo;TipoDati", "V2;2.8.0;" & CInt(ProtocolDataType.TypeFloat32)}

        Dim result As VariabiliCsv.Esito = VariabiliCsv.Importa(d, lines, frmMain.IMP_EXP_INTESTAZIONE, frmMain.IMP_EXP_SEP, Nothing)

        Assert.Equal(Global.Landador.My.Resources.TestiCommon.ImportErrorCSV, result.Errore)
        ' The device still holds only its original variable.
        Assert.Equal(New String() {"V1"}, d.Variabili.Select(Function(v) v.Name).ToArray())
    End Sub

    <Fact>
    Public Sub CsvImport_BadRow_IsRejectedBeforeAnyChange()
        Dim d As Dispositivo = NewDevice()
        Dim header As String = frmMain.IMP_EXP_INTESTAZIONE
        ' The seventh field is the active flag: 1 is accepted and forse is not.
        Dim ok As String = String.Join(";", "A", "15", "x", "1.8.0", CInt(ProtocolDataType.TypeFloat32), "0", "1", "")
        Dim badActive As String = String.Join(";", "B", "15", "x", "2.8.0", CInt(ProtocolDataType.TypeFloat32), "0", "forse", "")

        Dim result As VariabiliCsv.Esito = VariabiliCsv.Importa(d, {header, ok, badActive}, header, frmMain.IMP_EXP_SEP, Nothing)

        ' The second row fails on its active flag, and the first row was not added either, so
        ' every row is checked before any change is made.
        Assert.EndsWith(Global.Landador.My.Resources.TestiCommon.ImportErrorActive, result.Errore)
        Assert.Empty(d.Variabili)
        ' A row of only four fields fails with the ImportErrorNum text.
        result = VariabiliCsv.Importa(d, {header, "A;15;x;1.8.0"}, header, frmMain.IMP_EXP_SEP, Nothing)
        Assert.EndsWith(Global.Landador.My.Resources.TestiCommon.ImportErrorNum, result.Errore)
    End Sub

    <Fact>
    Public Sub Dialogs_AddConnectionDeviceAndVariable_ThroughTheirSaveCode()
        Dim existing As Dispositivo = NewDevice()
        Dim taken As String = existing.Connessione.Name

        Using cf As New ConnectionForm()
            ' The name is copied from an existing connection to test how the dialog handles a name
            ' that is already taken.
            cf.txtNome.Text = taken
            cf.txtHost.Text = "127.0.0.1"
            cf.nudPorta.Value = 4059
            cf.txtDescrizione.Text = "contatore"
            ' Salva runs the dialog's save code without showing the dialog and returns True on
            ' success, after which the new connection is in the project.
            Assert.True(cf.Salva())
            Dim conn As Connessione = cf.Connessione
            Assert.Contains(conn, mProject.Connessioni)
            ' The name was taken: the dialog made it unique.
            Assert.NotEqual(taken, conn.Name)
            Assert.Single(mProject.Connessioni, Function(c) c.Name = conn.Name)
            Assert.Equal("127.0.0.1", conn.HostRemoto)
            Assert.Equal(4059, conn.PortaRemota)
            Assert.Equal("contatore", conn.Description)

            Dim connNode As New ConnectionTreeNode(conn)
            Using df As New DeviceForm(connNode, Nothing)
                df.txtNome.Text = "Contatore1"
                df.cmbProtocollo.SelectedItem = ProtocolType.IEC
                df.txtIndirizzoIEC.Text = "12345678"
                Assert.True(df.Salva())
                ' Azione stays None after a plain save.
                Assert.Equal(DeviceForm.DeviceFormAction.None, df.Azione)
            End Using
            Dim disp As Dispositivo = Assert.Single(conn.Dispositivi)
            Assert.Equal("Contatore1", disp.Name)
            Assert.Equal("12345678", disp.IndirizzoIEC)
            Assert.Same(conn, disp.Connessione)

            Using vf As New VariableForm(New DeviceTreeNode(disp))
                vf.txtNome.Text = "Energia"
                vf.txtIndirizzo.Text = "1.8.0"
                vf.cmbTipoDati.SelectedItem = ProtocolDataType.TypeFloat32
                ' The variable is added to the device behind the DeviceTreeNode and linked back to
                ' it, and TipoDati is stored as the enum's integer value.
                Assert.True(vf.Salva())
            End Using
            Dim v As Variabile = Assert.Single(disp.Variabili)
            Assert.Equal("Energia", v.Name)
            Assert.Equal("1.8.0", v.Indirizzo)
            Assert.Equal(CInt(ProtocolDataType.TypeFloat32), v.TipoDati)
            Assert.Same(disp, v.Dispositivo)
        End Using
    End Sub

    <Fact>
    Public Sub StatusWindow_Cancel_RaisesCancelAndTheModalShowReturns()
        Using s As New Landador.Background.Stato
            ' cancelled counts Cancel events over both rounds, so after round n it must equal n.
            Dim cancelled As Integer = 0
            AddHandler s.Cancel, Sub(sender, e)
                                     cancelled += 1
                                     ' Closing from the handler ends the modal Show, and the
                                     ' checks below then show the window was hidden, not disposed,
                                     ' so it can be reused.
                                     s.Close()
                                 End Sub
            For round As Integer = 1 To 2
                ' The window is shown again for every read: the same instance, not disposed.
                Using t As New System.Windows.Forms.Timer With {.Interval = 200}
                    AddHandler t.Tick, Sub(sender, e)
                                           ' The timer stops itself so that it fires only once,
                                           ' and Percent is set before the click so Cancel is
                                           ' pressed while progress is shown.
                                           t.Stop()
                                           s.Percent = 50
                                           s.btnAnnulla.PerformClick()
                                       End Sub
                    ' Should Cancel not close the window, this ends the modal loop so the test fails instead of hanging.
                    Using watchdog As New System.Windows.Forms.Timer With {.Interval = 5000}
                        AddHandler watchdog.Tick, Sub(sender, e)
                                                      watchdog.Stop()
                                                      s.DialogResult = DialogResult.Abort
                                                      s.Hide()
                                                  End Sub
                        t.Start()
                        watchdog.Start()
                        ' With Modal, Show blocks here and runs the message loop until the handler
                        ' closes the window or the watchdog hides it.
                        s.Show("lettura " & round, Landador.Background.WindowOptions.Modal)
                    End Using
                End Using
                Assert.Equal(round, cancelled)
                Assert.False(s.Visible)
                Assert.False(s.IsDisposed)
                ' The caption passed to Show becomes the window's text for that round.
                Assert.Equal("lettura " & round, s.Text)
            Next
        End Using
    End Sub

    ''' <summary>The meter stand-in's sample data file (stubs/meter/meter.txt), found upwards from the tests.</summary>
    Private Shared Function MeterFile() As String
        ' The search starts at the folder of the test assembly and moves up one folder on each
        ' pass.
        Dim dir As String = IO.Path.GetDirectoryName(GetType(GuiTests).Assembly.Location)
        Do While Not String.IsNullOrEmpty(dir)
            Dim f As String = IO.Path.Combine(dir, "stubs", "meter", "meter.txt")
            If IO.File.Exists(f) Then Return f
            ' A meter.txt directly in the folder is accepted too.
            If IO.File.Exists(IO.Path.Combine(dir, "meter.txt")) Then Return IO.Path.Combine(dir, "meter.txt")
            ' GetDirectoryName of a root gives Nothing, which ends the loop.
            dir = IO.Path.GetDirectoryName(dir)
        Loop
        Throw New IO.FileNotFoundException("stubs/meter/meter.txt")
    End Function

    <Fact>
    Public Sub MainWindow_CopyPasteDeleteDevice_AndPollTheMeter()
        ' The settings and licence files go into a new temporary folder, which the Finally block
        ' removes.
        Dim dir As String = IO.Path.Combine(IO.Path.GetTempPath(), "GuiTests_" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(dir)
        Dim oldSettings As Settings = Application2.Settings()
        Dim oldLicence As LicenceSettings = Application2.LicenceSettings()
        ' The old settings and licence are kept for the Finally block, and the new ones are read
        ' from files in the empty folder.
        Application2.SetSettings(Settings.Restore(IO.Path.Combine(dir, "settings.xml")))
        Application2.SetLicenceSettings(LicenceSettings.RestoreOrEmpty(IO.Path.Combine(dir, "licence.xml")))
        Application2.ApplyLanguage()
        Dim f As New frmMain
        Application2.SetMainForm(f)
        Try
            f.Show()
            ' DoEvents lets the window's Load and first layout run before the test touches it.
            Application.DoEvents()
            ' The window's Load made a new project: the device goes in through the model.
            Dim d As Dispositivo = NewDevice()
            ' Load replaced the application's project, so the test project is installed again
            ' before the tree is built.
            Application2.SetProject(mProject)
            d.Variabili.Add(NewVariable("V1", "1.8.0", ProtocolDataType.TypeFloat32, True, ""))
            ' updateTV rebuilds the tree from the project, and connection nodes are keyed by name,
            ' which TV.Nodes(conn.Name) relies on.
            f.updateTV()
            Dim conn As Connessione = d.Connessione
            Dim connNode As TreeNode = f.TV.Nodes(conn.Name)
            ' Selecting the device node fills the variables grid with that device's variables.
            f.TV.SelectedNode = connNode.Nodes(0)
            f.TV.Focus()
            Application.DoEvents()
            ' The grid has one row ahead of the variables, so a single variable gives a count of 2
            ' and sits at index 1, bound to the Variabile object itself.
            Assert.Equal(2, f.grdVariabili.Rows.Count)
            Assert.Same(d.Variabili(0), f.grdVariabili.Rows(1).DataSource)

            f.msEditCopia.PerformClick()
            ' Paste after Copy, with the device selected, adds a copy named D1_1 that holds its
            ' own copies of the variables.
            f.msEditIncolla.PerformClick()
            Assert.Equal(New String() {"D1", "D1_1"}, conn.Dispositivi.Select(Function(x) x.Name).ToArray())
            Assert.Equal(2, connNode.Nodes.Count)
            Dim copy As Dispositivo = conn.Dispositivi(1)
            Assert.Equal("V1", Assert.Single(copy.Variabili).Name)
            Assert.NotSame(d.Variabili(0), copy.Variabili(0))

            f.TV.SelectedNode = connNode.Nodes(1)
            f.TV.Focus()
            ' Delete acts on the selected node, so the copy leaves both the model and the tree.
            f.msEditElimina.PerformClick()
            Assert.Equal(New String() {"D1"}, conn.Dispositivi.Select(Function(x) x.Name).ToArray())
            Assert.Equal(1, connNode.Nodes.Count)

            ' Polling against the meter stand-in: the value read reaches the variables grid.
            Dim meter As New MeterStandIn.Meter(MeterFile())
            meter.Start(0)
            Try
                conn.TipoConnessione = TipiConnessione.TCP
                conn.HostRemoto = "127.0.0.1"
                conn.PortaRemota = meter.Port
                d.IndirizzoIEC = "12345678"
                d.PasswordLogin = "00000000"
                d.Attivo = True
                f.TV.SelectedNode = connNode.Nodes(0)
                ' With the device selected, its status changes refresh the device grid.
                Dim refreshes As Integer = 0
                ' Only Reset events are counted: a status change of the selected device refreshes
                ' the whole device grid.
                AddHandler f.bsDispositivo.ListChanged, Sub(s, e) If e.ListChangedType = ComponentModel.ListChangedType.Reset Then refreshes += 1
                f.msStart.PerformClick()
                ' Start enables tag writes and swaps the Start menu item for Stop.
                Assert.True(Application2.IsTagWriteEnabled())
                Assert.True(f.msStop.Visible)
                Dim shown As Variabile = CType(f.grdVariabili.Rows(1).DataSource, Variabile)
                ' Polling runs in the background, so the loop pumps messages every 50 ms for up to
                ' 15 seconds until the variable's read time is no longer Mai and the device grid
                ' has refreshed.
                Dim limit As DateTime = DateTime.Now.AddSeconds(15)
                Do While (shown.LastReadTime = "Mai" OrElse refreshes = 0) AndAlso DateTime.Now < limit
                    Application.DoEvents()
                    Thread.Sleep(50)
                Loop
                Assert.Same(d.Variabili(0), shown)
                ' The value is converted with the invariant culture, so the check does not depend
                ' on the machine's decimal separator.
                Assert.Equal(1234.567, Convert.ToDouble(shown.Value, Globalization.CultureInfo.InvariantCulture), 3)
                Assert.True(refreshes > 0)
                f.msStop.PerformClick()
            Finally
                ' Stopping the meter in Finally frees its port even when an assertion fails.
                meter.Stop()
            End Try
            Assert.False(Application2.IsTagWriteEnabled())
            Assert.True(f.msStart.Visible)

            ' Sorting the variables grid: clicks on the name column's header, one per direction.
            d.Variabili.Add(NewVariable("A0", "2.8.0", ProtocolDataType.TypeFloat32, True, ""))
            ' AggiornaGrids rebinds the grid after A0 is added, which places A0 after V1.
            f.AggiornaGrids()
            Dim griglia As DataGridView = f.grdVariabili.Controls.OfType(Of DataGridView)().Single()
            ' OnColumnHeaderMouseClick is protected, so it is called by reflection to act like a
            ' real click on the header.
            Dim clic As Reflection.MethodInfo = GetType(DataGridView).GetMethod("OnColumnHeaderMouseClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            Dim nomi As Func(Of String()) = Function() {CType(f.grdVariabili.Rows(1).DataSource, Variabile).Name, CType(f.grdVariabili.Rows(2).DataSource, Variabile).Name}
            Assert.Equal(New String() {"V1", "A0"}, nomi())
            For Each attesa In {New With {.Nomi = New String() {"A0", "V1"}, .Freccia = SortOrder.Ascending},
                                New With {.Nomi = New String() {"V1", "A0"}, .Freccia = SortOrder.Descending}}
                ' Column 2 holds the names: the first click sorts ascending, A0 before V1, and the
                ' second sorts descending.
                clic.Invoke(griglia, {New DataGridViewCellMouseEventArgs(2, -1, 5, 5, New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0))})
                Assert.Equal(attesa.Nomi, nomi())
                Assert.Equal(attesa.Freccia, griglia.Columns(2).HeaderCell.SortGlyphDirection)
            Next

            ' The 3rd row is current, then a device with one variable is selected.
            d.Variabili.Add(NewVariable("B0", "3.8.0", ProtocolDataType.TypeFloat32, True, ""))
            f.AggiornaGrids()
            ' The current cell is on the third row, which the next device's one-variable list
            ' lacks, and after the switch the grid still has to show W1 on row 1.
            griglia.CurrentCell = griglia.Rows(2).Cells(2)
            Dim altro As Dispositivo = NewDevice()
            altro.Variabili.Add(NewVariable("W1", "1.8.0", ProtocolDataType.TypeFloat32, True, ""))
            f.updateTV()
            f.TV.SelectedNode = f.TV.Nodes(altro.Connessione.Name).Nodes(0)
            Assert.Same(altro.Variabili(0), f.grdVariabili.Rows(1).DataSource)

            ' Minimized to the tray, the window saves the state it is restored to.
            f.WindowState = FormWindowState.Minimized
            Application.DoEvents()
            ' While minimized, the saved state stays Normal, the state the window is restored to.
            Assert.Equal(FormWindowState.Normal, f.Impostazioni.WindowState)
        Finally
            ' Running is cleared before the form is disposed and the old settings and licence are
            ' put back.
            Application2.SetRunning(False)
            f.Dispose()
            Application2.SetMainForm(Nothing)
            Application2.SetSettings(oldSettings)
            Application2.SetLicenceSettings(oldLicence)
            ' The recursive delete removes the settings and licence files written during the test.
            IO.Directory.Delete(dir, True)
        End Try
    End Sub

End Class
