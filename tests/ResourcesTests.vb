Imports System.Globalization
Imports System.IO
Imports System.Reflection
Imports Landador
Imports Landador.Driver
Imports Landador.DriverIO

''' <summary>
''' Part 001's settings, embedded texts and data, and the licence stand-ins, read the way the
''' program reads them (Application2, frmMain, ctlSerialParameters, ObjectListForm, Dispositivo).
''' </summary>
Public Class ResourcesTests

    ''' <summary>
    ''' Each call gives a path inside its own GUID-named folder under the temp directory. The folder
    ''' is not created here, so tests that write the file themselves create it first, and every
    ''' caller deletes the whole folder when it finishes.
    ''' </summary>
    Private Shared Function FileTemporaneo(ByVal nome As String) As String
        Return Path.Combine(Path.GetTempPath(), "ResourcesTests_" & Guid.NewGuid().ToString("N"), nome)
    End Function

#Region "Settings"
    <Fact>
    Public Sub Settings_SaveAndRestore_KeepsWhatFrmMainWrites()
        ' A fresh path, so nothing from an earlier run can be read back by mistake.
        Dim file As String = FileTemporaneo("Settings.xml")
        Try
            Dim s As New Settings(file)
            With s
                .Language = Lingue.Inglese
                ' Two recent files are added in a known order, so the check after the restore also
                ' proves that the order is kept.
                .FileRecenti.Add("/tmp/impianto1.dlms")
                .FileRecenti.Add("/tmp/impianto2.dlms")
                .Avviato = True
                .CaricaUltimaConf = True
                .ExitWithNoClient = True
                ' Only Width and Height are set. The restored window settings are checked through
                ' Width alone.
                .SettingsFinestra = New ImpostazioniFinestra With {.Width = 640, .Height = 480}
                .ObjectListColumnsWidths.Add(120)
                .GenericProfileColumnsWidths.Add(80)
                .GenericProfileColumnsWidths.Add(90)
                ' Save takes no path: it writes to the file passed to the constructor.
                .Save()
            End With

            ' The restored object must remember the path it came from, which is checked through
            ' File below.
            Dim letto As Settings = Settings.Restore(file)
            Assert.Equal(Lingue.Inglese, letto.Language)
            Assert.Equal(New Object() {"/tmp/impianto1.dlms", "/tmp/impianto2.dlms"}, letto.FileRecenti.ToArray())
            Assert.True(letto.Avviato AndAlso letto.CaricaUltimaConf AndAlso letto.ExitWithNoClient)
            ' AvviaRidotto is never set, so it must come back False. A flag that was not written
            ' keeps its default.
            Assert.False(letto.AvviaRidotto)
            Assert.Equal(640, letto.SettingsFinestra.Width)
            Assert.Equal(New Integer() {120}, letto.ObjectListColumnsWidths.ToArray())
            Assert.Equal(New Integer() {80, 90}, letto.GenericProfileColumnsWidths.ToArray())
            Assert.Equal(file, letto.File)

            ' frmMain assigns its recent list back; Nothing must leave an empty list.
            letto.FileRecenti = Nothing
            ' Assigning Nothing must leave an empty list behind, so frmMain's loops over the
            ' recent files never meet Nothing.
            Assert.NotNull(letto.FileRecenti)
            Assert.Empty(letto.FileRecenti)
        Finally
            ' The check avoids a second exception from Delete when nothing was ever written, which
            ' would hide the real failure.
            If Directory.Exists(Path.GetDirectoryName(file)) Then Directory.Delete(Path.GetDirectoryName(file), True)
        End Try
    End Sub

    <Fact>
    Public Sub Settings_Restore_MissingOrDamagedFile_GivesDefaultsBoundToTheFile()
        Dim file As String = FileTemporaneo("Settings.xml")
        Try
            ' No file exists yet. Restore must still give defaults: a non-Nothing recent list, no
            ' window settings, and File bound to the path so that a later Save writes there.
            Dim mancante As Settings = Settings.Restore(file)
            Assert.NotNull(mancante.FileRecenti)
            Assert.Null(mancante.SettingsFinestra)
            Assert.Equal(file, mancante.File)

            Directory.CreateDirectory(Path.GetDirectoryName(file))
            ' Truncated XML with unclosed elements drives the damaged-file branch of Restore.
            System.IO.File.WriteAllText(file, "<Settings><Language>")
            Dim danneggiato As Settings = Settings.Restore(file)
            ' Italiano is the language the defaults carry.
            Assert.Equal(Lingue.Italiano, danneggiato.Language)
            Assert.NotNull(danneggiato.FileRecenti)
            Assert.Equal(file, danneggiato.File)
        Finally
            If Directory.Exists(Path.GetDirectoryName(file)) Then Directory.Delete(Path.GetDirectoryName(file), True)
        End Try
    End Sub
#End Region

#Region "Testi"
    ''' <summary>
    ''' Every text property returns a text, and every ...Format function puts each of its
    ''' arguments into the text (a missing key gives Nothing and String.Format then throws).
    ''' </summary>
    <Fact>
    Public Sub Texts_EveryPropertyReturnsText_EveryFormatUsesItsArguments()
        ' The three resource classes whose texts the program shows.
        Dim classi() As Type = {GetType(Global.Landador.My.Resources.TestiCommon), GetType(Global.Landador.My.Resources.TestiDlms), GetType(Global.Landador.My.Resources.TestiSrvChannel)}
        ' NonPublic is included because generated My.Resources members are Friend unless they are
        ' made public.
        Dim flag As BindingFlags = BindingFlags.Static Or BindingFlags.NonPublic Or BindingFlags.Public
        For Each t As Type In classi
            For Each p As PropertyInfo In t.GetProperties(flag)
                ' This skips the non-text properties such as ResourceManager and Culture.
                If p.PropertyType IsNot GetType(String) Then Continue For
                Dim testo As String = CStr(p.GetValue(Nothing, Nothing))
                Assert.False(String.IsNullOrEmpty(testo), t.Name & "." & p.Name)
            Next
            For Each m As MethodInfo In t.GetMethods(flag)
                ' A property getter such as get_DefDateTimeFormat also ends in "Format". It has no
                ' parameters, so its argument array is empty and the inner check passes without
                ' testing anything.
                If Not m.Name.EndsWith("Format") OrElse m.ReturnType IsNot GetType(String) Then Continue For
                ' The upper bound is count minus one, so a method with no parameters gets an empty
                ' array.
                Dim args(m.GetParameters().Length - 1) As Object
                For i As Integer = 0 To args.Length - 1
                    ' Distinct markers show which placeholder went missing. For two parameters
                    ' they are "ARG0X" and "ARG1X", and the trailing X stops "ARG1" from matching
                    ' inside "ARG10X".
                    args(i) = "ARG" & i & "X"
                Next
                Dim testo As String = CStr(m.Invoke(Nothing, args))
                For Each a As Object In args
                    Assert.True(testo.Contains(CStr(a)), t.Name & "." & m.Name & ": " & testo)
                Next
            Next
        Next
        ' The default date-time format is applied with the invariant culture. The expected text
        ' shows day before month, a four-digit year, and zero-padded 24-hour time.
        Assert.Equal("30/01/2026 08:05:09", New Date(2026, 1, 30, 8, 5, 9).ToString(Global.Landador.My.Resources.TestiCommon.DefDateTimeFormat, CultureInfo.InvariantCulture))
    End Sub

    <Fact>
    Public Sub ApplicationLanguage_PlaceholderKeepsCulture_RealNameChangesIt()
        ' The UI culture is shared process state, so it is saved here and put back in Finally.
        Dim prima As CultureInfo = AppHost.ApplicationLanguage.UICulture
        Try
            ' A name that must leave the culture unchanged: afterwards the culture name still
            ' equals the saved one.
            AppHost.ApplicationLanguage.ChangeUICulture(StringResolver.ResolveString(-1299193410))
            Assert.Equal(prima.Name, AppHost.ApplicationLanguage.UICulture.Name)
            ' A real culture name does change it.
            AppHost.ApplicationLanguage.ChangeUICulture("en-US")
            Assert.Equal("en-US", AppHost.ApplicationLanguage.UICulture.Name)
            ' The service path then reads its texts in that culture: the neutral texts remain.
            Global.Landador.My.Resources.TestiSrvChannel.Culture = AppHost.ApplicationLanguage.UICulture
            ' The utility texts are switched to the same culture, so the reads below go through
            ' it.
            Landador.Language.SetUtilityLanguage(AppHost.ApplicationLanguage.UICulture)
            ' With the new culture the text still comes back, falling back to the neutral
            ' resources when no matching culture-specific ones exist.
            Assert.False(String.IsNullOrEmpty(Global.Landador.My.Resources.TestiSrvChannel.ServiceHostStateFormat("Opened")))
            ' A loader built after the switch must still produce connection-type rows.
            Assert.NotEmpty(New ResourceDataLoader().TipoConnessioneManager.Rows)
        Finally
            ' Culture, resource culture and utility language are all restored, so later tests see
            ' the state they started with.
            AppHost.ApplicationLanguage.ChangeUICulture(prima.Name)
            Global.Landador.My.Resources.TestiSrvChannel.Culture = Nothing
            Landador.Language.SetUtilityLanguage(Nothing)
        End Try
    End Sub
#End Region

#Region "ResourceDataLoader"
    ''' <summary>
    ''' frmMain puts the connection types into a Hashtable keyed by TipiConnessione.
    ''' </summary>
    <Fact>
    Public Sub ConnectionTypes_FillFrmMainsMap_TcpAndSerial()
        Dim loader As New ResourceDataLoader
        Dim mappa As New Hashtable
        For i As Integer = 0 To loader.TipoConnessioneManager.Count - 1
            ' Hashtable.Add throws on a duplicate key, so this loop also proves that no connection
            ' type appears twice.
            mappa.Add(loader.TipoConnessioneManager.Item(i).TipoConnessione, loader.TipoConnessioneManager.Item(i).TipoConnessioneDescrizione)
        Next
        Assert.True(mappa.ContainsKey(TipiConnessione.TCP))
        Assert.True(mappa.ContainsKey(TipiConnessione.Seriale))
        For Each descrizione As Object In mappa.Values
            Assert.False(String.IsNullOrEmpty(CStr(descrizione)))
        Next
    End Sub

    ''' <summary>
    ''' ctlSerialParameters fills its lists from Application2.LanguageSetup, selects the baud rate
    ''' by its text and the parity by its ParityEnum value as list index, and reads both back.
    ''' </summary>
    <Fact>
    Public Sub SerialParametersControl_ShowsAndReadsBackBaudAndParity()
        ' LanguageSetup is global. The control reads it on creation, so it is swapped here and put
        ' back in Finally.
        Dim prima As ResourceDataLoader = Application2.LanguageSetup()
        Try
            Application2.SetLanguageSetup(New ResourceDataLoader)
            ' The control is created after the swap, so its lists are filled from the fresh
            ' loader.
            Using ctl As New Finestre.ctlSerialParameters
                ' The first baud-rate item is the text "300".
                Assert.Equal("300", CStr(ctl.cmbBaudrate.Items(0)))
                Assert.Equal([Enum].GetValues(GetType(ParityEnum)).Length, ctl.cmbParità.Items.Count)
                ' The parity list is indexed by ParityEnum value, so its order must follow the
                ' enum's values.
                Assert.Equal("Nessuna", CStr(ctl.cmbParità.Items(ParityEnum.None)))
                Assert.Equal("Pari", CStr(ctl.cmbParità.Items(ParityEnum.Even)))
                ' Only the first case sets DataBits. The others compare the default DataBits on
                ' both sides.
                For Each caso As SerialParameters In New SerialParameters() {
                        New SerialParameters With {.BaudRate = 300, .Parity = ParityEnum.Even, .DataBits = 7},
                        New SerialParameters With {.BaudRate = 19200, .Parity = ParityEnum.Odd},
                        New SerialParameters With {.BaudRate = 9600, .Parity = ParityEnum.None}}
                    ' The setter shows the values, and ControlToClass reads them into a fresh
                    ' object, so each field makes a full round trip through the control.
                    ctl.SerialParameters = caso
                    Dim letto As New SerialParameters
                    ctl.ControlToClass(letto)
                    Assert.Equal(caso.BaudRate, letto.BaudRate)
                    Assert.Equal(caso.Parity, letto.Parity)
                    Assert.Equal(caso.DataBits, letto.DataBits)
                Next
            End Using
        Finally
            Application2.SetLanguageSetup(prima)
        End Try
    End Sub
