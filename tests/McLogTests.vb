Imports System.IO
Imports System.Runtime.Serialization
Imports System.Xml.Serialization
Imports Landador.McLog

Public Class McLogTests

    <Fact>
    Public Sub WritesEnabledKindsIntoAttachedListView()
        Using lv As New ListView(), lg As New Log("Test", False)
            Dim eventi As New List(Of String)
            ' Collects kind and text of every line written, to compare with what reaches the list.
            AddHandler lg.LogWritten, Sub(t, k) eventi.Add(k.ToString() & ":" & t)
            lg.Impostazioni.ScriviTrace = False
            lg.WriteInfo("prima")                  ' scritta prima del collegamento: arriva al collegamento
            ' Attaching the list brings in the line written before it.
            lg.ListView = lv
            Dim handle As IntPtr = lv.Handle       ' la lista è già visibile: le righe compaiono subito
            lg.WriteError("errore")
            lg.WriteTrace("trace")                  ' tipologia disabilitata
            lg.WriteException("eccezione")
            lg.Write("info", TipoLog.Info)

            ' The list gets three columns: the second holds the kind name and the third the text.
            Assert.Equal(3, lv.Columns.Count)
            ' "trace" is missing because ScriviTrace was turned off; the other lines keep write
            ' order.
            Assert.Equal(New String() {"prima", "errore", "eccezione", "info"}, lv.Items.Cast(Of ListViewItem).Select(Function(i) i.SubItems(2).Text).ToArray())
            Assert.Equal("Exception", lv.Items(2).SubItems(1).Text)
            ' LogWritten fires only for enabled kinds, in the same order as the rows.
            Assert.Equal(New String() {"Info:prima", "Error:errore", "Exception:eccezione", "Info:info"}, eventi.ToArray())

            ' The smaller limit applies on the next write: five rows would exist, and the oldest
            ' are dropped until two remain.
            lg.Impostazioni.MaxRighe = 2
            lg.WriteInfo("ultima")
            Assert.Equal(New String() {"info", "ultima"}, lv.Items.Cast(Of ListViewItem).Select(Function(i) i.SubItems(2).Text).ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub LinesFromAnotherThreadReachTheListAtItsMaximum()
        ' La lista sta su una finestra mai mostrata (nessun handle), come su una scheda mai aperta.
        Using f As New Form(), lv As New ListView(), lg As New Log("Test", False)
            ' The form is never shown, so the list has no handle.
            f.Controls.Add(lv)
            lg.Impostazioni.MaxRighe = 3
            lg.ListView = lv
            lg.WriteInfo("prima")
            Dim t As New Threading.Thread(Sub()
                                              For i As Integer = 1 To 5
                                                  lg.WriteInfo("riga" & i)
                                              Next
                                          End Sub)
            t.Start()
            t.Join()
            ' Lines from the worker thread are not yet on the list when Join returns; they appear
            ' only once the message loop runs.
            Assert.Equal(0, lv.Items.Count)
            Dim limite As DateTime = DateTime.Now.AddSeconds(10)
            ' Pumps messages for up to 10 s until three rows have arrived.
            Do While lv.Items.Count < 3 AndAlso DateTime.Now < limite
                Application.DoEvents()
                Threading.Thread.Sleep(20)
            Loop
            ' Six lines were written and a limit of 3 keeps the last three, so "prima", "riga1"
            ' and "riga2" are gone.
            Assert.Equal(New String() {"riga3", "riga4", "riga5"}, lv.Items.Cast(Of ListViewItem).Select(Function(i) i.SubItems(2).Text).ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub SettingsRoundTripThroughXmlAndDataContract()
        ' ScriviInfo and ScriviErrori stay at their defaults, which both serializers must carry
        ' through as True.
        Dim imp As New ImpostazioniLog With {.ScriviTrace = False, .ScriviEccezioni = False, .MaxRighe = 42, .ScriviSuFile = True}

        Dim xs As New XmlSerializer(GetType(ImpostazioniLog))
        Dim sw As New StringWriter()
        xs.Serialize(sw, imp)
        Dim daXml As ImpostazioniLog = CType(xs.Deserialize(New StringReader(sw.ToString())), ImpostazioniLog)

        Dim dcs As New DataContractSerializer(GetType(ImpostazioniLog))
        Dim ms As New MemoryStream()
        dcs.WriteObject(ms, imp)
        ' Rewinds the stream so ReadObject reads from the start.
        ms.Position = 0
        Dim daDcs As ImpostazioniLog = CType(dcs.ReadObject(ms), ImpostazioniLog)

        For Each r As ImpostazioniLog In New ImpostazioniLog() {daXml, daDcs}
            Assert.True(r.ScriviInfo AndAlso r.ScriviErrori)
            Assert.False(r.ScriviTrace OrElse r.ScriviEccezioni)
            Assert.Equal(42, r.MaxRighe)
            Assert.True(r.ScriviSuFile)
        Next
    End Sub

    <Fact>
    Public Sub SettingFormOkAppliesEditedSettings()
        Using lg As New Log("Log del servizio", False)
            Dim t As New Timer With {.Interval = 200}
            ' ShowSettingForm blocks in a modal dialog, so the timer, ticking in the dialog's
            ' message loop, finds the form by its caption (the log name) and drives it.
            AddHandler t.Tick, Sub()
                                   Dim f As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(x) x.Text = "Log del servizio")
                                   If f Is Nothing Then Return
                                   t.Stop()
                                   ' Unchecks the control captioned "Trace", then confirms with
                                   ' the form's AcceptButton.
                                   CType(f.Controls.Cast(Of Control).First(Function(c) c.Text = "Trace"), CheckBox).Checked = False
                                   CType(f.AcceptButton, Button).PerformClick()
                               End Sub
            t.Start()
            Dim esito As DialogResult = lg.ShowSettingForm(Nothing, Nothing, True, True, True, True, True, True)
            t.Dispose()

            Assert.Equal(DialogResult.OK, esito)
            Assert.False(lg.Impostazioni.ScriviTrace)
            ' Info was not touched and stays enabled.
            Assert.True(lg.Impostazioni.ScriviInfo)
        End Using
    End Sub

End Class
