Imports System.IO
Imports Microsoft.Win32

''' <summary>
''' Part 002, the service manager window: Register and Unregister of the OPC server, pressed on the
''' window, write and remove the keys in Mono's registry, kept in a test folder (MONO_REGISTRY_PATH).
''' </summary>
Public Class ServiceManagerTests

    Private Const GUID As String = "{E776B3CE-AF93-40B8-861E-B01947CF412D}"

    <Fact>
    Public Sub RegisterWritesTheOpcKeysAndUnregisterRemovesThem()
        ' Mono reads MONO_REGISTRY_PATH when the process first opens HKCR; .ci sets it for the whole run.
        Dim store As String = Environment.GetEnvironmentVariable("MONO_REGISTRY_PATH")
        If String.IsNullOrEmpty(store) Then
            store = Path.Combine(Path.GetTempPath(), "landador-registry-" & System.Guid.NewGuid().ToString("N"))
            Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", store)
        End If
        ' The README step: HKCR\CLSID and HKCR\AppID exist, as on Windows.
        Directory.CreateDirectory(Path.Combine(store, "ClassesRoot", "clsid"))
        Directory.CreateDirectory(Path.Combine(store, "ClassesRoot", "appid"))
        Dim work As String = Path.Combine(Path.GetTempPath(), "landador-manager-" & System.Guid.NewGuid().ToString("N"))

        Dim frm As Landador.frmMain = AvviaInCartella(work)
        Try
            File.WriteAllBytes(Landador.Globali.Setting.ServiceFilePath, New Byte() {})
            frm.Show()
            Application.DoEvents()
            Assert.True(frm.btnRegistryAdd.Enabled, "the window enables Register for an administrator (root) only")

            frm.btnRegistryAdd.PerformClick()

            Using k As RegistryKey = Registry.ClassesRoot.OpenSubKey("CLSID\" & GUID)
                Assert.Equal("Landador OPC Server Dlms", k.GetValue(""))
                Assert.Equal(GUID, k.GetValue("AppID"))
            End Using
            Using k As RegistryKey = Registry.ClassesRoot.OpenSubKey("CLSID\" & GUID & "\ProgID")
                Assert.Equal("Landador.DLMS.1", k.GetValue(""))
            End Using
            Using k As RegistryKey = Registry.ClassesRoot.OpenSubKey("Landador.DLMS.1\CLSID")
                Assert.Equal(GUID, k.GetValue(""))
            End Using
            Using k As RegistryKey = Registry.ClassesRoot.OpenSubKey("AppID\" & GUID)
                Assert.Equal("DlmsService", k.GetValue("LocalService"))
            End Using
            Assert.NotNull(Registry.ClassesRoot.OpenSubKey("AppID\Landador OPC Server Dlms"))
            Assert.True(Directory.Exists(Path.Combine(store, "ClassesRoot", "clsid", GUID.ToLowerInvariant())), "the keys are in the test folder")

            frm.btnRegistryRemove.PerformClick()

            Assert.Null(Registry.ClassesRoot.OpenSubKey("CLSID\" & GUID))
            Assert.Null(Registry.ClassesRoot.OpenSubKey("Landador.DLMS.1"))
            Assert.Null(Registry.ClassesRoot.OpenSubKey("AppID\" & GUID))
            Assert.Null(Registry.ClassesRoot.OpenSubKey("AppID\Landador OPC Server Dlms"))
            Assert.False(Directory.Exists(Path.Combine(store, "ClassesRoot", "clsid", GUID.ToLowerInvariant())))
        Finally
            frm.Dispose()
            Directory.Delete(work, True)
        End Try
    End Sub

    ''' <summary>
    ''' The settings Connect receives from the service show on the options; a switch to English and
    ''' back leaves the two path fields as the code filled them.
    ''' </summary>
    <Fact>
    Public Sub ServiceSettingsShowOnTheWindowAndThePathsOutlastALanguageSwitch()
        Dim work As String = Path.Combine(Path.GetTempPath(), "landador-manager-" & System.Guid.NewGuid().ToString("N"))
        Dim frm As Landador.frmMain = AvviaInCartella(work)
        Try
            frm.Show()
            Application.DoEvents()

            ' What Connect receives from the service.
            Dim ricevute As New Landador.ServiceSettings With {.ExitWithNoClient = True, .ProjectFile = Path.Combine(work, "progetto.xml")}
            Call New Landador.Communication.ChannelCallbackHandler().SendSettings(ricevute)
            Assert.True(frm.chkExitWithNoClient.Checked)

            frm.msStrumentiInglese.PerformClick()
            frm.msStrumentiItaliano.PerformClick()
            Assert.Equal(Path.Combine(work, "Dlms.exe"), frm.lblServiceFilePath.Text)
            Assert.Equal(ricevute.ProjectFile, frm.lblProjectFile.Text)
        Finally
            frm.Dispose()
            Directory.Delete(work, True)
        End Try
    End Sub

    ''' <summary>
    ''' The window started as Main starts it, its settings file and service file in the folder work.
    ''' </summary>
    Private Shared Function AvviaInCartella(ByVal work As String) As Landador.frmMain
        Directory.CreateDirectory(work)
        Dim frm As Landador.frmMain = Landador.Globali.Avvia()
        Landador.Globali.Setting.File = Path.Combine(work, "Settings.xml")
        Landador.Globali.Setting.ServiceFilePath = Path.Combine(work, "Dlms.exe")
        Return frm
    End Function

End Class
