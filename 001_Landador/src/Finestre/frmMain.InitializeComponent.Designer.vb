Namespace Finestre
Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.pnlSX = New System.Windows.Forms.Panel()
        Me.TV = New System.Windows.Forms.TreeView()
        Me.cmsTV = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.cmTaglia = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmCopia = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmIncolla = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmElimina = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmSep1 = New System.Windows.Forms.ToolStripSeparator()
        Me.cmProprietà = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmSep2 = New System.Windows.Forms.ToolStripSeparator()
        Me.cmConnessione = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmDispositivo = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmVariabile = New System.Windows.Forms.ToolStripMenuItem()
        Me.pnlInfo = New System.Windows.Forms.Panel()
        Me.lblByteLetti = New System.Windows.Forms.Label()
        Me.lblByteLettiLbl = New System.Windows.Forms.Label()
        Me.Splitter = New System.Windows.Forms.Splitter()
        Me.Timer1Secondo = New System.Windows.Forms.Timer(Me.components)
        Me.TabControl = New System.Windows.Forms.TabControl()
        Me.tpConnessioni = New System.Windows.Forms.TabPage()
        Me.grdConnessioni = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.bsConnessione = New System.Windows.Forms.BindingSource(Me.components)
        Me.tpDispositivi = New System.Windows.Forms.TabPage()
        Me.grdDisp = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.bsDispositivo = New System.Windows.Forms.BindingSource(Me.components)
        Me.tpVariabili = New System.Windows.Forms.TabPage()
        Me.grdVariabili = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.bsVariabile = New System.Windows.Forms.BindingSource(Me.components)
        Me.tpLog = New System.Windows.Forms.TabPage()
        Me.LogOutput = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader3 = New System.Windows.Forms.ColumnHeader()
        Me.cmsErrori = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.msCancellaLog = New System.Windows.Forms.ToolStripMenuItem()
        Me.NI = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.cmNI = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.cmNiVisualizza = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmNiNascondi = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmNiSep = New System.Windows.Forms.ToolStripSeparator()
        Me.cmNiEsci = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuStrip = New System.Windows.Forms.MenuStrip()
        Me.msFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.msFileNuovo = New System.Windows.Forms.ToolStripMenuItem()
        Me.msFileApri = New System.Windows.Forms.ToolStripMenuItem()
        Me.msFileSalva = New System.Windows.Forms.ToolStripMenuItem()
        Me.msFileSalvaConNome = New System.Windows.Forms.ToolStripMenuItem()
        Me.msFileSep1 = New System.Windows.Forms.ToolStripSeparator()
        Me.msFileProgettiRecenti = New System.Windows.Forms.ToolStripMenuItem()
        Me.msFileSep2 = New System.Windows.Forms.ToolStripSeparator()
        Me.msFileImporta = New System.Windows.Forms.ToolStripMenuItem()
        Me.msFileEsporta = New System.Windows.Forms.ToolStripMenuItem()
        Me.msFileGeneraDBF = New System.Windows.Forms.ToolStripMenuItem()
        Me.msFileSep3 = New System.Windows.Forms.ToolStripSeparator()
        Me.msFileEsci = New System.Windows.Forms.ToolStripMenuItem()
        Me.msEdit = New System.Windows.Forms.ToolStripMenuItem()
        Me.msEditTaglia = New System.Windows.Forms.ToolStripMenuItem()
        Me.msEditCopia = New System.Windows.Forms.ToolStripMenuItem()
        Me.msEditIncolla = New System.Windows.Forms.ToolStripMenuItem()
        Me.msEditElimina = New System.Windows.Forms.ToolStripMenuItem()
        Me.msEditSep1 = New System.Windows.Forms.ToolStripSeparator()
        Me.msEditProprietà = New System.Windows.Forms.ToolStripMenuItem()
        Me.msAdd = New System.Windows.Forms.ToolStripMenuItem()
        Me.msAddConnessione = New System.Windows.Forms.ToolStripMenuItem()
        Me.msAddDispositivo = New System.Windows.Forms.ToolStripMenuItem()
        Me.msAddVariabile = New System.Windows.Forms.ToolStripMenuItem()
        Me.msStrumenti = New System.Windows.Forms.ToolStripMenuItem()
        Me.msStrumentiOpzioni = New System.Windows.Forms.ToolStripMenuItem()
        Me.msStrumentiConfigServer = New System.Windows.Forms.ToolStripMenuItem()
        Me.msStrumentiOpzioniDebug = New System.Windows.Forms.ToolStripMenuItem()
        Me.msStrumentiSep1 = New System.Windows.Forms.ToolStripSeparator()
        Me.msStrumentiAvvio = New System.Windows.Forms.ToolStripMenuItem()
        Me.msStrumentiUltimoProgetto = New System.Windows.Forms.ToolStripMenuItem()
        Me.msStrumentiExitWithNoClient = New System.Windows.Forms.ToolStripMenuItem()
        Me.msStrumentiRidotto = New System.Windows.Forms.ToolStripMenuItem()
        Me.msStrumentiSep2 = New System.Windows.Forms.ToolStripSeparator()
        Me.msStrumentiItaliano = New System.Windows.Forms.ToolStripMenuItem()
        Me.msStrumentiInglese = New System.Windows.Forms.ToolStripMenuItem()
        Me.msStrumentiSep3 = New System.Windows.Forms.ToolStripSeparator()
        Me.msStrumentiSimulation = New System.Windows.Forms.ToolStripMenuItem()
        Me.msStart = New System.Windows.Forms.ToolStripMenuItem()
        Me.msStop = New System.Windows.Forms.ToolStripMenuItem()
        Me.msAiuto = New System.Windows.Forms.ToolStripMenuItem()
        Me.msAiutoGuida = New System.Windows.Forms.ToolStripMenuItem()
        Me.msAiutoSep1 = New System.Windows.Forms.ToolStripSeparator()
        Me.msAiutoRegistrazione = New System.Windows.Forms.ToolStripMenuItem()
        Me.msAiutoAbout = New System.Windows.Forms.ToolStripMenuItem()
        Me.ts = New System.Windows.Forms.ToolStrip()
        Me.tsNuovo = New System.Windows.Forms.ToolStripButton()
        Me.tsApri = New System.Windows.Forms.ToolStripButton()
        Me.tsSalva = New System.Windows.Forms.ToolStripButton()
        Me.tsSep1 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsConnessione = New System.Windows.Forms.ToolStripButton()
        Me.tsDispositivo = New System.Windows.Forms.ToolStripButton()
        Me.tsVariabile = New System.Windows.Forms.ToolStripButton()
        Me.tsSep2 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsTaglia = New System.Windows.Forms.ToolStripButton()
        Me.tsCopia = New System.Windows.Forms.ToolStripButton()
        Me.tsIncolla = New System.Windows.Forms.ToolStripButton()
        Me.tsElimina = New System.Windows.Forms.ToolStripButton()
        Me.tsProperty = New System.Windows.Forms.ToolStripButton()
        Me.tsSep3 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsStart = New System.Windows.Forms.ToolStripButton()
        Me.tsStop = New System.Windows.Forms.ToolStripButton()
        Me.tsSep4 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsEsci = New System.Windows.Forms.ToolStripButton()
        Me.tsHelp = New System.Windows.Forms.ToolStripButton()
        Me.CultureManager1 = New Landador.Utils.CultureManager(Me.components)
        Me.MyImageList1 = New Landador.Controlli.IconImageList()
        Me.ss = New System.Windows.Forms.StatusStrip()
        Me.slSimulation = New System.Windows.Forms.ToolStripStatusLabel()
        Me.slData = New System.Windows.Forms.ToolStripStatusLabel()
        Me.slOra = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tmrUpdateVar = New System.Windows.Forms.Timer(Me.components)
        Me.tpStato = New System.Windows.Forms.TabPage()
        Me.pnlSX.SuspendLayout()
        Me.cmsTV.SuspendLayout()
        Me.pnlInfo.SuspendLayout()
        Me.TabControl.SuspendLayout()
        Me.tpConnessioni.SuspendLayout()
        CType(Me.grdConnessioni, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.bsConnessione, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpDispositivi.SuspendLayout()
        CType(Me.grdDisp, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.bsDispositivo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpVariabili.SuspendLayout()
        CType(Me.grdVariabili, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.bsVariabile, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpLog.SuspendLayout()
        Me.cmsErrori.SuspendLayout()
        Me.cmNI.SuspendLayout()
        Me.mnuStrip.SuspendLayout()
        Me.ts.SuspendLayout()
        Me.ss.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlSX
        '
        Me.pnlSX.Controls.Add(Me.TV)
        Me.pnlSX.Controls.Add(Me.pnlInfo)
        resources.ApplyResources(Me.pnlSX, StringResolver.ResolveString(-1299197028))
        Me.pnlSX.Name = StringResolver.ResolveString(-1299197028)
        '
        'TV
        '
        Me.TV.AllowDrop = True
        Me.TV.ContextMenuStrip = Me.cmsTV
        resources.ApplyResources(Me.TV, StringResolver.ResolveString(-1299197040))
        Me.TV.FullRowSelect = True
        Me.TV.HideSelection = False
        Me.MyImageList1.SetImageList(Me.TV, CType(resources.GetObject(StringResolver.ResolveString(-1299197047)), System.Boolean))
        Me.TV.ItemHeight = 16
        Me.TV.Name = StringResolver.ResolveString(-1299197040)
        '
        'cmsTV
        '
        Me.cmsTV.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmTaglia, Me.cmCopia, Me.cmIncolla, Me.cmElimina, Me.cmSep1, Me.cmProprietà, Me.cmSep2, Me.cmConnessione, Me.cmDispositivo, Me.cmVariabile})
        Me.cmsTV.Name = StringResolver.ResolveString(-1299196940)
        resources.ApplyResources(Me.cmsTV, StringResolver.ResolveString(-1299196940))
        '
        'cmTaglia
        '
        Me.cmTaglia.Name = StringResolver.ResolveString(-1299196952)
        resources.ApplyResources(Me.cmTaglia, StringResolver.ResolveString(-1299196952))
        '
        'cmCopia
        '
        Me.cmCopia.Name = StringResolver.ResolveString(-1299196961)
        resources.ApplyResources(Me.cmCopia, StringResolver.ResolveString(-1299196961))
        '
        'cmIncolla
        '
        Me.cmIncolla.Name = StringResolver.ResolveString(-1299196979)
        resources.ApplyResources(Me.cmIncolla, StringResolver.ResolveString(-1299196979))
        '
        'cmElimina
        '
        Me.cmElimina.Name = StringResolver.ResolveString(-1299197123)
        resources.ApplyResources(Me.cmElimina, StringResolver.ResolveString(-1299197123))
        '
        'cmSep1
        '
        Me.cmSep1.Name = StringResolver.ResolveString(-1299197139)
        resources.ApplyResources(Me.cmSep1, StringResolver.ResolveString(-1299197139))
        '
        'cmProprietà
        '
        Me.cmProprietà.Name = StringResolver.ResolveString(-1299197150)
        resources.ApplyResources(Me.cmProprietà, StringResolver.ResolveString(-1299197150))
        '
        'cmSep2
        '
        Me.cmSep2.Name = StringResolver.ResolveString(-1299197172)
        resources.ApplyResources(Me.cmSep2, StringResolver.ResolveString(-1299197172))
        '
        'cmConnessione
        '
        Me.cmConnessione.Name = StringResolver.ResolveString(-1299197183)
        resources.ApplyResources(Me.cmConnessione, StringResolver.ResolveString(-1299197183))
        '
        'cmDispositivo
        '
        Me.cmDispositivo.Name = StringResolver.ResolveString(-1299197075)
        resources.ApplyResources(Me.cmDispositivo, StringResolver.ResolveString(-1299197075))
        '
        'cmVariabile
        '
        Me.cmVariabile.Name = StringResolver.ResolveString(-1299197095)
        resources.ApplyResources(Me.cmVariabile, StringResolver.ResolveString(-1299197095))
        '
        'pnlInfo
        '
        resources.ApplyResources(Me.pnlInfo, StringResolver.ResolveString(-1299197109))
        Me.pnlInfo.Controls.Add(Me.lblByteLetti)
        Me.pnlInfo.Controls.Add(Me.lblByteLettiLbl)
        Me.pnlInfo.Name = StringResolver.ResolveString(-1299197109)
        '
        'lblByteLetti
        '
        Me.lblByteLetti.BackColor = System.Drawing.SystemColors.Window
        Me.lblByteLetti.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.lblByteLetti, StringResolver.ResolveString(-1299196743))
        Me.lblByteLetti.Name = StringResolver.ResolveString(-1299196743)
        '
        'lblByteLettiLbl
        '
        Me.lblByteLettiLbl.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblByteLettiLbl.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.lblByteLettiLbl, StringResolver.ResolveString(-1299196764))
        Me.lblByteLettiLbl.ForeColor = System.Drawing.Color.Blue
        Me.lblByteLettiLbl.Name = StringResolver.ResolveString(-1299196764)
        '
        'Splitter
        '
        resources.ApplyResources(Me.Splitter, StringResolver.ResolveString(-1299196782))
        Me.Splitter.Name = StringResolver.ResolveString(-1299196782)
        Me.Splitter.TabStop = False
        '
        'Timer1Secondo
        '
        Me.Timer1Secondo.Enabled = True
        Me.Timer1Secondo.Interval = 500
        '
        'TabControl
        '
        Me.TabControl.Controls.Add(Me.tpConnessioni)
        Me.TabControl.Controls.Add(Me.tpDispositivi)
        Me.TabControl.Controls.Add(Me.tpVariabili)
        Me.TabControl.Controls.Add(Me.tpStato)
        Me.TabControl.Controls.Add(Me.tpLog)
        resources.ApplyResources(Me.TabControl, StringResolver.ResolveString(-1299196799))
        Me.MyImageList1.SetImageList(Me.TabControl, CType(resources.GetObject(StringResolver.ResolveString(-1299196686)), System.Boolean))
        Me.TabControl.Name = StringResolver.ResolveString(-1299196799)
        Me.TabControl.SelectedIndex = 0
        Me.TabControl.SizeMode = System.Windows.Forms.TabSizeMode.Fixed
        '
        'tpConnessioni
        '
        Me.tpConnessioni.Controls.Add(Me.grdConnessioni)
        resources.ApplyResources(Me.tpConnessioni, StringResolver.ResolveString(-1299196715))
        Me.tpConnessioni.Name = StringResolver.ResolveString(-1299196715)
        Me.tpConnessioni.UseVisualStyleBackColor = True
        '
        'grdConnessioni
        '
        Me.grdConnessioni.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.grdConnessioni.AllowEditing = False
        Me.grdConnessioni.AutoGenerateColumns = False
        resources.ApplyResources(Me.grdConnessioni, StringResolver.ResolveString(-1299196735))
        Me.grdConnessioni.ContextMenuStrip = Me.cmsTV
        Me.grdConnessioni.DataSource = Me.bsConnessione
        Me.grdConnessioni.DrawMode = C1.Win.C1FlexGrid.DrawModeEnum.OwnerDraw
        Me.grdConnessioni.ExtendLastCol = True
        Me.grdConnessioni.FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.Heavy
        Me.grdConnessioni.Name = StringResolver.ResolveString(-1299196735)
        Me.grdConnessioni.Rows.Count = 1
        Me.grdConnessioni.Rows.DefaultSize = 18
        Me.grdConnessioni.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.RowRange
        Me.grdConnessioni.StyleInfo = resources.GetString(StringResolver.ResolveString(-1299196882))
        '
        'bsConnessione
        '
        Me.bsConnessione.DataSource = GetType(Landador.Driver.Connessione)
        '
        'tpDispositivi
        '
        Me.tpDispositivi.Controls.Add(Me.grdDisp)
        resources.ApplyResources(Me.tpDispositivi, StringResolver.ResolveString(-1299196915))
        Me.tpDispositivi.Name = StringResolver.ResolveString(-1299196915)
        Me.tpDispositivi.UseVisualStyleBackColor = True
        '
        'grdDisp
        '
        Me.grdDisp.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.grdDisp.AutoGenerateColumns = False
        Me.grdDisp.AutoResize = False
        resources.ApplyResources(Me.grdDisp, StringResolver.ResolveString(-1299196807))
        Me.grdDisp.ContextMenuStrip = Me.cmsTV
        Me.grdDisp.DataSource = Me.bsDispositivo
        Me.grdDisp.DrawMode = C1.Win.C1FlexGrid.DrawModeEnum.OwnerDraw
        Me.grdDisp.ExtendLastCol = True
        Me.grdDisp.FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.Heavy
        Me.grdDisp.Name = StringResolver.ResolveString(-1299196807)
        Me.grdDisp.Rows.Count = 1
        Me.grdDisp.Rows.DefaultSize = 18
        Me.grdDisp.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.RowRange
        Me.grdDisp.StyleInfo = resources.GetString(StringResolver.ResolveString(-1299196817))
        '
        'bsDispositivo
        '
        Me.bsDispositivo.DataSource = GetType(Landador.Driver.Dispositivo)
        '
        'tpVariabili
        '
        Me.tpVariabili.Controls.Add(Me.grdVariabili)
        resources.ApplyResources(Me.tpVariabili, StringResolver.ResolveString(-1299196841))
        Me.tpVariabili.Name = StringResolver.ResolveString(-1299196841)
        Me.tpVariabili.UseVisualStyleBackColor = True
        '
        'grdVariabili
        '
        Me.grdVariabili.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.grdVariabili.AutoGenerateColumns = False
        Me.grdVariabili.AutoResize = False
        resources.ApplyResources(Me.grdVariabili, StringResolver.ResolveString(-1299196863))
        Me.grdVariabili.ContextMenuStrip = Me.cmsTV
        Me.grdVariabili.DataSource = Me.bsVariabile
        Me.grdVariabili.ExtendLastCol = True
        Me.grdVariabili.FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.Heavy
        Me.grdVariabili.KeyActionEnter = C1.Win.C1FlexGrid.KeyActionEnum.None
        Me.grdVariabili.KeyActionTab = C1.Win.C1FlexGrid.KeyActionEnum.MoveAcrossOut
        Me.grdVariabili.Name = StringResolver.ResolveString(-1299196863)
        Me.grdVariabili.Rows.Count = 2
        Me.grdVariabili.Rows.DefaultSize = 18
        Me.grdVariabili.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.RowRange
        Me.grdVariabili.StyleInfo = resources.GetString(StringResolver.ResolveString(-1299196500))
        '
        'bsVariabile
        '
        Me.bsVariabile.DataSource = GetType(Landador.Driver.Variabile)
        '
        'tpLog
        '
        Me.tpLog.Controls.Add(Me.LogOutput)
        resources.ApplyResources(Me.tpLog, StringResolver.ResolveString(-1299196527))
        Me.tpLog.Name = StringResolver.ResolveString(-1299196527)
        Me.tpLog.UseVisualStyleBackColor = True
        '
        'LogOutput
        '
        Me.LogOutput.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader3})
        Me.LogOutput.ContextMenuStrip = Me.cmsErrori
        resources.ApplyResources(Me.LogOutput, StringResolver.ResolveString(-1299196539))
        Me.LogOutput.FullRowSelect = True
        Me.LogOutput.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.LogOutput.HideSelection = False
        Me.LogOutput.Name = StringResolver.ResolveString(-1299196539)
        Me.LogOutput.UseCompatibleStateImageBehavior = False
        Me.LogOutput.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        resources.ApplyResources(Me.ColumnHeader1, StringResolver.ResolveString(-1299196427))
        '
        'ColumnHeader2
        '
        resources.ApplyResources(Me.ColumnHeader2, StringResolver.ResolveString(-1299196447))
        '
        'ColumnHeader3
        '
        resources.ApplyResources(Me.ColumnHeader3, StringResolver.ResolveString(-1299196467))
        '
        'cmsErrori
        '
        Me.MyImageList1.SetImageList(Me.cmsErrori, CType(resources.GetObject(StringResolver.ResolveString(-1299196615)), System.Boolean))
        Me.cmsErrori.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.msCancellaLog})
        Me.cmsErrori.Name = StringResolver.ResolveString(-1299196637)
        resources.ApplyResources(Me.cmsErrori, StringResolver.ResolveString(-1299196637))
        '
        'msCancellaLog
        '
        resources.ApplyResources(Me.msCancellaLog, StringResolver.ResolveString(-1299196653))
        Me.MyImageList1.SetImageKeyTSI(Me.msCancellaLog, resources.GetString(StringResolver.ResolveString(-1299196545)))
        Me.msCancellaLog.Name = StringResolver.ResolveString(-1299196653)
        '
        'NI
        '
        Me.NI.ContextMenuStrip = Me.cmNI
        resources.ApplyResources(Me.NI, StringResolver.ResolveString(-1299196577))
        '
        'cmNI
        '
        Me.MyImageList1.SetImageList(Me.cmNI, CType(resources.GetObject(StringResolver.ResolveString(-1299196592)), System.Boolean))
        Me.cmNI.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmNiVisualizza, Me.cmNiNascondi, Me.cmNiSep, Me.cmNiEsci})
        Me.cmNI.Name = StringResolver.ResolveString(-1299196227)
        resources.ApplyResources(Me.cmNI, StringResolver.ResolveString(-1299196227))
        '
        'cmNiVisualizza
        '
        Me.cmNiVisualizza.Name = StringResolver.ResolveString(-1299196240)
        resources.ApplyResources(Me.cmNiVisualizza, StringResolver.ResolveString(-1299196240))
        '
        'cmNiNascondi
        '
        Me.cmNiNascondi.Name = StringResolver.ResolveString(-1299196259)
        resources.ApplyResources(Me.cmNiNascondi, StringResolver.ResolveString(-1299196259))
        '
        'cmNiSep
        '
        Me.cmNiSep.Name = StringResolver.ResolveString(-1299196280)
        resources.ApplyResources(Me.cmNiSep, StringResolver.ResolveString(-1299196280))
        '
        'cmNiEsci
        '
        resources.ApplyResources(Me.cmNiEsci, StringResolver.ResolveString(-1299196162))
        Me.MyImageList1.SetImageKeyTSI(Me.cmNiEsci, resources.GetString(StringResolver.ResolveString(-1299196179)))
        Me.cmNiEsci.Name = StringResolver.ResolveString(-1299196162)
        '
        'mnuStrip
        '
        Me.MyImageList1.SetImageList(Me.mnuStrip, CType(resources.GetObject(StringResolver.ResolveString(-1299196208)), System.Boolean))
        Me.mnuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.msFile, Me.msEdit, Me.msAdd, Me.msStrumenti, Me.msStart, Me.msStop, Me.msAiuto})
        resources.ApplyResources(Me.mnuStrip, StringResolver.ResolveString(-1299196359))
        Me.mnuStrip.Name = StringResolver.ResolveString(-1299196359)
        '
        'msFile
        '
        Me.msFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.msFileNuovo, Me.msFileApri, Me.msFileSalva, Me.msFileSalvaConNome, Me.msFileSep1, Me.msFileProgettiRecenti, Me.msFileSep2, Me.msFileImporta, Me.msFileEsporta, Me.msFileGeneraDBF, Me.msFileSep3, Me.msFileEsci})
        Me.msFile.Name = StringResolver.ResolveString(-1299196376)
        resources.ApplyResources(Me.msFile, StringResolver.ResolveString(-1299196376))
        '
        'msFileNuovo
        '
        resources.ApplyResources(Me.msFileNuovo, StringResolver.ResolveString(-1299196387))
        Me.MyImageList1.SetImageKeyTSI(Me.msFileNuovo, resources.GetString(StringResolver.ResolveString(-1299196401)))
        Me.msFileNuovo.Name = StringResolver.ResolveString(-1299196387)
        '
        'msFileApri
        '
        resources.ApplyResources(Me.msFileApri, StringResolver.ResolveString(-1299196307))
        Me.MyImageList1.SetImageKeyTSI(Me.msFileApri, resources.GetString(StringResolver.ResolveString(-1299196322)))
        Me.msFileApri.Name = StringResolver.ResolveString(-1299196307)
        '
        'msFileSalva
        '
        resources.ApplyResources(Me.msFileSalva, StringResolver.ResolveString(-1299196349))
        Me.MyImageList1.SetImageKeyTSI(Me.msFileSalva, resources.GetString(StringResolver.ResolveString(-1299195987)))
        Me.msFileSalva.Name = StringResolver.ResolveString(-1299196349)
        '
        'msFileSalvaConNome
        '
        resources.ApplyResources(Me.msFileSalvaConNome, StringResolver.ResolveString(-1299196013))
        Me.MyImageList1.SetImageKeyTSI(Me.msFileSalvaConNome, resources.GetString(StringResolver.ResolveString(-1299195916)))
        Me.msFileSalvaConNome.Name = StringResolver.ResolveString(-1299196013)
        '
        'msFileSep1
        '
        Me.msFileSep1.Name = StringResolver.ResolveString(-1299195951)
        resources.ApplyResources(Me.msFileSep1, StringResolver.ResolveString(-1299195951))
        '
        'msFileProgettiRecenti
        '
        Me.msFileProgettiRecenti.Name = StringResolver.ResolveString(-1299195966)
        resources.ApplyResources(Me.msFileProgettiRecenti, StringResolver.ResolveString(-1299195966))
        '
        'msFileSep2
        '
        Me.msFileSep2.Name = StringResolver.ResolveString(-1299196122)
        resources.ApplyResources(Me.msFileSep2, StringResolver.ResolveString(-1299196122))
        '
        'msFileImporta
        '
        resources.ApplyResources(Me.msFileImporta, StringResolver.ResolveString(-1299196137))
        Me.MyImageList1.SetImageKeyTSI(Me.msFileImporta, resources.GetString(StringResolver.ResolveString(-1299196157)))
        Me.msFileImporta.Name = StringResolver.ResolveString(-1299196137)
        '
        'msFileEsporta
        '
        resources.ApplyResources(Me.msFileEsporta, StringResolver.ResolveString(-1299196061))
        Me.MyImageList1.SetImageKeyTSI(Me.msFileEsporta, resources.GetString(StringResolver.ResolveString(-1299196081)))
        Me.msFileEsporta.Name = StringResolver.ResolveString(-1299196061)
        '
        'msFileGeneraDBF
        '
        Me.msFileGeneraDBF.Name = StringResolver.ResolveString(-1299191633)
        resources.ApplyResources(Me.msFileGeneraDBF, StringResolver.ResolveString(-1299191633))
        '
        'msFileSep3
        '
        Me.msFileSep3.Name = StringResolver.ResolveString(-1299191659)
        resources.ApplyResources(Me.msFileSep3, StringResolver.ResolveString(-1299191659))
        '
        'msFileEsci
        '
        resources.ApplyResources(Me.msFileEsci, StringResolver.ResolveString(-1299191674))
        Me.MyImageList1.SetImageKeyTSI(Me.msFileEsci, resources.GetString(StringResolver.ResolveString(-1299191561)))
        Me.msFileEsci.Name = StringResolver.ResolveString(-1299191674)
        '
        'msEdit
        '
        Me.msEdit.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.msEditTaglia, Me.msEditCopia, Me.msEditIncolla, Me.msEditElimina, Me.msEditSep1, Me.msEditProprietà})
        Me.msEdit.Name = StringResolver.ResolveString(-1299191596)
        resources.ApplyResources(Me.msEdit, StringResolver.ResolveString(-1299191596))
        '
        'msEditTaglia
        '
        resources.ApplyResources(Me.msEditTaglia, StringResolver.ResolveString(-1299191607))
        Me.MyImageList1.SetImageKeyTSI(Me.msEditTaglia, resources.GetString(StringResolver.ResolveString(-1299191756)))
        Me.msEditTaglia.Name = StringResolver.ResolveString(-1299191607)
        '
        'msEditCopia
        '
        resources.ApplyResources(Me.msEditCopia, StringResolver.ResolveString(-1299191781))
        Me.MyImageList1.SetImageKeyTSI(Me.msEditCopia, resources.GetString(StringResolver.ResolveString(-1299191803)))
        Me.msEditCopia.Name = StringResolver.ResolveString(-1299191781)
        '
        'msEditIncolla
        '
        resources.ApplyResources(Me.msEditIncolla, StringResolver.ResolveString(-1299191701))
        Me.MyImageList1.SetImageKeyTSI(Me.msEditIncolla, resources.GetString(StringResolver.ResolveString(-1299191721)))
        Me.msEditIncolla.Name = StringResolver.ResolveString(-1299191701)
        '
        'msEditElimina
        '
        resources.ApplyResources(Me.msEditElimina, StringResolver.ResolveString(-1299191369))
        Me.MyImageList1.SetImageKeyTSI(Me.msEditElimina, resources.GetString(StringResolver.ResolveString(-1299191389)))
        Me.msEditElimina.Name = StringResolver.ResolveString(-1299191369)
        '
        'msEditSep1
        '
        Me.msEditSep1.Name = StringResolver.ResolveString(-1299191421)
        resources.ApplyResources(Me.msEditSep1, StringResolver.ResolveString(-1299191421))
        '
        'msEditProprietà
        '
        resources.ApplyResources(Me.msEditProprietà, StringResolver.ResolveString(-1299191316))
        Me.MyImageList1.SetImageKeyTSI(Me.msEditProprietà, resources.GetString(StringResolver.ResolveString(-1299191334)))
        Me.msEditProprietà.Name = StringResolver.ResolveString(-1299191316)
        '
        'msAdd
        '
        Me.msAdd.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.msAddConnessione, Me.msAddDispositivo, Me.msAddVariabile})
        Me.msAdd.Name = StringResolver.ResolveString(-1299191500)
        resources.ApplyResources(Me.msAdd, StringResolver.ResolveString(-1299191500))
        '
        'msAddConnessione
        '
        resources.ApplyResources(Me.msAddConnessione, StringResolver.ResolveString(-1299191512))
        Me.MyImageList1.SetImageKeyTSI(Me.msAddConnessione, resources.GetString(StringResolver.ResolveString(-1299191529)))
        Me.msAddConnessione.Name = StringResolver.ResolveString(-1299191512)
        '
        'msAddDispositivo
        '
        resources.ApplyResources(Me.msAddDispositivo, StringResolver.ResolveString(-1299191438))
        Me.MyImageList1.SetImageKeyTSI(Me.msAddDispositivo, resources.GetString(StringResolver.ResolveString(-1299191463)))
        Me.msAddDispositivo.Name = StringResolver.ResolveString(-1299191438)
        '
        'msAddVariabile
        '
        resources.ApplyResources(Me.msAddVariabile, StringResolver.ResolveString(-1299191116))
        Me.MyImageList1.SetImageKeyTSI(Me.msAddVariabile, resources.GetString(StringResolver.ResolveString(-1299191135)))
        Me.msAddVariabile.Name = StringResolver.ResolveString(-1299191116)
        '
        'msStrumenti
        '
        Me.msStrumenti.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.msStrumentiOpzioni, Me.msStrumentiConfigServer, Me.msStrumentiOpzioniDebug, Me.msStrumentiSep1, Me.msStrumentiAvvio, Me.msStrumentiUltimoProgetto, Me.msStrumentiExitWithNoClient, Me.msStrumentiRidotto, Me.msStrumentiSep2, Me.msStrumentiItaliano, Me.msStrumentiInglese, Me.msStrumentiSep3, Me.msStrumentiSimulation})
        Me.msStrumenti.Name = StringResolver.ResolveString(-1299191166)
        resources.ApplyResources(Me.msStrumenti, StringResolver.ResolveString(-1299191166))
        '
        'msStrumentiOpzioni
        '
        resources.ApplyResources(Me.msStrumentiOpzioni, StringResolver.ResolveString(-1299191060))
        Me.MyImageList1.SetImageKeyTSI(Me.msStrumentiOpzioni, resources.GetString(StringResolver.ResolveString(-1299191083)))
        Me.msStrumentiOpzioni.Name = StringResolver.ResolveString(-1299191060)
        '
        'msStrumentiConfigServer
        '
        resources.ApplyResources(Me.msStrumentiConfigServer, StringResolver.ResolveString(-1299191246))
        Me.MyImageList1.SetImageKeyTSI(Me.msStrumentiConfigServer, resources.GetString(StringResolver.ResolveString(-1299191280)))
        Me.msStrumentiConfigServer.Name = StringResolver.ResolveString(-1299191246)
        '
        'msStrumentiOpzioniDebug
        '
        Me.msStrumentiOpzioniDebug.Name = StringResolver.ResolveString(-1299191190)
        resources.ApplyResources(Me.msStrumentiOpzioniDebug, StringResolver.ResolveString(-1299191190))
        '
        'msStrumentiSep1
        '
        Me.msStrumentiSep1.Name = StringResolver.ResolveString(-1299191224)
        resources.ApplyResources(Me.msStrumentiSep1, StringResolver.ResolveString(-1299191224))
        '
        'msStrumentiAvvio
        '
        Me.msStrumentiAvvio.Name = StringResolver.ResolveString(-1299190858)
        resources.ApplyResources(Me.msStrumentiAvvio, StringResolver.ResolveString(-1299190858))
        '
        'msStrumentiUltimoProgetto
        '
        Me.msStrumentiUltimoProgetto.Name = StringResolver.ResolveString(-1299190883)
        resources.ApplyResources(Me.msStrumentiUltimoProgetto, StringResolver.ResolveString(-1299190883))
        '
        'msStrumentiExitWithNoClient
        '
        Me.msStrumentiExitWithNoClient.Name = StringResolver.ResolveString(-1299190787)
        resources.ApplyResources(Me.msStrumentiExitWithNoClient, StringResolver.ResolveString(-1299190787))
        '
        'msStrumentiRidotto
        '
        Me.msStrumentiRidotto.Name = StringResolver.ResolveString(-1299190817)
        resources.ApplyResources(Me.msStrumentiRidotto, StringResolver.ResolveString(-1299190817))
        '
        'msStrumentiSep2
        '
        Me.msStrumentiSep2.Name = StringResolver.ResolveString(-1299190848)
        resources.ApplyResources(Me.msStrumentiSep2, StringResolver.ResolveString(-1299190848))
        '
        'msStrumentiItaliano
        '
        resources.ApplyResources(Me.msStrumentiItaliano, StringResolver.ResolveString(-1299190994))
        Me.MyImageList1.SetImageKeyTSI(Me.msStrumentiItaliano, resources.GetString(StringResolver.ResolveString(-1299191024)))
        Me.msStrumentiItaliano.Name = StringResolver.ResolveString(-1299190994)
        '
        'msStrumentiInglese
        '
        resources.ApplyResources(Me.msStrumentiInglese, StringResolver.ResolveString(-1299190930))
        Me.MyImageList1.SetImageKeyTSI(Me.msStrumentiInglese, resources.GetString(StringResolver.ResolveString(-1299190953)))
        Me.msStrumentiInglese.Name = StringResolver.ResolveString(-1299190930)
        '
        'msStrumentiSep3
        '
        Me.msStrumentiSep3.Name = StringResolver.ResolveString(-1299190612)
        resources.ApplyResources(Me.msStrumentiSep3, StringResolver.ResolveString(-1299190612))
        '
        'msStrumentiSimulation
        '
        Me.msStrumentiSimulation.Name = StringResolver.ResolveString(-1299190630)
        resources.ApplyResources(Me.msStrumentiSimulation, StringResolver.ResolveString(-1299190630))
        '
        'msStart
        '
        Me.msStart.Name = StringResolver.ResolveString(-1299190530)
        resources.ApplyResources(Me.msStart, StringResolver.ResolveString(-1299190530))
        '
        'msStop
        '
        Me.msStop.Name = StringResolver.ResolveString(-1299190548)
        resources.ApplyResources(Me.msStop, StringResolver.ResolveString(-1299190548))
        '
        'msAiuto
        '
        Me.msAiuto.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.msAiutoGuida, Me.msAiutoSep1, Me.msAiutoRegistrazione, Me.msAiutoAbout})
        Me.msAiuto.Name = StringResolver.ResolveString(-1299190559)
        resources.ApplyResources(Me.msAiuto, StringResolver.ResolveString(-1299190559))
        '
        'msAiutoGuida
        '
        resources.ApplyResources(Me.msAiutoGuida, StringResolver.ResolveString(-1299190569))
        Me.MyImageList1.SetImageKeyTSI(Me.msAiutoGuida, resources.GetString(StringResolver.ResolveString(-1299190590)))
        Me.msAiutoGuida.Name = StringResolver.ResolveString(-1299190569)
        '
        'msAiutoSep1
        '
        Me.msAiutoSep1.Name = StringResolver.ResolveString(-1299190751)
        resources.ApplyResources(Me.msAiutoSep1, StringResolver.ResolveString(-1299190751))
        '
        'msAiutoRegistrazione
        '
        Me.msAiutoRegistrazione.Name = StringResolver.ResolveString(-1299190765)
        resources.ApplyResources(Me.msAiutoRegistrazione, StringResolver.ResolveString(-1299190765))
        '
        'msAiutoAbout
        '
        resources.ApplyResources(Me.msAiutoAbout, StringResolver.ResolveString(-1299190666))
        Me.MyImageList1.SetImageKeyTSI(Me.msAiutoAbout, resources.GetString(StringResolver.ResolveString(-1299190687)))
        Me.msAiutoAbout.Name = StringResolver.ResolveString(-1299190666)
        '
        'ts
        '
        Me.ts.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.MyImageList1.SetImageList(Me.ts, CType(resources.GetObject(StringResolver.ResolveString(-1299190720)), System.Boolean))
        Me.ts.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsNuovo, Me.tsApri, Me.tsSalva, Me.tsSep1, Me.tsConnessione, Me.tsDispositivo, Me.tsVariabile, Me.tsSep2, Me.tsTaglia, Me.tsCopia, Me.tsIncolla, Me.tsElimina, Me.tsProperty, Me.tsSep3, Me.tsStart, Me.tsStop, Me.tsSep4, Me.tsEsci, Me.tsHelp})
        resources.ApplyResources(Me.ts, StringResolver.ResolveString(-1299190349))
        Me.ts.Name = StringResolver.ResolveString(-1299190349)
        Me.ts.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        '
        'tsNuovo
        '
        Me.tsNuovo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.tsNuovo, StringResolver.ResolveString(-1299190364))
        Me.MyImageList1.SetImageKeyTSI(Me.tsNuovo, resources.GetString(StringResolver.ResolveString(-1299190374)))
        Me.tsNuovo.Name = StringResolver.ResolveString(-1299190364)
        '
        'tsApri
        '
        Me.tsApri.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.tsApri, StringResolver.ResolveString(-1299190276))
        Me.MyImageList1.SetImageKeyTSI(Me.tsApri, resources.GetString(StringResolver.ResolveString(-1299190287)))
        Me.tsApri.Name = StringResolver.ResolveString(-1299190276)
        '
        'tsSalva
        '
        Me.tsSalva.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.tsSalva, StringResolver.ResolveString(-1299190310))
        Me.MyImageList1.SetImageKeyTSI(Me.tsSalva, resources.GetString(StringResolver.ResolveString(-1299190328)))
        Me.tsSalva.Name = StringResolver.ResolveString(-1299190310)
        '
        'tsSep1
        '
        Me.tsSep1.Name = StringResolver.ResolveString(-1299190478)
        resources.ApplyResources(Me.tsSep1, StringResolver.ResolveString(-1299190478))
        '
        'tsConnessione
        '
        Me.tsConnessione.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.tsConnessione, StringResolver.ResolveString(-1299190489))
        Me.MyImageList1.SetImageKeyTSI(Me.tsConnessione, resources.GetString(StringResolver.ResolveString(-1299190509)))
        Me.tsConnessione.Name = StringResolver.ResolveString(-1299190489)
        '
        'tsDispositivo
        '
        Me.tsDispositivo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.tsDispositivo, StringResolver.ResolveString(-1299190413))
        Me.MyImageList1.SetImageKeyTSI(Me.tsDispositivo, resources.GetString(StringResolver.ResolveString(-1299190433)))
        Me.tsDispositivo.Name = StringResolver.ResolveString(-1299190413)
        '
        'tsVariabile
        '
        Me.tsVariabile.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.tsVariabile, StringResolver.ResolveString(-1299190081))
        Me.MyImageList1.SetImageKeyTSI(Me.tsVariabile, resources.GetString(StringResolver.ResolveString(-1299190103)))
        Me.tsVariabile.Name = StringResolver.ResolveString(-1299190081)
        '
        'tsSep2
        '
        Me.tsSep2.Name = StringResolver.ResolveString(-1299190129)
        resources.ApplyResources(Me.tsSep2, StringResolver.ResolveString(-1299190129))
        '
        'tsTaglia
        '
        Me.tsTaglia.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.tsTaglia, StringResolver.ResolveString(-1299190020))
        Me.MyImageList1.SetImageKeyTSI(Me.tsTaglia, resources.GetString(StringResolver.ResolveString(-1299190029)))
        Me.tsTaglia.Name = StringResolver.ResolveString(-1299190020)
        '
        'tsCopia
        '
        Me.tsCopia.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.tsCopia, StringResolver.ResolveString(-1299190058))
        Me.MyImageList1.SetImageKeyTSI(Me.tsCopia, resources.GetString(StringResolver.ResolveString(-1299190076)))
        Me.tsCopia.Name = StringResolver.ResolveString(-1299190058)
        '
        'tsIncolla
        '
        Me.tsIncolla.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.tsIncolla, StringResolver.ResolveString(-1299190226))
        Me.MyImageList1.SetImageKeyTSI(Me.tsIncolla, resources.GetString(StringResolver.ResolveString(-1299190242)))
        Me.tsIncolla.Name = StringResolver.ResolveString(-1299190226)
        '
        'tsElimina
        '
        Me.tsElimina.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.tsElimina, StringResolver.ResolveString(-1299190270))
        Me.MyImageList1.SetImageKeyTSI(Me.tsElimina, resources.GetString(StringResolver.ResolveString(-1299190158)))
        Me.tsElimina.Name = StringResolver.ResolveString(-1299190270)
        '
        'tsProperty
        '
        Me.tsProperty.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.tsProperty, StringResolver.ResolveString(-1299190186))
        Me.MyImageList1.SetImageKeyTSI(Me.tsProperty, resources.GetString(StringResolver.ResolveString(-1299190201)))
        Me.tsProperty.Name = StringResolver.ResolveString(-1299190186)
        '
        'tsSep3
        '
        Me.tsSep3.Name = StringResolver.ResolveString(-1299189852)
        resources.ApplyResources(Me.tsSep3, StringResolver.ResolveString(-1299189852))
        '
        'tsStart
        '
        Me.tsStart.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.tsStart, StringResolver.ResolveString(-1299189863))
        Me.MyImageList1.SetImageKeyTSI(Me.tsStart, resources.GetString(StringResolver.ResolveString(-1299189873)))
        Me.tsStart.Name = StringResolver.ResolveString(-1299189863)
        '
        'tsStop
        '
        Me.tsStop.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.tsStop, StringResolver.ResolveString(-1299189775))
        Me.MyImageList1.SetImageKeyTSI(Me.tsStop, resources.GetString(StringResolver.ResolveString(-1299189786)))
        Me.tsStop.Name = StringResolver.ResolveString(-1299189775)
        '
        'tsSep4
        '
        Me.tsSep4.Name = StringResolver.ResolveString(-1299189809)
        resources.ApplyResources(Me.tsSep4, StringResolver.ResolveString(-1299189809))
        '
        'tsEsci
        '
        Me.tsEsci.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.tsEsci, StringResolver.ResolveString(-1299189956))
        Me.MyImageList1.SetImageKeyTSI(Me.tsEsci, resources.GetString(StringResolver.ResolveString(-1299189967)))
        Me.tsEsci.Name = StringResolver.ResolveString(-1299189956)
        '
        'tsHelp
        '
        Me.tsHelp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.tsHelp, StringResolver.ResolveString(-1299189990))
        Me.MyImageList1.SetImageKeyTSI(Me.tsHelp, resources.GetString(StringResolver.ResolveString(-1299190001)))
        Me.tsHelp.Name = StringResolver.ResolveString(-1299189990)
        '
        'CultureManager1
        '
        Me.CultureManager1.ExcludeProperties.Add(StringResolver.ResolveString(-1299189904))
        Me.CultureManager1.ManagedControl = Me
        '
        'ss
        '
        Me.ss.BackColor = System.Drawing.SystemColors.Control
        Me.ss.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.slSimulation, Me.slData, Me.slOra})
        resources.ApplyResources(Me.ss, StringResolver.ResolveString(-1299189919))
        Me.ss.Name = StringResolver.ResolveString(-1299189919)
        Me.ss.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        '
        'slSimulation
        '
        resources.ApplyResources(Me.slSimulation, StringResolver.ResolveString(-1299189926))
        Me.slSimulation.ForeColor = System.Drawing.Color.Red
        Me.slSimulation.Name = StringResolver.ResolveString(-1299189926)
        Me.slSimulation.Spring = True
        '
        'slData
        '
        resources.ApplyResources(Me.slData, StringResolver.ResolveString(-1299189947))
        Me.slData.BackColor = System.Drawing.SystemColors.Control
        Me.slData.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.slData.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
        Me.slData.Margin = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.slData.Name = StringResolver.ResolveString(-1299189947)
        '
        'slOra
        '
        resources.ApplyResources(Me.slOra, StringResolver.ResolveString(-1299193670))
        Me.slOra.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.slOra.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
        Me.slOra.Margin = New System.Windows.Forms.Padding(0, 3, 10, 0)
        Me.slOra.Name = StringResolver.ResolveString(-1299193670)
        '
        'tmrUpdateVar
        '
        Me.tmrUpdateVar.Enabled = True
        Me.tmrUpdateVar.Interval = 500
        '
        'tpStato
        '
        resources.ApplyResources(Me.tpStato, StringResolver.ResolveString(-1299193682))
        Me.tpStato.Name = StringResolver.ResolveString(-1299193682)
        Me.tpStato.UseVisualStyleBackColor = True
        '
        'frmMain
        '
        resources.ApplyResources(Me, StringResolver.ResolveString(-1299202979))
        Me.Controls.Add(Me.TabControl)
        Me.Controls.Add(Me.Splitter)
        Me.Controls.Add(Me.pnlSX)
        Me.Controls.Add(Me.ts)
        Me.Controls.Add(Me.mnuStrip)
        Me.Controls.Add(Me.ss)
        Me.KeyPreview = True
        Me.MainMenuStrip = Me.mnuStrip
        Me.Name = StringResolver.ResolveString(-1299193700)
        Me.pnlSX.ResumeLayout(False)
        Me.cmsTV.ResumeLayout(False)
        Me.pnlInfo.ResumeLayout(False)
        Me.TabControl.ResumeLayout(False)
        Me.tpConnessioni.ResumeLayout(False)
        CType(Me.grdConnessioni, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.bsConnessione, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpDispositivi.ResumeLayout(False)
        CType(Me.grdDisp, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.bsDispositivo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpVariabili.ResumeLayout(False)
        CType(Me.grdVariabili, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.bsVariabile, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpLog.ResumeLayout(False)
        Me.cmsErrori.ResumeLayout(False)
        Me.cmNI.ResumeLayout(False)
        Me.mnuStrip.ResumeLayout(False)
        Me.mnuStrip.PerformLayout()
        Me.ts.ResumeLayout(False)
        Me.ts.PerformLayout()
        Me.ss.ResumeLayout(False)
        Me.ss.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
End Namespace
