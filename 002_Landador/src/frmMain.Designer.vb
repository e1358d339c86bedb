<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
<Global.System.Reflection.Obfuscation(Feature:="renaming", ApplyToMembers:=True)> _
Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla mediante l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.LogServizio = New System.Windows.Forms.ListView
        Me.ColumnHeader4 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader5 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader6 = New System.Windows.Forms.ColumnHeader
        Me.cmsLogService = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.msServiceCancella = New System.Windows.Forms.ToolStripMenuItem
        Me.msServiceSep1 = New System.Windows.Forms.ToolStripSeparator
        Me.msServiceAutoscroll = New System.Windows.Forms.ToolStripMenuItem
        Me.LogApp = New System.Windows.Forms.ListView
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader3 = New System.Windows.Forms.ColumnHeader
        Me.cmsLogApp = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.msAppCancella = New System.Windows.Forms.ToolStripMenuItem
        Me.msAppSep1 = New System.Windows.Forms.ToolStripSeparator
        Me.msAppAutoscroll = New System.Windows.Forms.ToolStripMenuItem
        Me.pbWarning = New System.Windows.Forms.PictureBox
        Me.lblAvvertimento = New C1.Win.C1Input.C1Label
        Me.btnRegistryRemove = New C1.Win.C1Input.C1Button
        Me.btnRegistryAdd = New C1.Win.C1Input.C1Button
        Me.btnServiceFilePath = New C1.Win.C1Input.C1Button
        Me.lblServiceFilePath = New System.Windows.Forms.Label
        Me.lblServiceFilePathLbl = New System.Windows.Forms.Label
        Me.btnServiceStop = New C1.Win.C1Input.C1Button
        Me.btnServiceStart = New C1.Win.C1Input.C1Button
        Me.btnDisinstalla = New C1.Win.C1Input.C1Button
        Me.btnInstalla = New C1.Win.C1Input.C1Button
        Me.lblStatoServizioLbl = New System.Windows.Forms.Label
        Me.lblStatoServizio = New System.Windows.Forms.Label
        Me.lblStatoInstallazione = New System.Windows.Forms.Label
        Me.lblIsInstalled = New System.Windows.Forms.Label
        Me.gbConnessione = New System.Windows.Forms.GroupBox
        Me.btnConnetti = New C1.Win.C1Input.C1Button
        Me.lblServer = New System.Windows.Forms.Label
        Me.btnDisconnetti = New C1.Win.C1Input.C1Button
        Me.txtServer = New Landador.Controlli.RegExTextBox
        Me.gbApplicazione = New System.Windows.Forms.GroupBox
        Me.lblStatoApplicazione = New System.Windows.Forms.Label
        Me.btnAppLogOptions = New C1.Win.C1Input.C1Button
        Me.lblStatoApplicazioneLbl = New System.Windows.Forms.Label
        Me.btnStopApplication = New C1.Win.C1Input.C1Button
        Me.btnStartApplication = New C1.Win.C1Input.C1Button
        Me.gbOpzioni = New System.Windows.Forms.GroupBox
        Me.lblExitWithNoClient = New System.Windows.Forms.Label
        Me.chkExitWithNoClient = New System.Windows.Forms.CheckBox
        Me.gbLingua = New System.Windows.Forms.GroupBox
        Me.rbItaliano = New System.Windows.Forms.RadioButton
        Me.rbInglese = New System.Windows.Forms.RadioButton
        Me.chkStartAppOnStart = New System.Windows.Forms.CheckBox
        Me.btnInviaModifiche = New C1.Win.C1Input.C1Button
        Me.lblStartAppOnStart = New System.Windows.Forms.Label
        Me.btnOpenProjectFile = New C1.Win.C1Input.C1Button
        Me.lblProjectFile = New System.Windows.Forms.Label
        Me.lblProjectFileLbl = New System.Windows.Forms.Label
        Me.lblStartChannelOnStart = New System.Windows.Forms.Label
        Me.btnServiceLogOptions = New C1.Win.C1Input.C1Button
        Me.chkStartChannelOnStart = New System.Windows.Forms.CheckBox
        Me.Timer1Secondo = New System.Windows.Forms.Timer(Me.components)
        Me.CultureManager1 = New Landador.Utils.CultureManager(Me.components)
        Me.mnuStrip = New System.Windows.Forms.MenuStrip
        Me.msFile = New System.Windows.Forms.ToolStripMenuItem
        Me.msFileEsci = New System.Windows.Forms.ToolStripMenuItem
        Me.msStrumenti = New System.Windows.Forms.ToolStripMenuItem
        Me.msStrumentiOpzioni = New System.Windows.Forms.ToolStripMenuItem
        Me.msStrumentiSep1 = New System.Windows.Forms.ToolStripSeparator
        Me.msStrumentiItaliano = New System.Windows.Forms.ToolStripMenuItem
        Me.msStrumentiInglese = New System.Windows.Forms.ToolStripMenuItem
        Me.msAiuto = New System.Windows.Forms.ToolStripMenuItem
        Me.msAiutoAbout = New System.Windows.Forms.ToolStripMenuItem
        Me.ss = New System.Windows.Forms.StatusStrip
        Me.slSimulation = New System.Windows.Forms.ToolStripStatusLabel
        Me.slData = New System.Windows.Forms.ToolStripStatusLabel
        Me.slOra = New System.Windows.Forms.ToolStripStatusLabel
        Me.TabControl = New Landador.Controlli.TabControlEx
        Me.tpInstall = New System.Windows.Forms.TabPage
        Me.tpConnect = New System.Windows.Forms.TabPage
        Me.tpLogApp = New System.Windows.Forms.TabPage
        Me.tpLogSrv = New System.Windows.Forms.TabPage
        Me.VisionIl16 = New Landador.Controlli.VisionIlSmall
        Me.cmsLogService.SuspendLayout()
        Me.cmsLogApp.SuspendLayout()
        CType(Me.pbWarning, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lblAvvertimento, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbConnessione.SuspendLayout()
        Me.gbApplicazione.SuspendLayout()
        Me.gbOpzioni.SuspendLayout()
        Me.gbLingua.SuspendLayout()
        Me.mnuStrip.SuspendLayout()
        Me.ss.SuspendLayout()
        Me.TabControl.SuspendLayout()
        Me.tpInstall.SuspendLayout()
        Me.tpConnect.SuspendLayout()
        Me.tpLogApp.SuspendLayout()
        Me.tpLogSrv.SuspendLayout()
        Me.SuspendLayout()
        '
        'LogServizio
        '
        Me.LogServizio.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader4, Me.ColumnHeader5, Me.ColumnHeader6})
        Me.LogServizio.ContextMenuStrip = Me.cmsLogService
        resources.ApplyResources(Me.LogServizio, "LogServizio")
        Me.LogServizio.FullRowSelect = True
        Me.LogServizio.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.LogServizio.HideSelection = False
        Me.LogServizio.Name = "LogServizio"
        Me.LogServizio.UseCompatibleStateImageBehavior = False
        Me.LogServizio.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader4
        '
        resources.ApplyResources(Me.ColumnHeader4, "ColumnHeader4")
        '
        'ColumnHeader5
        '
        resources.ApplyResources(Me.ColumnHeader5, "ColumnHeader5")
        '
        'ColumnHeader6
        '
        resources.ApplyResources(Me.ColumnHeader6, "ColumnHeader6")
        '
        'cmsLogService
        '
        Me.cmsLogService.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.msServiceCancella, Me.msServiceSep1, Me.msServiceAutoscroll})
        Me.cmsLogService.Name = "cmsTV"
        resources.ApplyResources(Me.cmsLogService, "cmsLogService")
        '
        'msServiceCancella
        '
        resources.ApplyResources(Me.msServiceCancella, "msServiceCancella")
        Me.VisionIl16.SetImageKeyTSI(Me.msServiceCancella, resources.GetString("msServiceCancella.ImageKeyTSI"))
        Me.msServiceCancella.Name = "msServiceCancella"
        '
        'msServiceSep1
        '
        Me.msServiceSep1.Name = "msServiceSep1"
        resources.ApplyResources(Me.msServiceSep1, "msServiceSep1")
        '
        'msServiceAutoscroll
        '
        Me.msServiceAutoscroll.Name = "msServiceAutoscroll"
        resources.ApplyResources(Me.msServiceAutoscroll, "msServiceAutoscroll")
        '
        'LogApp
        '
        Me.LogApp.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader3})
        Me.LogApp.ContextMenuStrip = Me.cmsLogApp
        resources.ApplyResources(Me.LogApp, "LogApp")
        Me.LogApp.FullRowSelect = True
        Me.LogApp.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.LogApp.HideSelection = False
        Me.LogApp.Name = "LogApp"
        Me.LogApp.UseCompatibleStateImageBehavior = False
        Me.LogApp.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        resources.ApplyResources(Me.ColumnHeader1, "ColumnHeader1")
        '
        'ColumnHeader2
        '
        resources.ApplyResources(Me.ColumnHeader2, "ColumnHeader2")
        '
        'ColumnHeader3
        '
        resources.ApplyResources(Me.ColumnHeader3, "ColumnHeader3")
        '
        'cmsLogApp
        '
        Me.cmsLogApp.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.msAppCancella, Me.msAppSep1, Me.msAppAutoscroll})
        Me.cmsLogApp.Name = "cmsTV"
        resources.ApplyResources(Me.cmsLogApp, "cmsLogApp")
        '
        'msAppCancella
        '
        resources.ApplyResources(Me.msAppCancella, "msAppCancella")
        Me.VisionIl16.SetImageKeyTSI(Me.msAppCancella, resources.GetString("msAppCancella.ImageKeyTSI"))
        Me.msAppCancella.Name = "msAppCancella"
        '
        'msAppSep1
        '
        Me.msAppSep1.Name = "msAppSep1"
        resources.ApplyResources(Me.msAppSep1, "msAppSep1")
        '
        'msAppAutoscroll
        '
        Me.msAppAutoscroll.Name = "msAppAutoscroll"
        resources.ApplyResources(Me.msAppAutoscroll, "msAppAutoscroll")
        '
        'pbWarning
        '
        resources.ApplyResources(Me.pbWarning, "pbWarning")
        Me.pbWarning.Name = "pbWarning"
        Me.pbWarning.TabStop = False
        '
        'lblAvvertimento
        '
        Me.lblAvvertimento.BackColor = System.Drawing.Color.FromArgb(CType(CType(234, Byte), Integer), CType(CType(242, Byte), Integer), CType(CType(251, Byte), Integer))
        Me.lblAvvertimento.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.lblAvvertimento, "lblAvvertimento")
        Me.lblAvvertimento.ForeColor = System.Drawing.Color.Red
        Me.lblAvvertimento.Name = "lblAvvertimento"
        Me.lblAvvertimento.TextDetached = True
        Me.lblAvvertimento.VisualStyleBaseStyle = C1.Win.C1Input.VisualStyle.Office2007Blue
        '
        'btnRegistryRemove
        '
        resources.ApplyResources(Me.btnRegistryRemove, "btnRegistryRemove")
        Me.btnRegistryRemove.Name = "btnRegistryRemove"
        Me.btnRegistryRemove.UseVisualStyleBackColor = True
        Me.btnRegistryRemove.VisualStyleBaseStyle = C1.Win.C1Input.VisualStyle.Office2007Blue
        '
        'btnRegistryAdd
        '
        resources.ApplyResources(Me.btnRegistryAdd, "btnRegistryAdd")
        Me.btnRegistryAdd.Name = "btnRegistryAdd"
        Me.btnRegistryAdd.UseVisualStyleBackColor = True
        Me.btnRegistryAdd.VisualStyleBaseStyle = C1.Win.C1Input.VisualStyle.Office2007Blue
        '
        'btnServiceFilePath
        '
        Me.VisionIl16.SetImageKey(Me.btnServiceFilePath, resources.GetString("btnServiceFilePath.ImageKey"))
        resources.ApplyResources(Me.btnServiceFilePath, "btnServiceFilePath")
        Me.btnServiceFilePath.Name = "btnServiceFilePath"
        Me.btnServiceFilePath.UseVisualStyleBackColor = True
        Me.btnServiceFilePath.VisualStyleBaseStyle = C1.Win.C1Input.VisualStyle.Office2007Blue
        '
        'lblServiceFilePath
        '
        Me.lblServiceFilePath.BackColor = System.Drawing.Color.White
        Me.lblServiceFilePath.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.lblServiceFilePath, "lblServiceFilePath")
        Me.lblServiceFilePath.Name = "lblServiceFilePath"
        '
        'lblServiceFilePathLbl
        '
        resources.ApplyResources(Me.lblServiceFilePathLbl, "lblServiceFilePathLbl")
        Me.lblServiceFilePathLbl.Name = "lblServiceFilePathLbl"
        '
        'btnServiceStop
        '
        resources.ApplyResources(Me.btnServiceStop, "btnServiceStop")
        Me.btnServiceStop.Name = "btnServiceStop"
        Me.btnServiceStop.UseVisualStyleBackColor = True
        Me.btnServiceStop.VisualStyleBaseStyle = C1.Win.C1Input.VisualStyle.Office2007Blue
        '
        'btnServiceStart
        '
        resources.ApplyResources(Me.btnServiceStart, "btnServiceStart")
        Me.btnServiceStart.Name = "btnServiceStart"
        Me.btnServiceStart.UseVisualStyleBackColor = True
        Me.btnServiceStart.VisualStyleBaseStyle = C1.Win.C1Input.VisualStyle.Office2007Blue
        '
        'btnDisinstalla
        '
        resources.ApplyResources(Me.btnDisinstalla, "btnDisinstalla")
        Me.btnDisinstalla.Name = "btnDisinstalla"
        Me.btnDisinstalla.UseVisualStyleBackColor = True
        Me.btnDisinstalla.VisualStyleBaseStyle = C1.Win.C1Input.VisualStyle.Office2007Blue
        '
        'btnInstalla
        '
        resources.ApplyResources(Me.btnInstalla, "btnInstalla")
        Me.btnInstalla.Name = "btnInstalla"
        Me.btnInstalla.UseVisualStyleBackColor = True
        Me.btnInstalla.VisualStyleBaseStyle = C1.Win.C1Input.VisualStyle.Office2007Blue
        '
        'lblStatoServizioLbl
        '
        resources.ApplyResources(Me.lblStatoServizioLbl, "lblStatoServizioLbl")
        Me.lblStatoServizioLbl.Name = "lblStatoServizioLbl"
        '
        'lblStatoServizio
        '
        Me.lblStatoServizio.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.lblStatoServizio, "lblStatoServizio")
        Me.lblStatoServizio.Name = "lblStatoServizio"
        '
        'lblStatoInstallazione
        '
        resources.ApplyResources(Me.lblStatoInstallazione, "lblStatoInstallazione")
        Me.lblStatoInstallazione.Name = "lblStatoInstallazione"
        '
        'lblIsInstalled
        '
        Me.lblIsInstalled.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.lblIsInstalled, "lblIsInstalled")
        Me.lblIsInstalled.Name = "lblIsInstalled"
        '
        'gbConnessione
        '
        Me.gbConnessione.Controls.Add(Me.btnConnetti)
        Me.gbConnessione.Controls.Add(Me.lblServer)
        Me.gbConnessione.Controls.Add(Me.btnDisconnetti)
        Me.gbConnessione.Controls.Add(Me.txtServer)
        resources.ApplyResources(Me.gbConnessione, "gbConnessione")
        Me.gbConnessione.Name = "gbConnessione"
        Me.gbConnessione.TabStop = False
        '
        'btnConnetti
        '
        resources.ApplyResources(Me.btnConnetti, "btnConnetti")
        Me.btnConnetti.Name = "btnConnetti"
        Me.btnConnetti.UseVisualStyleBackColor = True
        Me.btnConnetti.VisualStyleBaseStyle = C1.Win.C1Input.VisualStyle.Office2007Blue
        '
        'lblServer
        '
        resources.ApplyResources(Me.lblServer, "lblServer")
        Me.lblServer.Name = "lblServer"
        '
        'btnDisconnetti
        '
        resources.ApplyResources(Me.btnDisconnetti, "btnDisconnetti")
        Me.btnDisconnetti.Name = "btnDisconnetti"
        Me.btnDisconnetti.UseVisualStyleBackColor = True
        Me.btnDisconnetti.VisualStyleBaseStyle = C1.Win.C1Input.VisualStyle.Office2007Blue
        '
        'txtServer
        '
        resources.ApplyResources(Me.txtServer, "txtServer")
        Me.txtServer.Name = "txtServer"
        Me.txtServer.Pattern = "^((((25[0-5]|2[0-4][0-9]|1[0-9][0-9]|[1-9][0-9]|[0-9])\.){3}(25[0-5]|2[0-4][0" & _
            "-9]|1[0-9][0-9]|[1-9][0-9]|[0-9]))(:\d{1,5})?|(\\\\[a-zA-Z]\w*\\[a-zA-Z]\w*|[a-z" & _
            "A-Z]\w*)(:\d{1,5})?)$"
        Me.txtServer.RegExMsgType = Landador.RegularExpressions.RegExp.Patterns.UrlRegExp
        Me.txtServer.RegExType = Landador.RegularExpressions.RegExp.Patterns.UrlRegExp
        '
        'gbApplicazione
        '
        Me.gbApplicazione.Controls.Add(Me.lblStatoApplicazione)
        Me.gbApplicazione.Controls.Add(Me.btnAppLogOptions)
        Me.gbApplicazione.Controls.Add(Me.lblStatoApplicazioneLbl)
        Me.gbApplicazione.Controls.Add(Me.btnStopApplication)
        Me.gbApplicazione.Controls.Add(Me.btnStartApplication)
        resources.ApplyResources(Me.gbApplicazione, "gbApplicazione")
        Me.gbApplicazione.Name = "gbApplicazione"
        Me.gbApplicazione.TabStop = False
        '
        'lblStatoApplicazione
        '
        Me.lblStatoApplicazione.BackColor = System.Drawing.Color.White
        Me.lblStatoApplicazione.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.lblStatoApplicazione, "lblStatoApplicazione")
        Me.lblStatoApplicazione.Name = "lblStatoApplicazione"
        '
        'btnAppLogOptions
        '
        resources.ApplyResources(Me.btnAppLogOptions, "btnAppLogOptions")
        Me.btnAppLogOptions.Name = "btnAppLogOptions"
        Me.btnAppLogOptions.UseVisualStyleBackColor = True
        Me.btnAppLogOptions.VisualStyleBaseStyle = C1.Win.C1Input.VisualStyle.Office2007Blue
        '
        'lblStatoApplicazioneLbl
        '
        resources.ApplyResources(Me.lblStatoApplicazioneLbl, "lblStatoApplicazioneLbl")
        Me.lblStatoApplicazioneLbl.Name = "lblStatoApplicazioneLbl"
        '
        'btnStopApplication
        '
        resources.ApplyResources(Me.btnStopApplication, "btnStopApplication")
        Me.btnStopApplication.Name = "btnStopApplication"
        Me.btnStopApplication.UseVisualStyleBackColor = True
        Me.btnStopApplication.VisualStyleBaseStyle = C1.Win.C1Input.VisualStyle.Office2007Blue
        '
        'btnStartApplication
        '
        resources.ApplyResources(Me.btnStartApplication, "btnStartApplication")
        Me.btnStartApplication.Name = "btnStartApplication"
        Me.btnStartApplication.UseVisualStyleBackColor = True
        Me.btnStartApplication.VisualStyleBaseStyle = C1.Win.C1Input.VisualStyle.Office2007Blue
        '
        'gbOpzioni
        '
        Me.gbOpzioni.Controls.Add(Me.lblExitWithNoClient)
        Me.gbOpzioni.Controls.Add(Me.chkExitWithNoClient)
        Me.gbOpzioni.Controls.Add(Me.gbLingua)
        Me.gbOpzioni.Controls.Add(Me.chkStartAppOnStart)
        Me.gbOpzioni.Controls.Add(Me.btnInviaModifiche)
        Me.gbOpzioni.Controls.Add(Me.lblStartAppOnStart)
        Me.gbOpzioni.Controls.Add(Me.btnOpenProjectFile)
        Me.gbOpzioni.Controls.Add(Me.lblProjectFile)
        Me.gbOpzioni.Controls.Add(Me.lblProjectFileLbl)
        Me.gbOpzioni.Controls.Add(Me.lblStartChannelOnStart)
        Me.gbOpzioni.Controls.Add(Me.btnServiceLogOptions)
        Me.gbOpzioni.Controls.Add(Me.chkStartChannelOnStart)
        resources.ApplyResources(Me.gbOpzioni, "gbOpzioni")
        Me.gbOpzioni.Name = "gbOpzioni"
        Me.gbOpzioni.TabStop = False
        '
        'lblExitWithNoClient
        '
        resources.ApplyResources(Me.lblExitWithNoClient, "lblExitWithNoClient")
        Me.lblExitWithNoClient.Name = "lblExitWithNoClient"
        '
        'chkExitWithNoClient
        '
        resources.ApplyResources(Me.chkExitWithNoClient, "chkExitWithNoClient")
        Me.chkExitWithNoClient.Name = "chkExitWithNoClient"
        Me.chkExitWithNoClient.UseVisualStyleBackColor = True
        '
        'gbLingua
        '
        Me.gbLingua.Controls.Add(Me.rbItaliano)
        Me.gbLingua.Controls.Add(Me.rbInglese)
        resources.ApplyResources(Me.gbLingua, "gbLingua")
        Me.gbLingua.Name = "gbLingua"
        Me.gbLingua.TabStop = False
        '
        'rbItaliano
        '
        resources.ApplyResources(Me.rbItaliano, "rbItaliano")
        Me.rbItaliano.Name = "rbItaliano"
        Me.rbItaliano.TabStop = True
        Me.rbItaliano.UseVisualStyleBackColor = True
        '
        'rbInglese
        '
        resources.ApplyResources(Me.rbInglese, "rbInglese")
        Me.rbInglese.Name = "rbInglese"
        Me.rbInglese.TabStop = True
        Me.rbInglese.UseVisualStyleBackColor = True
        '
        'chkStartAppOnStart
        '
        resources.ApplyResources(Me.chkStartAppOnStart, "chkStartAppOnStart")
        Me.chkStartAppOnStart.Name = "chkStartAppOnStart"
        Me.chkStartAppOnStart.UseVisualStyleBackColor = True
        '
        'btnInviaModifiche
        '
        resources.ApplyResources(Me.btnInviaModifiche, "btnInviaModifiche")
        Me.btnInviaModifiche.Name = "btnInviaModifiche"
        Me.btnInviaModifiche.UseVisualStyleBackColor = True
        Me.btnInviaModifiche.VisualStyleBaseStyle = C1.Win.C1Input.VisualStyle.Office2007Blue
        '
        'lblStartAppOnStart
        '
        resources.ApplyResources(Me.lblStartAppOnStart, "lblStartAppOnStart")
        Me.lblStartAppOnStart.Name = "lblStartAppOnStart"
        '
        'btnOpenProjectFile
        '
        Me.VisionIl16.SetImageKey(Me.btnOpenProjectFile, resources.GetString("btnOpenProjectFile.ImageKey"))
        resources.ApplyResources(Me.btnOpenProjectFile, "btnOpenProjectFile")
        Me.btnOpenProjectFile.Name = "btnOpenProjectFile"
        Me.btnOpenProjectFile.UseVisualStyleBackColor = True
        Me.btnOpenProjectFile.VisualStyleBaseStyle = C1.Win.C1Input.VisualStyle.Office2007Blue
        '
        'lblProjectFile
        '
        Me.lblProjectFile.BackColor = System.Drawing.Color.White
        Me.lblProjectFile.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.lblProjectFile, "lblProjectFile")
        Me.lblProjectFile.Name = "lblProjectFile"
        '
        'lblProjectFileLbl
        '
        resources.ApplyResources(Me.lblProjectFileLbl, "lblProjectFileLbl")
        Me.lblProjectFileLbl.Name = "lblProjectFileLbl"
        '
        'lblStartChannelOnStart
        '
        resources.ApplyResources(Me.lblStartChannelOnStart, "lblStartChannelOnStart")
        Me.lblStartChannelOnStart.Name = "lblStartChannelOnStart"
        '
        'btnServiceLogOptions
        '
        resources.ApplyResources(Me.btnServiceLogOptions, "btnServiceLogOptions")
        Me.btnServiceLogOptions.Name = "btnServiceLogOptions"
        Me.btnServiceLogOptions.UseVisualStyleBackColor = True
        Me.btnServiceLogOptions.VisualStyleBaseStyle = C1.Win.C1Input.VisualStyle.Office2007Blue
        '
        'chkStartChannelOnStart
        '
        resources.ApplyResources(Me.chkStartChannelOnStart, "chkStartChannelOnStart")
        Me.chkStartChannelOnStart.Name = "chkStartChannelOnStart"
        Me.chkStartChannelOnStart.UseVisualStyleBackColor = True
        '
        'Timer1Secondo
        '
        Me.Timer1Secondo.Enabled = True
        Me.Timer1Secondo.Interval = 1000
        '
        'CultureManager1
        '
        Me.CultureManager1.ManagedControl = Me
        '
        'mnuStrip
        '
        Me.mnuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.msFile, Me.msStrumenti, Me.msAiuto})
        resources.ApplyResources(Me.mnuStrip, "mnuStrip")
        Me.mnuStrip.Name = "mnuStrip"
        '
        'msFile
        '
        Me.msFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.msFileEsci})
        Me.msFile.Name = "msFile"
        resources.ApplyResources(Me.msFile, "msFile")
        '
        'msFileEsci
        '
        resources.ApplyResources(Me.msFileEsci, "msFileEsci")
        Me.VisionIl16.SetImageKeyTSI(Me.msFileEsci, resources.GetString("msFileEsci.ImageKeyTSI"))
        Me.msFileEsci.Name = "msFileEsci"
        '
        'msStrumenti
        '
        Me.msStrumenti.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.msStrumentiOpzioni, Me.msStrumentiSep1, Me.msStrumentiItaliano, Me.msStrumentiInglese})
        Me.msStrumenti.Name = "msStrumenti"
        resources.ApplyResources(Me.msStrumenti, "msStrumenti")
        '
        'msStrumentiOpzioni
        '
        resources.ApplyResources(Me.msStrumentiOpzioni, "msStrumentiOpzioni")
        Me.VisionIl16.SetImageKeyTSI(Me.msStrumentiOpzioni, resources.GetString("msStrumentiOpzioni.ImageKeyTSI"))
        Me.msStrumentiOpzioni.Name = "msStrumentiOpzioni"
        '
        'msStrumentiSep1
        '
        Me.msStrumentiSep1.Name = "msStrumentiSep1"
        resources.ApplyResources(Me.msStrumentiSep1, "msStrumentiSep1")
        '
        'msStrumentiItaliano
        '
        resources.ApplyResources(Me.msStrumentiItaliano, "msStrumentiItaliano")
        Me.VisionIl16.SetImageKeyTSI(Me.msStrumentiItaliano, resources.GetString("msStrumentiItaliano.ImageKeyTSI"))
        Me.msStrumentiItaliano.Name = "msStrumentiItaliano"
        '
        'msStrumentiInglese
        '
        resources.ApplyResources(Me.msStrumentiInglese, "msStrumentiInglese")
        Me.VisionIl16.SetImageKeyTSI(Me.msStrumentiInglese, resources.GetString("msStrumentiInglese.ImageKeyTSI"))
        Me.msStrumentiInglese.Name = "msStrumentiInglese"
        '
        'msAiuto
        '
        Me.msAiuto.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.msAiutoAbout})
        Me.msAiuto.Name = "msAiuto"
        resources.ApplyResources(Me.msAiuto, "msAiuto")
        '
        'msAiutoAbout
        '
        resources.ApplyResources(Me.msAiutoAbout, "msAiutoAbout")
        Me.VisionIl16.SetImageKeyTSI(Me.msAiutoAbout, resources.GetString("msAiutoAbout.ImageKeyTSI"))
        Me.msAiutoAbout.Name = "msAiutoAbout"
        '
        'ss
        '
        Me.ss.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.slSimulation, Me.slData, Me.slOra})
        resources.ApplyResources(Me.ss, "ss")
        Me.ss.Name = "ss"
        Me.ss.RenderMode = System.Windows.Forms.ToolStripRenderMode.ManagerRenderMode
        '
        'slSimulation
        '
        resources.ApplyResources(Me.slSimulation, "slSimulation")
        Me.slSimulation.ForeColor = System.Drawing.Color.Red
        Me.slSimulation.Name = "slSimulation"
        Me.slSimulation.Spring = True
        '
        'slData
        '
        resources.ApplyResources(Me.slData, "slData")
        Me.slData.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.slData.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
        Me.slData.Margin = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.slData.Name = "slData"
        '
        'slOra
        '
        resources.ApplyResources(Me.slOra, "slOra")
        Me.slOra.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.slOra.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
        Me.slOra.Margin = New System.Windows.Forms.Padding(0, 3, 10, 0)
        Me.slOra.Name = "slOra"
        '
        'TabControl
        '
        Me.TabControl.Bevel = True
        Me.TabControl.Controls.Add(Me.tpInstall)
        Me.TabControl.Controls.Add(Me.tpConnect)
        Me.TabControl.Controls.Add(Me.tpLogApp)
        Me.TabControl.Controls.Add(Me.tpLogSrv)
        resources.ApplyResources(Me.TabControl, "TabControl")
        Me.VisionIl16.SetImageList(Me.TabControl, CType(resources.GetObject("TabControl.ImageList"), Boolean))
        Me.TabControl.Name = "TabControl"
        Me.TabControl.SelectedIndex = 0
        Me.TabControl.SizeMode = System.Windows.Forms.TabSizeMode.Fixed
        '
        'tpInstall
        '
        Me.tpInstall.Controls.Add(Me.pbWarning)
        Me.tpInstall.Controls.Add(Me.lblServiceFilePathLbl)
        Me.tpInstall.Controls.Add(Me.lblAvvertimento)
        Me.tpInstall.Controls.Add(Me.lblIsInstalled)
        Me.tpInstall.Controls.Add(Me.btnRegistryRemove)
        Me.tpInstall.Controls.Add(Me.lblStatoInstallazione)
        Me.tpInstall.Controls.Add(Me.btnRegistryAdd)
        Me.tpInstall.Controls.Add(Me.lblStatoServizio)
        Me.tpInstall.Controls.Add(Me.btnServiceFilePath)
        Me.tpInstall.Controls.Add(Me.lblStatoServizioLbl)
        Me.tpInstall.Controls.Add(Me.lblServiceFilePath)
        Me.tpInstall.Controls.Add(Me.btnInstalla)
        Me.tpInstall.Controls.Add(Me.btnDisinstalla)
        Me.tpInstall.Controls.Add(Me.btnServiceStop)
        Me.tpInstall.Controls.Add(Me.btnServiceStart)
        resources.ApplyResources(Me.tpInstall, "tpInstall")
        Me.tpInstall.Name = "tpInstall"
        '
        'tpConnect
        '
        Me.tpConnect.Controls.Add(Me.gbConnessione)
        Me.tpConnect.Controls.Add(Me.gbApplicazione)
        Me.tpConnect.Controls.Add(Me.gbOpzioni)
        resources.ApplyResources(Me.tpConnect, "tpConnect")
        Me.tpConnect.Name = "tpConnect"
        '
        'tpLogApp
        '
        Me.tpLogApp.Controls.Add(Me.LogApp)
        resources.ApplyResources(Me.tpLogApp, "tpLogApp")
        Me.tpLogApp.Name = "tpLogApp"
        '
        'tpLogSrv
        '
        Me.tpLogSrv.Controls.Add(Me.LogServizio)
        resources.ApplyResources(Me.tpLogSrv, "tpLogSrv")
        Me.tpLogSrv.Name = "tpLogSrv"
        '
        'frmMain
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.TabControl)
        Me.Controls.Add(Me.ss)
        Me.Controls.Add(Me.mnuStrip)
        Me.Name = "frmMain"
        Me.cmsLogService.ResumeLayout(False)
        Me.cmsLogApp.ResumeLayout(False)
        CType(Me.pbWarning, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lblAvvertimento, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbConnessione.ResumeLayout(False)
        Me.gbConnessione.PerformLayout()
        Me.gbApplicazione.ResumeLayout(False)
        Me.gbOpzioni.ResumeLayout(False)
        Me.gbLingua.ResumeLayout(False)
        Me.gbLingua.PerformLayout()
        Me.mnuStrip.ResumeLayout(False)
        Me.mnuStrip.PerformLayout()
        Me.ss.ResumeLayout(False)
        Me.ss.PerformLayout()
        Me.TabControl.ResumeLayout(False)
        Me.tpInstall.ResumeLayout(False)
        Me.tpConnect.ResumeLayout(False)
        Me.tpLogApp.ResumeLayout(False)
        Me.tpLogSrv.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Timer1Secondo As System.Windows.Forms.Timer
    Friend WithEvents LogServizio As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader5 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader6 As System.Windows.Forms.ColumnHeader
    Friend WithEvents VisionIl16 As Landador.Controlli.VisionIlSmall
    Friend WithEvents LogApp As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents lblStatoServizioLbl As System.Windows.Forms.Label
    Friend WithEvents lblStatoServizio As System.Windows.Forms.Label
    Friend WithEvents lblStatoInstallazione As System.Windows.Forms.Label
    Friend WithEvents lblIsInstalled As System.Windows.Forms.Label
    Friend WithEvents gbApplicazione As System.Windows.Forms.GroupBox
    Friend WithEvents lblStatoApplicazione As System.Windows.Forms.Label
    Friend WithEvents btnAppLogOptions As C1.Win.C1Input.C1Button
    Friend WithEvents lblStatoApplicazioneLbl As System.Windows.Forms.Label
    Friend WithEvents btnStopApplication As C1.Win.C1Input.C1Button
    Friend WithEvents btnStartApplication As C1.Win.C1Input.C1Button
    Friend WithEvents gbOpzioni As System.Windows.Forms.GroupBox
    Friend WithEvents chkStartAppOnStart As System.Windows.Forms.CheckBox
    Friend WithEvents btnInviaModifiche As C1.Win.C1Input.C1Button
    Friend WithEvents lblStartAppOnStart As System.Windows.Forms.Label
    Friend WithEvents btnOpenProjectFile As C1.Win.C1Input.C1Button
    Friend WithEvents lblProjectFile As System.Windows.Forms.Label
    Friend WithEvents lblProjectFileLbl As System.Windows.Forms.Label
    Friend WithEvents lblStartChannelOnStart As System.Windows.Forms.Label
    Friend WithEvents btnServiceLogOptions As C1.Win.C1Input.C1Button
    Friend WithEvents chkStartChannelOnStart As System.Windows.Forms.CheckBox
    Friend WithEvents btnDisconnetti As C1.Win.C1Input.C1Button
    Friend WithEvents btnConnetti As C1.Win.C1Input.C1Button
    Friend WithEvents btnInstalla As C1.Win.C1Input.C1Button
    Friend WithEvents btnServiceStop As C1.Win.C1Input.C1Button
    Friend WithEvents btnServiceStart As C1.Win.C1Input.C1Button
    Friend WithEvents btnDisinstalla As C1.Win.C1Input.C1Button
    Friend WithEvents txtServer As Landador.Controlli.RegExTextBox
    Friend WithEvents lblServer As System.Windows.Forms.Label
    Friend WithEvents gbConnessione As System.Windows.Forms.GroupBox
    Friend WithEvents btnServiceFilePath As C1.Win.C1Input.C1Button
    Friend WithEvents lblServiceFilePath As System.Windows.Forms.Label
    Friend WithEvents lblServiceFilePathLbl As System.Windows.Forms.Label
    Friend WithEvents CultureManager1 As Landador.Utils.CultureManager
    Friend WithEvents lblExitWithNoClient As System.Windows.Forms.Label
    Friend WithEvents rbInglese As System.Windows.Forms.RadioButton
    Friend WithEvents rbItaliano As System.Windows.Forms.RadioButton
    Friend WithEvents btnRegistryRemove As C1.Win.C1Input.C1Button
    Friend WithEvents btnRegistryAdd As C1.Win.C1Input.C1Button
    Friend WithEvents chkExitWithNoClient As System.Windows.Forms.CheckBox
    Friend WithEvents gbLingua As System.Windows.Forms.GroupBox
    Friend WithEvents lblAvvertimento As C1.Win.C1Input.C1Label
    Friend WithEvents pbWarning As System.Windows.Forms.PictureBox
    Friend WithEvents mnuStrip As System.Windows.Forms.MenuStrip
    Friend WithEvents msFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msFileEsci As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msStrumenti As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msStrumentiOpzioni As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msStrumentiSep1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents msStrumentiItaliano As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msStrumentiInglese As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msAiuto As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msAiutoAbout As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ss As System.Windows.Forms.StatusStrip
    Friend WithEvents slSimulation As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents slData As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents slOra As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents cmsLogApp As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents msAppCancella As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msAppSep1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents msAppAutoscroll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmsLogService As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents msServiceCancella As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msServiceSep1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents msServiceAutoscroll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TabControl As Landador.Controlli.TabControlEx
    Friend WithEvents tpInstall As System.Windows.Forms.TabPage
    Friend WithEvents tpConnect As System.Windows.Forms.TabPage
    Friend WithEvents tpLogApp As System.Windows.Forms.TabPage
    Friend WithEvents tpLogSrv As System.Windows.Forms.TabPage

End Class