#End Region

#Region "OBIS"
    <Fact>
    Public Sub ObisConfig_DescribesAttributesTypesAndCodes()
        Dim cfg As ConfigObis = Application2.ObisConfig()
        ' CaptureObject.AttributeToString and ObjectListElement.AttributeIDToString
        Assert.Equal("Valore", cfg.ObisDS.GetPageTable().FindByClassAttribute(3, 2).GetDescription())
        ' Class 3, attribute 3 is found by ID and yields its name.
        Assert.Equal("scaler_unit", cfg.ObisDS.GetPageTable().GetObisDatasbyID(3, 3).ObisStr)
        ' An attribute number that the table lacks gives Nothing, not an exception.
        Assert.Null(cfg.ObisDS.GetPageTable().FindByClassAttribute(3, 42))
        ' ObjectListForm names a new variable after the attribute; an unknown one by its number.
        Assert.Equal("buffer", cfg.ObisDS.DLMS.GetAttribute(7, 2).AttributeName)
        ' An unknown attribute is named by its number as text, which ObjectListForm then uses as
        ' the variable name.
        Assert.Equal("42", cfg.ObisDS.DLMS.GetAttribute(3, 42).AttributeName)
        ' Variabile.TipoDatiToString
        Assert.False(String.IsNullOrEmpty(cfg.ObisDS.GetRoleTable().FindByCode(CInt(Global.Landador.Driver.Cosem.Data.DataType.TypeUnsigned16)).GetDescription()))
        ' An unknown data-type code likewise falls back to its number as text.
        Assert.Equal("250", cfg.ObisDS.GetRoleTable().FindByCode(250).GetDescription())
        ' Descriptions of the logical names; the tariff is put into the text.
        Assert.Contains("Energia attiva", cfg.ObisCodes.GetObisDescription(1, 0, 1, 8, 0, 255))
        ' The E group (2) is put into the text as the tariff number.
        Assert.Contains("tariffa 2", cfg.ObisCodes.GetObisDescription(1, 0, 1, 8, 2, 255))
        Assert.Equal("Orologio", cfg.ObisCodes.GetObisDescription(0, 0, 1, 0, 0, 255))
        ' A logical name that matches nothing gives "???".
        Assert.Equal("???", cfg.ObisCodes.GetObisDescription(9, 9, 9, 9, 9, 9))
        ' The readout types (AutoImportConfig) are keyed by A, B and C joined by the separator.
        Dim sep As String = StringResolver.ResolveString(-1299216299)
        ' For A=1, B=8, C=0 the key is "1", separator, "8", separator, "0". The row's Version must
        ' also equal the float type code.
        Assert.Contains(cfg.Obis, Function(r) r.Name() = "1" & sep & "8" & sep & "0" AndAlso r.Version() = CInt(ProtocolDataType.TypeFloat32))
    End Sub
