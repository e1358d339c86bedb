Imports System.Globalization
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection
Imports System.Reflection.Emit
Imports System.Runtime.InteropServices
Imports System.Threading
Imports Landador.Driver
Imports Landador.Driver.Cosem
Imports Landador.Driver.CosemIC

''' <summary>
''' Connessione's tasks (Connetti/Disconnetti, polling, readout, object list, SAP list, profile)
''' driven as the program drives them, against the meter stand-in (stubs/meter) on 127.0.0.1.
''' </summary>
Public Class TaskTests
    Implements IDisposable

    ''' <summary>
    ''' Shared across all test instances and incremented atomically, so each test's connection gets
    ''' its own name (T1, T2, ...) for the whole run.
    ''' </summary>
    Private Shared sCounter As Integer
    ''' <summary>
    ''' Meter server owned by this test: started in the constructor, stopped in Dispose.
    ''' </summary>
    Private ReadOnly mMeter As MeterStandIn.Meter
    Private ReadOnly mConn As New Connessione
    ''' <summary>
    ''' Settings in force before this test, kept so Dispose can restore them after the constructor
    ''' swaps in a fresh Settings.
    ''' </summary>
    Private ReadOnly mSettings As Settings

    Public Sub New()
        ' The log is created only by the first test that finds none; later tests reuse it.
        If Application2.Log() Is Nothing Then Application2.SetLog(New Landador.McLog.Log("TaskTests", False))
        ' Real I/O: not in simulation, whatever settings an earlier test left.
        mSettings = Application2.Settings()
        Application2.SetSettings(New Settings)
        mMeter = New MeterStandIn.Meter(DataFile())
        ' Port 0 lets the system choose a free port; mMeter.Port then reports the one actually
        ' bound.
        mMeter.Start(0)
        ' Distinct names: the devices' OPC tags live in one server for the whole run.
        mConn.Name = "T" & Interlocked.Increment(sCounter).ToString(CultureInfo.InvariantCulture)
        mConn.TipoConnessione = TipiConnessione.TCP
        mConn.HostRemoto = "127.0.0.1"
        ' The connection targets whatever port the meter got, so no fixed port is needed.
        mConn.PortaRemota = mMeter.Port
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The connection is closed before its meter is stopped, and the saved settings are put
        ' back last so the next test starts from them.
        mConn.Disconnetti()
        mMeter.Stop()
        Application2.SetSettings(mSettings)
    End Sub

#Region "Helpers"
    ''' <summary>The stand-in's sample data file, copied next to the tests or in stubs/meter.</summary>
    Private Shared Function DataFile() As String
        ' The search looks first beside the test assembly, then climbs parent folders looking for
        ' stubs/meter/meter.txt until GetDirectoryName yields an empty result at the root.
        Dim dir As String = Path.GetDirectoryName(GetType(TaskTests).Assembly.Location)
        If File.Exists(Path.Combine(dir, "meter.txt")) Then Return Path.Combine(dir, "meter.txt")
        Do While Not String.IsNullOrEmpty(dir)
            Dim f As String = Path.Combine(dir, "stubs", "meter", "meter.txt")
            If File.Exists(f) Then Return f
            dir = Path.GetDirectoryName(dir)
        Loop
        Throw New FileNotFoundException("stubs/meter/meter.txt")
    End Function

    ''' <summary>
    ''' The condition is checked every 50 ms until it holds or ms elapses (20 s by default), and is
    ''' always checked at least once. A timeout returns False instead of throwing, so callers wrap
    ''' it in Assert.True.
    ''' </summary>
    Private Shared Function WaitFor(ByVal condition As Func(Of Boolean), Optional ByVal ms As Integer = 20000) As Boolean
        Dim limit As DateTime = DateTime.Now.AddMilliseconds(ms)
        Do Until condition()
            If DateTime.Now > limit Then Return False
            Thread.Sleep(50)
        Loop
        Return True
    End Function

    ''' <summary>
    ''' The device is active and appended to the connection's Dispositivi, so the next Connetti
    ''' covers it.
    ''' </summary>
    Private Function AddDevice(ByVal name As String, ByVal protocol As Driver.ProtocolType) As Dispositivo
        Dim d As New Dispositivo
        d.Name = name
        d.ProtocolType = protocol
        d.Attivo = True
        d.Timeout = 3000
        d.WatchTime = 1
        d.RefreshTime = 60
        mConn.Dispositivi.Add(d)
        Return d
    End Function

    Private Function IecDevice(ByVal name As String) As Dispositivo
        Dim d As Dispositivo = AddDevice(name, Driver.ProtocolType.IEC)
        d.IndirizzoIEC = "12345678"
        d.PasswordLogin = "00000000"
        Return d
    End Function

    ''' <summary>A DLMS device; LN starts in mode E (IEC sign-on, ACK 2 Z 2), SN straight in HDLC.</summary>
    Private Function DlmsDevice(ByVal name As String, ByVal ln As Boolean) As Dispositivo
        Dim d As Dispositivo = AddDevice(name, Driver.ProtocolType.DLMS)
        d.Referencing = If(ln, ReferencingType.LN, ReferencingType.SN)
        d.StartWithIEC = ln
        d.IndirizzoIEC = String.Empty
        Return d
    End Function

    Private Shared Function IecVar(ByVal name As String, ByVal address As String) As Variabile
        Dim v As New Variabile
        v.Name = name
        v.Indirizzo = address
        ' IEC variables default to 32-bit floats; the OPC test switches its variable to a visible
        ' string.
        v.TipoDati = ProtocolDataType.TypeFloat32
        v.Attivo = True
        Return v
    End Function

    ''' <summary>A variable on attribute 2 of a COSEM object, as ObjectListForm builds it.</summary>
    Private Shared Function DlmsVar(ByVal name As String, ByVal classId As UShort, ByVal obis As String, ByVal shortName As UShort, ByVal tipo As ProtocolDataType) As Variabile
        ' BaseName is the short-name address used with SN referencing, and LogicalName is the OBIS
        ' code as an octet string used with LN.
        Dim el As New ObjectListElement
        el.BaseName = shortName
        Dim ln As New OctetString
        ln.ValueString = obis
        el.LogicalName = ln
        el.ClassID = classId
        el.AttributeID = 2
        Dim v As New Variabile
        v.Element = el
        v.Name = name
        v.TipoDati = tipo
        v.Attivo = True
        Return v
    End Function

    ''' <summary>Runs a single-device task as frmMain.startConnection does and waits for PerformAction.</summary>
    Private Sub RunSingle(ByVal d As Dispositivo, ByVal task As Connessione.TaskType)
        ' The handler only sets this event; the assertion below then waits up to 30 s for it.
        Dim done As New ManualResetEvent(False)
        Dim handler As Connessione.PerformActionEventHandler = Sub(s, e) done.Set()
        ' The handler is attached before Connetti, so a task that ends quickly still signals.
        AddHandler mConn.PerformAction, handler
        ' SelectedDeviceIndex picks the device the task runs on. The task and index are reset at
        ' the end so a later Connetti on the same connection polls again.
        mConn.SelectedDeviceIndex = mConn.Dispositivi.IndexOf(d)
        mConn.Task = task
        mConn.Connetti()
        Assert.True(done.WaitOne(30000), task.ToString & " did not end")
        ' Detached so later RunSingle calls on this connection do not also signal this run's
        ' event.
        RemoveHandler mConn.PerformAction, handler
        mConn.Disconnetti()
        mConn.Task = Connessione.TaskType.Polling
        mConn.SelectedDeviceIndex = -1
    End Sub

    ''' <summary>
    ''' Calls fn(handle, VARIANT*, int*) from native code, as the toolkit calls the write callback,
    ''' and returns the result it sets. Mono's GetDelegateForFunctionPointer gives back the managed
    ''' delegate a pointer was made from, so the call goes through an unmanaged calli.
    ''' </summary>
    Private Shared Function CallToolkitWrite(ByVal fn As IntPtr, ByVal handle As Integer, ByVal value As Object) As Integer
        ' Parameters are (handle, VARIANT pointer, result pointer, target). The first three are
        ' pushed as call arguments and the fourth is the cdecl calli target, matching the
        ' callback's native signature.
        Dim m As New DynamicMethod("ToolkitWrite", Nothing, {GetType(Integer), GetType(IntPtr), GetType(IntPtr), GetType(IntPtr)}, GetType(TaskTests).Module)
        Dim il As ILGenerator = m.GetILGenerator()
        il.Emit(OpCodes.Ldarg_0)
        il.Emit(OpCodes.Ldarg_1)
        il.Emit(OpCodes.Ldarg_2)
        il.Emit(OpCodes.Ldarg_3)
        il.EmitCalli(OpCodes.Calli, CallingConvention.Cdecl, Nothing, {GetType(Integer), GetType(IntPtr), GetType(IntPtr)})
        il.Emit(OpCodes.Ret)
        ' 24 bytes is the size of a VARIANT on 64-bit platforms (16 on 32-bit); the result is one
        ' int32.
        Dim nativeValue As IntPtr = Marshal.AllocHGlobal(24)
        Dim result As IntPtr = Marshal.AllocHGlobal(4)
        Try
            Marshal.GetNativeVariantForObject(value, nativeValue)
            ' Preset to -1 so a callback that never writes the result cannot be mistaken for
            ' success.
            Marshal.WriteInt32(result, -1)
            m.Invoke(Nothing, New Object() {handle, nativeValue, result, fn})
            Return Marshal.ReadInt32(result)
        Finally
            Marshal.FreeHGlobal(nativeValue)
            Marshal.FreeHGlobal(result)
        End Try
    End Function
#End Region

    <Fact>
    Public Sub IecPollingReadsValuesAndWritesQueuedValue()
        Dim d As Dispositivo = IecDevice("M1")
        Dim energy As Variabile = IecVar("Energy", "1.8.0")
        Dim prog As Variabile = IecVar("Prog", "96.50.0")
        d.Variabili.Add(energy)
        d.Variabili.Add(prog)
        Dim newValue As Object = 42
        ' The value is queued before connecting; the polling cycle is what sends it.
        Assert.True(prog.WriteValue(newValue))

        mConn.Connetti()

        ' Both the variable and its device must reach Connesso, which shows a read has completed.
        Assert.True(WaitFor(Function() energy.Status = StatoEnum.Connesso AndAlso d.Status = StatoEnum.Connesso))
        ' The IEC value comes back as text and is parsed with the invariant culture, then compared
        ' to 3 decimal places.
        Assert.Equal(1234.567, Double.Parse(CStr(energy.Value), CultureInfo.InvariantCulture), 3)
        ' Checking the meter's own value proves the queued write was sent, not just stored
        ' locally.
        Assert.True(WaitFor(Function() mMeter.ValueOf("96.50.0") = "42"))
        Assert.Equal(StatoEnum.Connesso, mConn.Status)
    End Sub

    <Theory>
    <InlineData(True)>
    <InlineData(False)>
    Public Sub DlmsPollingReadsRegisterAndWritesQueuedValue(ByVal ln As Boolean)
        Dim d As Dispositivo = DlmsDevice("D1", ln)
        Dim energy As Variabile = DlmsVar("Energy", 3, "1.0.1.8.0.255", &H200US, ProtocolDataType.TypeUnsigned32)
        d.Variabili.Add(energy)
        ' The profile buffer (attribute 2), as "Aggiungi tutti" adds it: polling decodes nothing for it.
        Dim buffer As Variabile = DlmsVar("Buffer", 7, "1.0.99.1.0.255", &H500US, ProtocolDataType.NullData)
        d.Variabili.Add(buffer)

        mConn.Connetti()

        ' Buffer is typed NullData, yet polling must still bring it to Connesso.
        Assert.True(WaitFor(Function() energy.Status = StatoEnum.Connesso AndAlso buffer.Status = StatoEnum.Connesso AndAlso d.Status = StatoEnum.Connesso))
        ' 12345670 Wh with scaler -1.
        Assert.Equal(1234567.0, CDbl(energy.Value), 3)
        Assert.NotNull(buffer.ValoreToString)

        mConn.Disconnetti()
        ' The write is queued while disconnected. The meter is expected to receive the number as
        ' given, 12345680, with no scaler applied.
        Dim newValue As Object = 12345680
        Assert.True(energy.WriteValue(newValue))
        d.StopWaiting()
        mConn.Connetti()
        ' A Contains check is used rather than equality with the meter's stored text.
        Assert.True(WaitFor(Function() mMeter.ValueOf("1.0.1.8.0.255") IsNot Nothing AndAlso mMeter.ValueOf("1.0.1.8.0.255").Contains("12345680")))
    End Sub

    ''' <summary>The meter refuses a SET/WRITE of a read-only attribute: the variable keeps the value read.</summary>
    <Theory>
    <InlineData(True)>
    <InlineData(False)>
    Public Sub DlmsWriteRefusedByMeterKeepsValueRead(ByVal ln As Boolean)
        Dim d As Dispositivo = DlmsDevice("W1", ln)
        Dim voltage As Variabile = DlmsVar("Voltage", 3, "1.0.32.7.0.255", &H220US, ProtocolDataType.TypeUnsigned16)
        d.Variabili.Add(voltage)
        Dim newValue As Object = 2400
        ' WriteValue accepts the value locally; only the meter refuses it.
        Assert.True(voltage.WriteValue(newValue))

        mConn.Connetti()

        ' Waits until the device is waiting and the Scrivi flag is cleared, which shows the write
        ' was attempted.
        Assert.True(WaitFor(Function() d.IsWaiting AndAlso Not voltage.Scrivi))
        Assert.NotEqual(StatoEnum.Connesso, voltage.Status)
        ' 2301 V with scaler -1, as read before the write.
        Assert.Equal(230.1, CDbl(voltage.Value), 3)
        ' The meter still holds the raw 2301, so the refused write changed nothing there.
        Assert.Contains("2301", mMeter.ValueOf("1.0.32.7.0.255"))
    End Sub

    ''' <summary>
    ''' An OPC client's write as the toolkit delivers it: a native call of the write callback
    ''' ServerOPC registered, with the tag's handle and a VARIANT; the next poll takes it to the meter.
    ''' </summary>
    <Fact>
    Public Sub OpcClientWriteReachesMeterOnNextPoll()
        ' As the desktop and service starts do, in the demo mode the licence stand-ins leave.
        If Application2.TagConnected() Is Nothing Then
            ' The OPC server and tags are set up only once per process; later tests find
            ' TagConnected already set.
            Application2.GetServerOpc().Initialize(500, Application2.Log(), True)
            Application2.RegisterTags()
        End If
        Dim d As Dispositivo = IecDevice("O1")
        ' A short refresh makes the next poll, which carries the OPC write, come soon after.
        d.RefreshTime = 1
        Dim code As Variabile = IecVar("Code", "0000600A")
        code.TipoDati = ProtocolDataType.TypeVisibleString
        d.Variabili.Add(code)
        ' A handle above 0 shows the tag was registered when the variable was added, and the
        ' callback needs that handle.
        Assert.True(code.IsWritable AndAlso code.Handle > 0)
        mConn.Connetti()
        Assert.True(WaitFor(Function() d.Status = StatoEnum.Connesso))
        ' Tag writes are enabled only inside the Try; Finally turns them off so other tests do not
        ' see them enabled.
        Application2.SetTagWriteEnabled(True)
        Try
            ' Reflection reads the private delegate that ServerOPC registered as its write
            ' callback.
            Dim callback As [Delegate] = CType(GetType(ServerOPC).GetField("mWriteCallback", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Application2.GetServerOpc()), [Delegate])
            ' The test expects the callback to report 0 for an accepted write.
            Assert.Equal(0, CallToolkitWrite(Marshal.GetFunctionPointerForDelegate(callback), code.Handle, "ABBABA"))
            Assert.True(WaitFor(Function() mMeter.ValueOf("0000600A") = "ABBABA"))
        Finally
            Application2.SetTagWriteEnabled(False)
        End Try
    End Sub

    <Fact>
    Public Sub ReadoutFillsReadoutObjectList()
        Dim d As Dispositivo = IecDevice("R1")

        RunSingle(d, Connessione.TaskType.Readout)

        Assert.Contains(mConn.ReadoutObjectList, Function(i) i.Code() = "1.8.0")
        Assert.Contains(mConn.ReadoutObjectList, Function(i) i.Code() = "32.7.0")
    End Sub

    <Fact>
    Public Sub ObjectListSapListAndProfileReadsFillListsAndCsv()
        ' A GUID-based name keeps each run's folder distinct.
        Dim folder As String = Path.Combine(Path.GetTempPath(), "TaskTests_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        Try
            ReadListsAndProfile(folder)
        Finally
            ' CSV files written beside the folder, whose names begin with the folder's name, are
            ' deleted as well.
            For Each f As String In Directory.GetFiles(Path.GetDirectoryName(folder), Path.GetFileName(folder) & "*.csv")
                File.Delete(f)
            Next
            Directory.Delete(folder, True)
        End Try
    End Sub

    Private Sub ReadListsAndProfile(ByVal folder As String)
        Dim project As New Project
        ' The project is installed globally, and its GenericProfileFolder decides where the
        ' profile CSV is written.
        project.OpzioniProgetto.GenericProfileFolder = folder
        Application2.SetProject(project)
        Dim d As Dispositivo = DlmsDevice("S1", False)
        Dim readed As Integer = 0
        ' Interlocked is used because the event may be raised on the connection's thread.
        AddHandler d.ObjectListReaded, Sub(s, total, current) Interlocked.Increment(readed)

        RunSingle(d, Connessione.TaskType.ReadObjectList)
        Assert.Contains(d.ObjectList, Function(e) e.ClassID = 3 AndAlso e.BaseName = &H200US)
        ' One ObjectListReaded event is expected per element read.
        Assert.Equal(d.ObjectList.Count, readed)
        Assert.Single(d.GenericProfileList)

        RunSingle(d, Connessione.TaskType.ReadSapAssignmentList)
        Assert.Equal(2, d.SapAssignmentList.Count)
        Assert.Equal(17US, d.SapAssignmentList(1).Sap)
        Assert.Equal("LNDStandIn000017", d.SapAssignmentList(1).LogicalDeviceName)

        ' The profile name comes from the object list read above, so the tasks must run in this
        ' order. The two dates bound a two-hour window for the profile read.
        d.WriteVarInternal(d.GetProfileName(), CObj(d.GenericProfileList(0).LogicalName.ToString))
        d.WriteVarInternal(d.GetFromDate(), CObj(New DateTime(2026, 12, 15, 0, 0, 0)))
        d.WriteVarInternal(d.GetToDate(), CObj(New DateTime(2026, 12, 15, 2, 0, 0)))
        RunSingle(d, Connessione.TaskType.ReadGenericProfile)

        ' The CSV goes to folder & "\" & name: with MONO_IOMAP into the folder, without it next to it.
        Dim files As New List(Of String)(Directory.GetFiles(folder, "*.csv"))
        ' Both the in-folder and beside-folder locations are gathered, so exactly one CSV must
        ' exist across them.
        files.AddRange(Directory.GetFiles(Path.GetDirectoryName(folder), Path.GetFileName(folder) & "*.csv"))
        Assert.Single(files)
        Dim text As String = File.ReadAllText(files(0))
        ' The test checks that a known number from the meter's profile data appears in the CSV
        ' text.
        Assert.Contains("12340270", text)
    End Sub

    <Fact>
    Public Sub DeviceWithoutListenerEndsInErroreAndPollingGoesOn()
        ' Binding to port 0 obtains a free port; the listener is stopped straight away so nothing
        ' answers there.
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Dim port As Integer = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        mConn.PortaRemota = port
        Dim d As Dispositivo = IecDevice("E1")
        Dim energy As Variabile = IecVar("Energy", "1.8.0")
        d.Variabili.Add(energy)

        mConn.Connetti()
        ' The failed connection leaves both the device and the connection in Errore.
        Assert.True(WaitFor(Function() d.Status = StatoEnum.Errore))
        Assert.Equal(StatoEnum.Errore, mConn.Status)

        ' The meter appears on that port: the next attempt (after WatchTime) reads it.
        Dim late As New MeterStandIn.Meter(DataFile())
        Try
            late.Start(port)
            ' The same Connetti keeps retrying and recovers with no reconnect call.
            Assert.True(WaitFor(Function() energy.Status = StatoEnum.Connesso AndAlso d.Status = StatoEnum.Connesso))
        Finally
            ' Disconnecting here, before the late meter stops, keeps the retry loop from outliving
            ' that meter.
            mConn.Disconnetti()
            late.Stop()
        End Try
    End Sub

End Class
