Imports System.IO
Imports Landador.Driver
Imports Landador.Configurazione
Imports C1.Win.C1FlexGrid

Namespace Finestre
  Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Which control the Edit commands act on (getSelectedControl).
    ''' </summary>
    Friend Enum SelectedControlKind
      Nessuno
      NodoConnessione
      NodoDispositivo
      GrigliaVariabili
      GrigliaDispositivi
    End Enum

    ''' <summary>The tree node the grids were last filled for.</summary>
    Private mNodoGriglie As TreeNode

#Region " Titolo "

    ''' <summary>
    ''' The window title: application description and project name. SetRunning(False) calls it to
    ''' clear the "modified" suffix.
    ''' </summary>
    Friend Sub SetText()
      Dim progetto As String
      If mNomeFile = StringResolver.ResolveString(-1299197006) OrElse String.IsNullOrEmpty(mNomeFile) Then
        progetto = My.Resources.TestiCommon.SenzaNome
      Else
        progetto = Path.GetFileNameWithoutExtension(mNomeFile)
      End If
      Text = App.Descrizione & " - " & progetto
    End Sub

    ''' <summary>Caption of the form's message boxes.</summary>
    Friend ReadOnly Property Titolo() As String
      Get
        Return App.Descrizione
      End Get
    End Property

    ''' <summary>Project file extensions, ";"-separated; the second is the one the file dialogs start with.</summary>
    Private ReadOnly Property strFilterProject() As String
      Get
        Return ".xml;.mosX"
      End Get
    End Property

    ''' <summary>
    ''' Gives the menu, toolbar and context-menu items their images. The keys come from the form's
    ''' resources (SetImageKeyTSI in InitializeComponent); after a language switch they are applied
    ''' again. The context menu of the tree takes the images of the menu items it mirrors.
    ''' </summary>
    Private Sub loadMenuIcons(ByVal reload As Boolean)
      If reload Then
        For Each tsi As ToolStripItem In cmsErrori.Items
          MyImageList1.SetImageKeyTSI(tsi, MyImageList1.GetImageKeyTSI(tsi))
        Next
        For Each tsi As ToolStripItem In cmNI.Items
          MyImageList1.SetImageKeyTSI(tsi, MyImageList1.GetImageKeyTSI(tsi))
        Next
      End If
      Dim coppie(,) As ToolStripItem = {{cmTaglia, msEditTaglia}, {cmCopia, msEditCopia}, {cmIncolla, msEditIncolla}, _
                                         {cmElimina, msEditElimina}, {cmProprietà, msEditProprietà}, _
                                         {cmConnessione, msAddConnessione}, {cmDispositivo, msAddDispositivo}, _
                                         {cmVariabile, msAddVariabile}}
      For i As Integer = 0 To coppie.GetLength(0) - 1
        MyImageList1.SetImageKeyTSI(coppie(i, 0), MyImageList1.GetImageKeyTSI(coppie(i, 1)))
      Next
    End Sub

#End Region

#Region " Albero e griglie "

    ''' <summary>Rebuilds the tree from the project: one node per connection, its devices below in list order.</summary>
    Friend Sub updateTV()
      TV.BeginUpdate()
      Try
        TV.Nodes.Clear()
        If Application2.Project IsNot Nothing Then
          For Each conn As Connessione In Application2.Project.Connessioni
            AggiungiNodoConnessione(conn)
          Next
        End If
        TV.ExpandAll()
        If TV.Nodes.Count > 0 Then TV.SelectedNode = TV.Nodes(0)
      Finally
        TV.EndUpdate()
      End Try
      AggiornaGrids()
    End Sub

    ''' <summary>Adds the node of a connection (and of its devices) at the end of the tree.</summary>
    Friend Function AggiungiNodoConnessione(ByVal conn As Connessione) As ConnectionTreeNode
      Dim cn As New ConnectionTreeNode(conn)
      cn.ImageKey = conn.Status.ToString
      cn.SelectedImageKey = cn.ImageKey
      TV.Nodes.Add(cn)
      For Each disp As Dispositivo In conn.Dispositivi
        AggiungiNodoDispositivo(cn, disp)
      Next
      cn.Expand()
      Return cn
    End Function

    ''' <summary>Adds the node of a device under its connection's node.</summary>
    Friend Function AggiungiNodoDispositivo(ByVal cn As ConnectionTreeNode, ByVal disp As Dispositivo) As DeviceTreeNode
      Dim dn As New DeviceTreeNode(disp)
      dn.ImageKey = disp.Status.ToString
      dn.SelectedImageKey = dn.ImageKey
      cn.Nodes.Add(dn)
      cn.Expand()
      Return dn
    End Function

    ''' <summary>
    ''' Points the grids at the selection: all connections; the devices of the selected connection
    ''' (or of the selected device's connection); the variables of the selected device, or of all
    ''' devices of the selected connection.
    ''' </summary>
    Friend Sub AggiornaGrids()
      Dim n As TreeNode = TV.SelectedNode
      mNodoGriglie = n
      Dim conn As Connessione = Nothing
      Dim disp As Dispositivo = Nothing
      If IsNodoDispositivo(n) Then
        disp = CType(n, DeviceTreeNode).GetDevice()
        conn = CType(n.Parent, ConnectionTreeNode).GetConnection()
      ElseIf IsNodoConnessione(n) Then
        conn = CType(n, ConnectionTreeNode).GetConnection()
      End If

      ' Back to the first row: Mono's grid moves to the old row in the new, shorter list and throws.
      For Each bs As BindingSource In {bsConnessione, bsDispositivo, bsVariabile}
        If bs.Count > 0 Then bs.Position = 0
      Next
      If Application2.Project IsNot Nothing Then
        bsConnessione.DataSource = Application2.Project.Connessioni
      Else
        bsConnessione.DataSource = New List(Of Connessione)
      End If
      bsConnessione.ResetBindings(False)

      If conn IsNot Nothing Then
        bsDispositivo.DataSource = conn.Dispositivi
      Else
        bsDispositivo.DataSource = New List(Of Dispositivo)
      End If
      bsDispositivo.ResetBindings(False)

      mVariabili = VariabiliSelezione(conn, disp)
      bsVariabile.DataSource = mVariabili
      bsVariabile.ResetBindings(False)
    End Sub

    ''' <summary>The variables the grid shows for that selection, in the devices' order.</summary>
    Private Function VariabiliSelezione(ByVal conn As Connessione, ByVal disp As Dispositivo) As List(Of Variabile)
      Dim lista As New List(Of Variabile)
      If disp IsNot Nothing Then
        lista.AddRange(disp.Variabili)
      ElseIf conn IsNot Nothing Then
        For Each d As Dispositivo In conn.Dispositivi
          lista.AddRange(d.Variabili)
        Next
      End If
      Return lista
    End Function

    ''' <summary>The variables of the selected node, to compare with what the grid shows.</summary>
    Private Function ContaVariabiliSelezione() As Integer
      Dim n As TreeNode = mNodoGriglie
      If IsNodoDispositivo(n) Then Return CType(n, DeviceTreeNode).GetDevice().Variabili.Count
      If IsNodoConnessione(n) Then
        Dim tot As Integer = 0
        For Each d As Dispositivo In CType(n, ConnectionTreeNode).GetConnection().Dispositivi
          tot += d.Variabili.Count
        Next
        Return tot
      End If
      Return 0
    End Function

    Private Sub TV_AfterSelect(ByVal sender As Object, ByVal e As TreeViewEventArgs) Handles TV.AfterSelect
      If TV.SelectedNode IsNot mNodoGriglie Then AggiornaGrids()
      aggiornaMenuEdit()
    End Sub

    Private Sub TV_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles TV.DoubleClick
      TV_Proprietà()
    End Sub

    ''' <summary>
    ''' A device's variables changed (values or status): the grid is refreshed by tmrUpdateVar when
    ''' it shows them.
    ''' </summary>
    Friend Sub VariablesUpdate(ByVal node As DeviceTreeNode)
      Dim sel As TreeNode = TV.SelectedNode
      If sel Is Nothing Then Return
      If node Is sel OrElse node.Parent Is sel Then mUpdateVar = True
    End Sub

    Private Sub tmrUpdateVar_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles tmrUpdateVar.Tick
      ' Variables added or removed elsewhere (object list, paste, readout) make the list again.
      If mNodoGriglie IsNot Nothing AndAlso ContaVariabiliSelezione() <> mVariabili.Count Then
        mUpdateVar = False
        AggiornaGrids()
        Return
      End If
      If mUpdateVar Then
        mUpdateVar = False
        grdVariabili.Refresh()
      End If
    End Sub

    Private Sub Timer1Secondo_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Timer1Secondo.Tick
      slOra.Text = Now.ToLongTimeString
      slData.Text = Now.ToShortDateString
      slSimulation.Text = If(msStrumentiSimulation.Checked, msStrumentiSimulation.Text.Replace("&", ""), String.Empty)
      If TV.SelectedNode IsNot mNodoGriglie Then AggiornaGrids()
    End Sub

    ''' <summary>Sorts the grid's own list of variables (the devices keep their order).</summary>
    Private Sub grdVariabili_BeforeSort(ByVal sender As Object, ByVal e As SortColEventArgs) Handles grdVariabili.BeforeSort
      Dim chiave As Comparison(Of Variabile) = Nothing
      Select Case e.Col
        Case 0 : chiave = Function(x, y) x.Status.CompareTo(y.Status)
        Case 1 : chiave = Function(x, y) String.Compare(Convert.ToString(x.Dispositivo), Convert.ToString(y.Dispositivo), StringComparison.CurrentCulture)
        Case 2 : chiave = Function(x, y) String.Compare(x.Name, y.Name, StringComparison.CurrentCulture)
        Case 5 : chiave = Function(x, y) String.Compare(x.LastReadTime, y.LastReadTime, StringComparison.CurrentCulture)
        Case 6 : chiave = Function(x, y) String.Compare(x.Indirizzo, y.Indirizzo, StringComparison.CurrentCulture)
        Case 7 : chiave = Function(x, y) x.TipoDati.CompareTo(y.TipoDati)
        Case 9 : chiave = Function(x, y) x.Attivo.CompareTo(y.Attivo)
        Case 10 : chiave = Function(x, y) x.Subscribed.CompareTo(y.Subscribed)
        Case 11 : chiave = Function(x, y) String.Compare(x.Description, y.Description, StringComparison.CurrentCulture)
      End Select
      If chiave Is Nothing Then
        e.Cancel = True
        Return
      End If
      Dim discendente As Boolean = (e.Order And SortFlags.Descending) <> 0
      ' A stable sort, so equal keys keep the order they had.
      Dim ordinata As List(Of KeyValuePair(Of Integer, Variabile)) = mVariabili.Select(Function(v, i) New KeyValuePair(Of Integer, Variabile)(i, v)).ToList()
      ordinata.Sort(Function(a, b)
                      Dim r As Integer = chiave(a.Value, b.Value)
                      If discendente Then r = -r
                      If r = 0 Then r = a.Key.CompareTo(b.Key)
                      Return r
                    End Function)
      mVariabili.Clear()
      mVariabili.AddRange(ordinata.Select(Function(p) p.Value))
      bsVariabile.ResetBindings(False)
    End Sub

    Private Sub grdVariabili_AfterSort(ByVal sender As Object, ByVal e As SortColEventArgs) Handles grdVariabili.AfterSort
      grdVariabili.ShowSortAt(e.Order, e.Col)
    End Sub

