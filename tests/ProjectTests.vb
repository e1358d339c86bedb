Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Threading
Imports Landador.Driver

''' <summary>
''' The driver model (Project → Connessioni → Connessione → Dispositivi → Variabili): project save
''' and restore through UserSettingsBase, and the OPC tags the model registers with the WtOPCSvr
''' stand-in (stubs/WtOPCSvr), read back through the stand-in's own entry point.
''' </summary>
Public Class ProjectTests
    Implements IDisposable

    ' The stand-in's ReadTag: 1 and a copy of the value while the handle is a live tag, 0 otherwise.
    Private Declare Function ReadTag Lib "libWtOPCSvr.so" (ByVal handle As Integer, <MarshalAs(UnmanagedType.Struct)> ByRef value As Object) As Integer

    Private Shared sCounter As Integer
    Private ReadOnly mDir As String = Path.Combine(Path.GetTempPath(), "ProjectTests_" & Guid.NewGuid().ToString("N"))
    Private ReadOnly mProjects As New List(Of Project)

    Public Sub New()
        If Application2.Log() Is Nothing Then Application2.SetLog(New Landador.McLog.Log("ProjectTests", False))
        Directory.CreateDirectory(mDir)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each p As Project In mProjects
            p.Connessioni.RemoveAll()
        Next
        Directory.Delete(mDir, True)
    End Sub

#Region "Helpers"
    ''' <summary>Connection names are unique per run: all tags live in one server.</summary>
    Private Shared Function UniqueName() As String
        Return "PT" & Interlocked.Increment(sCounter).ToString(Globalization.CultureInfo.InvariantCulture)
    End Function

    ''' <summary>A project with one TCP connection, device D1 and variables V1 (float) and V2 (text).</summary>
    Private Function NewProject(ByVal connName As String) As Project
        Dim p As New Project
        mProjects.Add(p)
        Dim c As New Connessione
        c.Name = connName
        c.TipoConnessione = TipiConnessione.TCP
        c.HostRemoto = "localhost"
        c.PortaRemota = 4059
        c.Description = "prova"
        p.Connessioni.Add(c)
        Dim d As New Dispositivo
        d.Name = "D1"
        d.ProtocolType = ProtocolType.IEC
        c.Dispositivi.Add(d)
        d.Variabili.Add(NewVariable("V1", "1.8.0", ProtocolDataType.TypeFloat32))
        d.Variabili.Add(NewVariable("V2", "0.0.0", ProtocolDataType.TypeVisibleString))
        Return p
    End Function

    Private Shared Function NewVariable(ByVal name As String, ByVal address As String, ByVal type As ProtocolDataType) As Variabile
        Dim v As New Variabile
        v.Name = name
        v.Indirizzo = address
        v.TipoDati = type
        v.Attivo = True
        Return v
    End Function

    Private Shared Function IsLiveTag(ByVal handle As Integer) As Boolean
        Dim value As Object = Nothing
        Return handle > 0 AndAlso ReadTag(handle, value) = 1
    End Function

    Private Shared Sub AssertTags(ByVal d As Dispositivo, ByVal connName As String)
        Dim seen As New List(Of Integer)
        For Each v As Variabile In d.Variabili
            Assert.Equal(connName & "$" & d.Name & "$" & v.Name, v.ItemID)
            Assert.True(IsLiveTag(v.Handle), v.ItemID)
            seen.Add(v.Handle)
        Next
        Assert.Equal(d.Variabili.Count, seen.Distinct().Count())
    End Sub
#End Region

    <Fact>
    Public Sub Project_SavedAndRestored_SameTreeAndOneTagPerVariable()
        Dim name As String = UniqueName()
        Dim original As Project = NewProject(name)
        Dim oldHandles As List(Of Integer) = original.Connessioni(0).Dispositivi(0).Variabili.Select(Function(v) v.Handle).ToList()
        Dim file As String = Path.Combine(mDir, "progetto.xml")
        original.Save(file)
        ' Closing the project frees its ItemIDs, as a new project does before the open.
        original.Connessioni.RemoveAll()
        Assert.DoesNotContain(oldHandles, Function(h) IsLiveTag(h))

        Dim restored As Project = Project.Restore(file)
        mProjects.Add(restored)

        Assert.Equal(file, restored.File)
        Assert.Single(restored.Connessioni)
        Dim c As Connessione = restored.Connessioni(0)
        Assert.Equal(name, c.Name)
        Assert.Equal(TipiConnessione.TCP, c.TipoConnessione)
        Assert.Equal("localhost", c.HostRemoto)
        Assert.Equal(4059, c.PortaRemota)
        Assert.Equal("prova", c.Description)
        Assert.Equal(StatoEnum.Disconnesso, c.Status)
        Assert.Single(c.Dispositivi)
        Dim d As Dispositivo = c.Dispositivi(0)
        Assert.Same(c, d.Connessione)
        Assert.Equal("D1", d.Name)
        Assert.Equal(ProtocolType.IEC, d.ProtocolType)
        Assert.Equal(New String() {"V1", "V2"}, d.Variabili.Select(Function(v) v.Name).ToArray())
        Assert.Equal(New String() {"1.8.0", "0.0.0"}, d.Variabili.Select(Function(v) v.Indirizzo).ToArray())
        Assert.Same(d, d.Variabili(1).Dispositivo)
        Assert.Equal(CInt(ProtocolDataType.TypeFloat32), d.Variabili(0).TipoDati)
        AssertTags(d, name)

        ' The tag holds the variable's value as the stand-in received it.
        Dim value As Object = Nothing
        Assert.Equal(1, ReadTag(d.Variabili(0).Handle, value))
        Assert.Equal(0.0F, Assert.IsType(Of Single)(value))
    End Sub

    <Fact>
    Public Sub RenamedConnection_MovesItsTags()
        Dim name As String = UniqueName()
        Dim c As Connessione = NewProject(name).Connessioni(0)
        Dim d As Dispositivo = c.Dispositivi(0)
        Dim oldHandles As List(Of Integer) = d.Variabili.Select(Function(v) v.Handle).ToList()

        c.Name = name & "R"

        AssertTags(d, name & "R")
        Assert.DoesNotContain(oldHandles, Function(h) IsLiveTag(h))
        ' The old ItemIDs are free again: a new connection under the old name gets its own tags.
        AssertTags(NewProject(name).Connessioni(0).Dispositivi(0), name)
    End Sub

    <Fact>
    Public Sub RenamedVariable_MovesItsTag()
        Dim name As String = UniqueName()
        Dim d As Dispositivo = NewProject(name).Connessioni(0).Dispositivi(0)
        Dim v As Variabile = d.Variabili(0)
        Dim oldHandle As Integer = v.Handle

        v.Name = "V9"

        Assert.False(IsLiveTag(oldHandle))
        AssertTags(d, name)
        ' A variable added under the old name is registered, not refused as a duplicate ItemID.
        Dim again As Variabile = NewVariable("V1", "2.8.0", ProtocolDataType.TypeFloat32)
        d.Variabili.Add(again)
        Assert.True(IsLiveTag(again.Handle))
    End Sub

    <Fact>
    Public Sub CopiedConnection_PastedUnderUniqueName_HasItsOwnTags()
        Dim name As String = UniqueName()
        Dim p As Project = NewProject(name)
        Dim original As Connessione = p.Connessioni(0)

        ' Copy and paste as frmMain does: clone, unique name, add to the project.
        Dim copy As Connessione = original.DeepClone()
        copy.Name = p.GetUniqueConnName(copy.Name)
        p.Connessioni.Add(copy)

        Assert.NotEqual(name, copy.Name)
        Assert.Equal(New String() {"V1", "V2"}, copy.Dispositivi(0).Variabili.Select(Function(v) v.Name).ToArray())
        AssertTags(copy.Dispositivi(0), copy.Name)
        AssertTags(original.Dispositivi(0), name)
    End Sub

    <Fact>
    Public Sub SimulatedWrite_AppliesValidValues_RefusesUnwritableTypes()
        Dim previous As Settings = Application2.Settings()
        Application2.SetSettings(New Settings(Path.Combine(mDir, "settings.xml")) With {.Simulation = True})
        Try
            Dim d As Dispositivo = NewProject(UniqueName()).Connessioni(0).Dispositivi(0)
            Dim v As Variabile = d.Variabili(0)
            Dim written As Object = 12.5
            Assert.True(v.WriteValue(written))
            Assert.Equal(12.5F, v.Value)
            Assert.Equal(StatoEnum.Connesso, v.Status)
            Dim tagValue As Object = Nothing
            Assert.Equal(1, ReadTag(v.Handle, tagValue))
            Assert.Equal(12.5F, tagValue)

            ' A date-time cannot be written: refused in simulation too, the value stays.
            Dim dt As Variabile = NewVariable("V3", "0.9.1", ProtocolDataType.TypeDateTime)
            d.Variabili.Add(dt)
            Dim before As Object = dt.Value
            Assert.False(dt.WriteValue(written))
            Assert.Equal(before, dt.Value)
            Assert.NotEqual(StatoEnum.Connesso, dt.Status)
            ' So is it at the one address whose text is checked.
            Dim code As Variabile = NewVariable("V4", "0000600A", ProtocolDataType.TypeDateTime)
            d.Variabili.Add(code)
            Assert.False(code.WriteValue(written))
        Finally
            Application2.SetSettings(previous)
        End Try
    End Sub

    <Fact>
    Public Sub IecFrame_ControlCharactersShownByName()
        ' What DecodeForm shows for a programming-mode read request and its reply.
        Dim frame As String = ChrW(1) & "R1" & ChrW(2) & "1.8.0()" & ChrW(3) & "T" & ChrW(6) & ChrW(13) & ChrW(10) & "ok"
        Assert.Equal("<SOH>R1<STX>1.8.0()<ETX>T<ACK><CR><LF>" & Environment.NewLine & "ok", Connessione.ControlCharsToText(frame))
    End Sub

    <Fact>
    Public Sub Readout_StorageNumbersGiveDistinctPositiveNames()
        ' Historical values *02 and *01 of one register: the offset is the highest storage number.
        Dim items As New List(Of DataItem) From {DataItem.Parse("1.8.0*02(000120.0*kWh)"), DataItem.Parse("1.8.0*01(000110.0*kWh)"), DataItem.Parse("1.8.0(000130.0*kWh)")}
        Dim offset As Integer = DataItemHelper.MaxStorageNumber(items)
        Assert.Equal(2, offset)
        Dim separator As String = StringResolver.ResolveString(-1299208882)
        Dim names As String() = items.Select(Function(i) i.FormatName(offset)).ToArray()
        Assert.Equal(New String() {"1_8_0" & separator & "1", "1_8_0" & separator & "2", "1_8_0"}, names)
        ' A fourth part after a dot is no storage number.
        Assert.Equal("1_8_0_5", DataItem.Parse("1.8.0.5(000100.0*kWh)").FormatName(offset))
    End Sub

    <Fact>
    Public Sub ReadoutQualifier_ParsedWithTheDeviceDateFormats()
        Dim d As Dispositivo = NewProject(UniqueName()).Connessioni(0).Dispositivi(0)
        d.DateTimeFormat = "yy-MM-dd HH:mm:ss"
        Dim found As Date
        ' A demand maximum's time comes without seconds: the device's short format reads it.
        Assert.True(d.Variabili(0).IsQualifierTimestamp("23-01-15 10:30", found))
        Assert.Equal(New Date(2023, 1, 15, 10, 30, 0), found)
        Assert.False(d.Variabili(0).IsQualifierTimestamp("kWh", found))
    End Sub

End Class
