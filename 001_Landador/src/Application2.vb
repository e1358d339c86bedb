' Holds application-wide state in module fields and exposes it through getter and setter methods.
' Main starts either the desktop launcher or the service host, and four OPC server tags report the
' connection flag, project file, device limit and device count. RegisterTags must run before
' SetTagWriteEnabled or UpdateTags can use the tags, and the main form must exist before
' SetRunning is called. Licence checks count the devices in the current project and go to
' LicenceCounter when the software licence setting is on, otherwise to ConnectionCounter. The
' data-folder helpers build the per-user and machine-wide paths once, cache them and create the
' folders on first use.
Imports System.IO
Imports Landador.Finestre
Imports Landador.McLog
Imports Landador.Configurazione
Imports Landador.Driver

Friend Module Application2

#Region "Proprietà condivise"

    Private mFrmMain As frmMain
    Private mLog As Log
    Private mHelp As HTMLHelp
    Private mSettings As Settings
    Private mLicenceSettings As LicenceSettings
    Private mLanguageSetup As ResourceDataLoader
    Private mConfig_Obis As ConfigObis
    Private mProject As Project = New Project
    Private mClientNotifyEnabled As Boolean = False
    Private mTagWriteEnabled As Boolean = False
    Private mDevTable As DevTable = New DevTable(19)
    Private mLicenceTable As LicenceTable = New LicenceTable
    Private mRunning As Boolean = False
    Private mAppDataDir As String = String.Empty
    Private mCommonAppDataDir As String = String.Empty

    Private mVarConnexOk As VarInternal
    Private mVarProjectFile As VarInternal
    Private mVarDeviceLimit As VarInternal
    Private mVarDeviceCount As VarInternal
    Private mExitWithNoClient As Boolean = False
    ''' <summary>
    ''' Declared WithEvents so that OnServerDisconnect, bound through Handles, runs on each
    ''' Disconnect this instance raises; assigning a new instance to the field moves the handler to
    ''' it.
    ''' </summary>
    Private WithEvents mServerOPC As ServerOPC = New ServerOPC

#End Region

#Region "Proprietà"
    Public Function GetServerOpc() As ServerOPC
        Return mServerOPC
    End Function

    Public Function IsRunning() As Boolean
        Return mRunning
    End Function

    ''' <summary>
    ''' The title suffix is appended only when the state changes from False to True, so repeated
    ''' calls with True do not stack it. Whenever the state ends up False, SetText runs, even if it
    ''' was already False.
    ''' </summary>
    Public Sub SetRunning(ByVal running As Boolean)
        If mRunning <> running Then
            mRunning = running

            If (running) Then
                mFrmMain.Text &= " - [VERSIONE DI DEBUG SENZA DONGLE]"
            End If
        End If

        If Not mRunning Then
            mFrmMain.SetText()
        End If
    End Sub

    Public Function MainForm() As frmMain
        Return mFrmMain
    End Function

    Public Function Log() As Log
        Return mLog
    End Function

    Public Sub SetLog(ByVal l As Log)
        mLog = l
    End Sub

    Public Function HelpDocument() As HTMLHelp
        Return mHelp
    End Function

    Public Function Settings() As Settings
        Return mSettings
    End Function

    Public Sub SetSettings(ByVal s As Settings)
        mSettings = s
    End Sub

    Public Function LicenceSettings() As LicenceSettings
        Return mLicenceSettings
    End Function

    Public Sub SetLicenceSettings(ByVal s As LicenceSettings)
        mLicenceSettings = s
    End Sub

    Public Function LanguageSetup() As ResourceDataLoader
        Return mLanguageSetup
    End Function

    Public Sub SetLanguageSetup(ByVal l As ResourceDataLoader)
        mLanguageSetup = l
    End Sub

    Public Function IsClientNotifyEnabled() As Boolean
        Return mClientNotifyEnabled
    End Function
    Public Sub SetClientNotifyEnabled(ByVal a As Boolean)
        mClientNotifyEnabled = a
    End Sub
    Public Function Project() As Project
        Return mProject
    End Function
    Public Sub SetProject(ByVal p As Project)
        mProject = p
    End Sub

    Public Function IsTagWriteEnabled() As Boolean
        Return mTagWriteEnabled
    End Function
    ''' <summary>
    ''' Also copies the flag into the connection tag, so RegisterTags must have run first; otherwise
    ''' the tag field is Nothing and the assignment throws.
    ''' </summary>
    Public Sub SetTagWriteEnabled(ByVal a As Boolean)
        mTagWriteEnabled = a
        mVarConnexOk.Value = a
    End Sub

    Public Function ConnectionCounter() As DevTable
        Return mDevTable
    End Function

    Public Function LicenceCounter() As LicenceTable
        Return mLicenceTable
    End Function

    ''' <summary>
    ''' Creates the OBIS configuration on the first request and returns that same instance on later
    ''' calls.
    ''' </summary>
    Public Function ObisConfig() As ConfigObis
        If mConfig_Obis Is Nothing Then
            mConfig_Obis = New ConfigObis()
        End If
        Return mConfig_Obis
    End Function

    Public Function ExitWithNoClient() As Boolean
        Return mExitWithNoClient
    End Function
    Public Sub SetExitWithNoClient(ByVal a As Boolean)
        mExitWithNoClient = a
    End Sub