#End Region

#Region " Avvio e arresto "

    ''' <summary>
    ''' Starts the connections: every one for Polling, only the selected device's one for a read
    ''' task (its SelectedDeviceIndex is already set). Also starts the licence check timer.
    ''' </summary>
    Friend Sub startConnection(ByVal task As Connessione.TaskType)
      If Application2.Project.Connessioni.Count = 0 Then
        Application2.Log.WriteInfo(My.Resources.TestiCommon.strConnessione1)
        Return
      End If
      Dim daAvviare As New List(Of Connessione)
      If task = Connessione.TaskType.Polling Then
        daAvviare.AddRange(Application2.Project.Connessioni)
      ElseIf IsNodoDispositivo(TV.SelectedNode) Then
        daAvviare.Add(CType(TV.SelectedNode, DeviceTreeNode).GetConnection())
      ElseIf IsNodoConnessione(TV.SelectedNode) Then
        daAvviare.Add(CType(TV.SelectedNode, ConnectionTreeNode).GetConnection())
      End If
      ' The licence is checked again every 30 minutes while connected, as the service does.
      mTimerLicenza.Interval = 1000 * 60 * 30
      mTimerLicenza.Start()
      Application2.Log.WriteInfo(My.Resources.TestiCommon.strOPCServer2 & App.VersioneConRevisione)
      For Each conn As Connessione In daAvviare
        conn.Task = task
        conn.Connetti()
      Next
      Application2.SetTagWriteEnabled(True)
      aggiornaMenu()
    End Sub

    Private Sub msStart_Click(ByVal sender As Object, ByVal e As EventArgs) Handles msStart.Click
      startConnection(Connessione.TaskType.Polling)
    End Sub

    ''' <summary>Stops every connection; harmless when nothing runs.</summary>
    Private Sub msStop_Click(ByVal sender As Object, ByVal e As EventArgs) Handles msStop.Click
      Try
        mTimerLicenza.Stop()
        For Each conn As Connessione In Application2.Project.Connessioni
          conn.Disconnetti()
        Next
        If Application2.IsTagWriteEnabled() Then Application2.Log.WriteInfo(My.Resources.TestiCommon.strOPCServer4)
        Application2.SetTagWriteEnabled(False)
      Catch ex As Exception
        Application2.Log.WriteException(ex.ToString)
      End Try
      aggiornaMenu()
    End Sub

#End Region

#Region " Edit "

    ''' <summary>What the Edit commands act on: the selected tree node, or the focused grid.</summary>
    Friend Function getSelectedControl() As SelectedControlKind
      If ActiveControl Is TV Then
        If IsNodoConnessione(TV.SelectedNode) Then Return SelectedControlKind.NodoConnessione
        If IsNodoDispositivo(TV.SelectedNode) Then Return SelectedControlKind.NodoDispositivo
      ElseIf ActiveControl Is grdVariabili Then
        Return SelectedControlKind.GrigliaVariabili
      ElseIf ActiveControl Is grdDisp Then
        Return SelectedControlKind.GrigliaDispositivi
      End If
      Return SelectedControlKind.Nessuno
    End Function

    ''' <summary>
    ''' Pastes copies of what Copy took: variables into the selected device, devices into the
    ''' selected connection (or the selected device's one), connections into the project. Names
    ''' are made unique.
    ''' </summary>
    Private Sub msEditIncolla_Click(ByVal sender As Object, ByVal e As EventArgs) Handles msEditIncolla.Click, cmIncolla.Click
      If mAppunti.Count = 0 Then Return
      Try
        Dim n As TreeNode = TV.SelectedNode
        Dim incollato As Boolean = False
        For Each item As Object In mAppunti
          If TypeOf item Is Variabile Then
            If Not IsNodoDispositivo(n) Then Continue For
            Dim dev As Dispositivo = CType(n, DeviceTreeNode).GetDevice()
            Dim v As Variabile = CType(item, Variabile).DeepClone()
            v.Name = dev.GetUniqueVarName(v.Name)
            dev.Variabili.Add(v)
            incollato = True
          ElseIf TypeOf item Is Dispositivo Then
            Dim cn As ConnectionTreeNode = Nothing
            If IsNodoConnessione(n) Then
              cn = CType(n, ConnectionTreeNode)
            ElseIf IsNodoDispositivo(n) Then
              cn = CType(n.Parent, ConnectionTreeNode)
            End If
            If cn Is Nothing Then Continue For
            Dim d As Dispositivo = CType(item, Dispositivo).DeepClone()
            d.Name = NomeDispositivoUnico(cn.GetConnection(), d.Name)
            cn.GetConnection().Dispositivi.Add(d)
            AggiungiNodoDispositivo(cn, d)
            incollato = True
          ElseIf TypeOf item Is Connessione Then
            Dim c As Connessione = CType(item, Connessione).DeepClone()
            c.Name = Application2.Project.GetUniqueConnName(c.Name)
            Application2.Project.Connessioni.Add(c)
            AggiungiNodoConnessione(c)
            incollato = True
          End If
        Next
        If incollato Then
          Application2.SetRunning(True)
          AggiornaGrids()
        End If
      Catch ex As Exception
        Application2.Log.WriteException(ex.ToString)
      End Try
      aggiornaMenuEdit()
    End Sub

    ''' <summary>The name itself if no device of the connection has it, otherwise name_1, name_2...</summary>
    Friend Shared Function NomeDispositivoUnico(ByVal conn As Connessione, ByVal nome As String) As String
      Dim esiste As Func(Of String, Boolean) = Function(s) conn.Dispositivi.Exists(Function(d) d.Name = s)
      If Not esiste(nome) Then Return nome
      Dim i As Integer = 1
      While esiste(nome & "_" & i)
        i += 1
      End While
      Return nome & "_" & i
    End Function

    ''' <summary>Properties of the selected tree node: a connection or a device, edited in its form.</summary>
    Private Sub TV_Proprietà()
      Dim n As TreeNode = TV.SelectedNode
      If IsNodoConnessione(n) Then
        Dim f As New ConnectionForm(CType(n, ConnectionTreeNode))
        f.ShowDialog(Me)
      ElseIf IsNodoDispositivo(n) Then
        showFormDispositivo(CType(n.Parent, ConnectionTreeNode), CType(n, DeviceTreeNode))
      End If
    End Sub

    Private Sub varPropertyFromRow(ByVal row As Integer)
      If row < grdVariabili.Rows.Fixed OrElse row >= grdVariabili.Rows.Count Then Return
      Dim v As Variabile = TryCast(grdVariabili.Rows(row).DataSource, Variabile)
      If v Is Nothing OrElse v.Dispositivo Is Nothing Then Return
      Dim nd As DeviceTreeNode = GetNodoDispositivo(v.Dispositivo)
      If nd Is Nothing Then Return
      Dim f As New VariableForm(nd, v)
      f.ShowDialog(Me)
    End Sub

    Private Sub connPropertyFromRow(ByVal row As Integer)
      If row < grdConnessioni.Rows.Fixed OrElse row >= grdConnessioni.Rows.Count Then Return
      Dim c As Connessione = TryCast(grdConnessioni.Rows(row).DataSource, Connessione)
      If c Is Nothing Then Return
      Dim cn As ConnectionTreeNode = GetNodoConnessione(c)
      If cn Is Nothing Then Return
      TV.SelectedNode = cn
      TV_Proprietà()
    End Sub

    Private Sub dispPropertyFromRow(ByVal row As Integer)
      If row < grdDisp.Rows.Fixed OrElse row >= grdDisp.Rows.Count Then Return
      Dim d As Dispositivo = TryCast(grdDisp.Rows(row).DataSource, Dispositivo)
      If d Is Nothing Then Return
      Dim nd As DeviceTreeNode = GetNodoDispositivo(d)
      If nd Is Nothing Then Return
      ' The actions of the device form act on the tree's selected node.
      TV.SelectedNode = nd
      showFormDispositivo(CType(nd.Parent, ConnectionTreeNode), nd)
    End Sub

#End Region

#Region " Log "

    Private Sub cmsErrori_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles cmsErrori.Opening
      msCancellaLog.Enabled = LogOutput.Items.Count > 0
    End Sub

    Private Sub msCancellaLog_Click(ByVal sender As Object, ByVal e As EventArgs) Handles msCancellaLog.Click
      LogOutput.Items.Clear()
    End Sub

#End Region

#Region " Strumenti "

    ''' <summary>The log options, as part 002's same item; saved with the settings on closing.</summary>
    Private Sub msStrumentiOpzioni_Click(ByVal sender As Object, ByVal e As EventArgs) Handles msStrumentiOpzioni.Click
      Application2.Log.ShowSettingForm(Me.Icon, Me, True, True, True, True, True, True)
    End Sub

    ''' <summary>The debugging tools: the DLMS frame decoder and the readout decoder.</summary>
    Private Sub msStrumentiOpzioniDebug_Click(ByVal sender As Object, ByVal e As EventArgs) Handles msStrumentiOpzioniDebug.Click
      Dim decoder As New DecoderForm
      decoder.Show(Me)
      Dim decode As New DecodeForm
      decode.Show(Me)
    End Sub

    ''' <summary>Registers the OPC server (COM registration) with the values part 002 uses.</summary>
    Private Sub msStrumentiConfigServer_Click(ByVal sender As Object, ByVal e As EventArgs) Handles msStrumentiConfigServer.Click
      Try
        Dim reg As New OpcServerRegistrar("Landador OPC Server Dlms", "{E776B3CE-AF93-40B8-861E-B01947CF412D}", "Landador.DLMS.1", App.Path, "DlmsService")
        reg.Unregister()
        reg.Register(True)
        Application2.Log.WriteInfo(My.Resources.TestiCommon.OPC_Register_OK)
      Catch ex As Exception
        Application2.Log.WriteException(ex.ToString)
      End Try
    End Sub

    Private Sub msStrumentiAvvio_Click(ByVal sender As Object, ByVal e As EventArgs) Handles msStrumentiAvvio.Click
      msStrumentiAvvio.Checked = Not msStrumentiAvvio.Checked
    End Sub

    Private Sub msStrumentiUltimoProgetto_Click(ByVal sender As Object, ByVal e As EventArgs) Handles msStrumentiUltimoProgetto.Click
      msStrumentiUltimoProgetto.Checked = Not msStrumentiUltimoProgetto.Checked
    End Sub

    Private Sub msStrumentiRidotto_Click(ByVal sender As Object, ByVal e As EventArgs) Handles msStrumentiRidotto.Click
      msStrumentiRidotto.Checked = Not msStrumentiRidotto.Checked
    End Sub

    ''' <summary>Read by OnServerDisconnect from the settings, so it is written there at once.</summary>
    Private Sub msStrumentiExitWithNoClient_Click(ByVal sender As Object, ByVal e As EventArgs) Handles msStrumentiExitWithNoClient.Click
      msStrumentiExitWithNoClient.Checked = Not msStrumentiExitWithNoClient.Checked
      Application2.Settings.ExitWithNoClient = msStrumentiExitWithNoClient.Checked
    End Sub

    Private Sub msStrumentiSimulation_Click(ByVal sender As Object, ByVal e As EventArgs) Handles msStrumentiSimulation.Click
      msStrumentiSimulation.Checked = Not msStrumentiSimulation.Checked
      Application2.Settings.Simulation = msStrumentiSimulation.Checked
    End Sub

#End Region

#Region " Import / export CSV "

    ''' <summary>The device of the selected tree node, or Nothing.</summary>
    Private Function DispositivoSelezionato() As Dispositivo
      If IsNodoDispositivo(TV.SelectedNode) Then Return CType(TV.SelectedNode, DeviceTreeNode).GetDevice()
      Return Nothing
    End Function

    Private Sub EsportaVariabili()
      Dim disp As Dispositivo = DispositivoSelezionato()
      If disp Is Nothing Then Return
      Using f As New SaveFileDialog
        f.Filter = FilterCSV
        f.RestoreDirectory = True
        f.FileName = disp.Name
        If f.ShowDialog(Me) <> DialogResult.OK Then Return
        Try
          File.WriteAllText(f.FileName, VariabiliCsv.Esporta(disp, IMP_EXP_INTESTAZIONE, IMP_EXP_SEP))
        Catch ex As Exception
          Application2.Log.WriteException(ex.ToString)
          MessageBox.Show(My.Resources.TestiCommon.ErrorWriteFile, Titolo, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
      End Using
    End Sub

    Private Sub ImportaVariabili()
      Dim disp As Dispositivo = DispositivoSelezionato()
      If disp Is Nothing Then Return
      Using f As New OpenFileDialog
        f.Filter = FilterCSV
        f.RestoreDirectory = True
        If f.ShowDialog(Me) <> DialogResult.OK Then Return
        If Not File.Exists(f.FileName) Then
          MessageBox.Show(My.Resources.TestiCommon.FileNonTrovatoFormat(f.FileName), Titolo, MessageBoxButtons.OK, MessageBoxIcon.Error)
          Return
        End If
        Dim esito As VariabiliCsv.Esito = VariabiliCsv.Importa(disp, File.ReadAllLines(f.FileName), IMP_EXP_INTESTAZIONE, IMP_EXP_SEP, Application2.Log)
        If esito.Errore IsNot Nothing Then
          MessageBox.Show(esito.Errore, Titolo, MessageBoxButtons.OK, MessageBoxIcon.Error)
          Return
        End If
        Application2.Log.WriteInfo(My.Resources.TestiCommon.ImportazioneFileOKFormat(f.FileName))
        If esito.Aggiunte + esito.Modificate > 0 Then Application2.SetRunning(True)
        AggiornaGrids()
      End Using
    End Sub

#End Region

  End Class
End Namespace