#End Region

#Region "Licenza"
    ''' <summary>
    ''' Without a dongle and without a valid registration, in both licence modes, the program
    ''' stays in its demo mode.
    ''' </summary>
    <Fact>
    Public Sub Licence_StandInsRefuse_BothModes()
        ' The licence settings are global, so they are saved here and restored in Finally.
        Dim prima As LicenceSettings = Application2.LicenceSettings()
        Try
            ' Both the dongle mode (False) and the software-licence mode (True) are tried.
            For Each software As Boolean In New Boolean() {False, True}
                Application2.SetLicenceSettings(New LicenceSettings With {.SoftwareLicence = software, .InstallationCode = "INST", .RegistrationCode = "REG"})
                ' The codes are passed to the counter the way the program does, before the checks.
                Application2.LicenceCounter.SetSerialNumber(Application2.LicenceSettings.InstallationCode)
                Application2.LicenceCounter.SetLicenceNumber(Application2.LicenceSettings.RegistrationCode)
                Assert.False(Application2.CheckLicence())
                Assert.False(Application2.IsLicenceValidForTwo())
            Next
            ' The connection counter gives the same refusal after the loop.
            Assert.False(Application2.ConnectionCounter.IsValidLicence())
        Finally
            Application2.SetLicenceSettings(prima)
        End Try
    End Sub

    <Fact>
    Public Sub LicenceSettings_RestoreOrEmpty_DamagedFile_GivesEmpty_AndLicenceDialogHasTwoOptions()
        Dim file As String = FileTemporaneo("licence.xml")
        Try
            Directory.CreateDirectory(Path.GetDirectoryName(file))
            ' Plain text that is not XML drives the damaged-file path.
            System.IO.File.WriteAllText(file, "non xml")
            Dim ls As LicenceSettings = LicenceSettings.RestoreOrEmpty(file)
            ' RestoreOrEmpty gives an empty registration code and the dongle mode instead of
            ' throwing.
            Assert.Equal(String.Empty, ls.RegistrationCode)
            Assert.False(ls.SoftwareLicence)
        Finally
            ' No check is needed here, because the folder was created above.
            Directory.Delete(Path.GetDirectoryName(file), True)
        End Try
        ' LicenseInfoDialog reads options (0) and (1).
        Assert.True(AppSettingsModule.AppDataTestoList().Count >= 2)
        ' LicenseInfoDialog also needs the application icon.
        Assert.NotNull(AppSettingsModule.AppIcon)
    End Sub
#End Region

End Class