#End Region

#Region "Licenza"

    ''' <summary>
    ''' Totals the devices under every connection of the current project; a project with no
    ''' connections gives 0.
    ''' </summary>
    Public Function CountDevices() As Integer
        Dim count As Integer
        For Each con As Connessione In Project().Connessioni
            For Each dev As Dispositivo In con.Dispositivi
                count += 1
            Next
        Next
        Return count
    End Function

    ''' <summary>
    ''' In software-licence mode, the licence counter first gets its own current count and then the
    ''' project's device count, and the second answer is returned. Otherwise the hardware counter is
    ''' refreshed and then given the project count.
    ''' </summary>
    Public Function CheckLicence() As Boolean
        If LicenceSettings().SoftwareLicence Then
            LicenceCounter().AddDevice(LicenceCounter().GetDeviceCount())
            Return LicenceCounter().AddDevice(CountDevices())
        Else
            ConnectionCounter().RefreshLicence()
            Return ConnectionCounter().AddItem(CountDevices())
        End If
    End Function
    ''' <summary>
    ''' When CheckLicence passes, the active counter is asked through SetDevice with index 0. When
    ''' it fails, the result is True without asking the counter.
    ''' </summary>
    Public Function IsLicenceValidForOne() As Boolean
        If CheckLicence() Then
            If (LicenceSettings().SoftwareLicence) Then
                Return LicenceCounter().SetDevice(0)
            Else
                Return ConnectionCounter().SetDevice(0)
            End If
        Else
            Return True
        End If
    End Function
    ''' <summary>
    ''' Follows the same path as IsLicenceValidForOne but uses index 1, and returns False when
    ''' CheckLicence fails.
    ''' </summary>
    Public Function IsLicenceValidForTwo() As Boolean
        If CheckLicence() Then
            If (LicenceSettings().SoftwareLicence) Then
                Return LicenceCounter().SetDevice(1)
            Else
                Return ConnectionCounter().SetDevice(1)
            End If
        Else
            Return False
        End If
    End Function

#End Region

#Region "Metodi privati"

    ''' <summary>
    ''' English sets the UI culture to en-US but uses the invariant culture for number and date
    ''' formatting. Any other language uses it-IT for both. The help document and a new
    ''' ResourceDataLoader are created only after the thread cultures are set.
    ''' </summary>
    Private Sub SetLanguage()
        If (Settings().Language = Lingue.Inglese) Then
            System.Threading.Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo("en-US")
            System.Threading.Thread.CurrentThread.CurrentCulture = Globalization.CultureInfo.InvariantCulture
        Else
            System.Threading.Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo("it-IT")
            System.Threading.Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo("it-IT")
        End If

        SetHelpForLanguage(mSettings.Language)

        mLanguageSetup = New ResourceDataLoader
    End Sub

    ''' <summary>
    ''' A language outside these two cases leaves the previous help document in place.
    ''' </summary>
    Friend Sub SetHelpForLanguage(ByVal lang As Lingue)
        Select Case lang
            Case Lingue.Italiano
                mHelp = New HTMLHelp(App.Assembly & ".chm")
            Case Lingue.Inglese
                mHelp = New HTMLHelp(App.Assembly & ".chm")
        End Select
    End Sub

    Private Function Deserialize() As Boolean
        Return False
    End Function
#End Region

#Region "Metodi pubblici"

    ' The main entry point for the application. 
    <STAThread()> _
    Public Sub Main()
        ' Interactive sessions run the desktop launcher with the command-line arguments.
        ' Non-interactive processes, such as a Windows service, go through ServiceBootstrap.
        If System.Environment.UserInteractive Then

            If Deserialize() Then Exit Sub

            ' Any exception from the launcher is written to the log when one has been set and then
            ' shown in a message box; it is not rethrown.
            Try
                Dim launcher As DesktopLauncher = New DesktopLauncher

                launcher.Run(Environment.GetCommandLineArgs())
            Catch ex As Exception
                If Log() IsNot Nothing Then
                    Log().WriteException(ex.ToString)
                End If
                MsgBox(ex.ToString)
            End Try

        Else

            ServiceBootstrap.RunService()

        End If

    End Sub

#End Region

    ''' <summary>
    ''' The numeric tags start at -1. Because the device count is 0 or more, it always differs from
    ''' -1 and is written on the first UpdateTags call.
    ''' </summary>
    Public Sub RegisterTags()
        mVarConnexOk = New VarInternal(DriverStrings.ServerConnex, String.Empty, False, False, Nothing, True)
        mVarProjectFile = New VarInternal(DriverStrings.ServerListTag, String.Empty, False, String.Empty, Nothing, True)
        mVarDeviceLimit = New VarInternal(DriverStrings.ServerNumTag, String.Empty, False, -1, Nothing, True)
        mVarDeviceCount = New VarInternal(DriverStrings.ServerNumConnexTag, String.Empty, False, -1, Nothing, True)
        mServerOPC.AddTag(mVarConnexOk, Quality.Good)
        mServerOPC.AddTag(mVarProjectFile, Quality.Good)
        mServerOPC.AddTag(mVarDeviceLimit, Quality.Good)
        mServerOPC.AddTag(mVarDeviceCount, Quality.Good)
    End Sub

    ''' <summary>
    ''' Builds the path once from common application data, the company name, and the assembly name
    ''' with its major version. The trailing backslash lets the file-path helpers append a file name
    ''' directly.
    ''' </summary>
    Public Function CommonDataFolder() As String
        If String.IsNullOrEmpty(mCommonAppDataDir) Then
            mCommonAppDataDir = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\" & Res.CommonRes.CompanyName & "\" & App.Assembly & App.VersioneMaggiore & "\"
            If Not Directory.Exists(mCommonAppDataDir) Then
                Directory.CreateDirectory(mCommonAppDataDir)
            End If
        End If
        Return mCommonAppDataDir
    End Function

    ''' <summary>
    ''' Same as CommonDataFolder, but rooted in the current user's roaming application data folder.
    ''' </summary>
    Public Function LocalDataFolder() As String
        If String.IsNullOrEmpty(mAppDataDir) Then
            mAppDataDir = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\" & Res.CommonRes.CompanyName & "\" & App.Assembly & App.VersioneMaggiore & "\"
            If Not Directory.Exists(mAppDataDir) Then
                Directory.CreateDirectory(mAppDataDir)
            End If
        End If
        Return mAppDataDir
    End Function

    ''' <summary>
    ''' Each path helper joins a data folder with the assembly name and a fixed extension, so
    ''' calling any of them creates that folder on first use.
    ''' </summary>
    Public Function SettingsFilePath() As String
        Return LocalDataFolder() & App.Assembly & ".Landador"
    End Function
    Public Function LogFilePath() As String
        Return LocalDataFolder() & App.Assembly & ".Licence"
    End Function

    Public Function LicenceFilePath() As String
        Return LocalDataFolder() & App.Assembly & ".Config"
    End Function
    Public Function ConfigFilePath() As String
        Return LocalDataFolder() & App.Assembly & ".Project"
    End Function

    Public Function CommonConfigFilePath() As String
        Return CommonDataFolder() & App.Assembly & ".csv"
    End Function

    Public Function TagConnected() As VarInternal
        Return mVarConnexOk
    End Function

    Public Function TagProjectFile() As VarInternal
        Return mVarProjectFile
    End Function

    Public Function TagDeviceLimit() As VarInternal
        Return mVarDeviceLimit
    End Function
    Public Function TagDeviceCount() As VarInternal
        Return mVarDeviceCount
    End Function

    ''' <summary>
    ''' Does nothing until RegisterTags has created the tags, and writes each tag only when its
    ''' value has changed. The limit comes from the active counter: a licence count is used as it
    ''' is, and a missing licence is read as -1 before the remapping below.
    ''' </summary>
    Public Sub UpdateTags()
        If TagDeviceCount() IsNot Nothing Then
            Dim tag As Integer = CountDevices()
            If tag <> CType(TagDeviceCount().Value, Integer) Then
                TagDeviceCount().Value = tag
            End If

            Dim nodes As Integer
            If (LicenceSettings().SoftwareLicence) Then
                If LicenceCounter().IsLicence() Then
                    nodes = LicenceCounter().GetLicenceCount()
                Else
                    nodes = -1
                End If
            Else
                If ConnectionCounter().IsLicence() Then
                    nodes = ConnectionCounter().GetLicenceCount()
                Else
                    nodes = -1
                End If
            End If
            ' The 0 check must come before the -1 mapping. In the other order, a missing licence
            ' would become 0 and then Integer.MaxValue. For example, a licence count of 0 shows
            ' 2147483647 on the tag, and no licence shows 0.
            If nodes = 0 Then nodes = Integer.MaxValue 'massimo valore possibile
            If nodes = -1 Then nodes = 0 'senza licenza legge 0

            If nodes <> CType(TagDeviceLimit().Value, Integer) Then
                TagDeviceLimit().Value = nodes
            End If
        End If
    End Sub

    ''' <summary>
    ''' Acts only once no clients remain. Interactively, the main form closes if client notification
    ''' or the exit-with-no-client setting is on. Running as a service, the OPC service stops if the
    ''' service settings ask for it.
    ''' </summary>
    Private Sub OnServerDisconnect(ByVal sender As Object, ByVal e As EventArgs) Handles mServerOPC.Disconnect
        If System.Environment.UserInteractive Then
            If mServerOPC.ClientConnections = 0 AndAlso (IsClientNotifyEnabled() OrElse Settings().ExitWithNoClient) Then
                MainForm().Close()
            End If
        ElseIf ServiceBootstrap.RunsAsService() AndAlso mServerOPC.ClientConnections = 0 AndAlso ServiceBootstrap.GetServiceSettings().ExitWithNoClient Then
            ServiceBootstrap.GetOpcService().Stop()
        End If
    End Sub
End Module
