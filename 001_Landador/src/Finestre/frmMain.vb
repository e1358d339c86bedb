' Declares the designer-generated part of the main window. On the left, a panel holds a tree view
' and a splitter; on the right, a tab control has variables, log and status pages, alongside a
' tray icon, a File menu with recent projects, and a one-second timer. It also keeps form-level
' state: the current file name, a clipboard list, the variable list, a saved window rectangle and
' window state, and the CSV import/export format. Field initializers run before the constructor
' body, so the objects created with New exist before InitializeComponent builds the controls.
Option Explicit On 

Imports Landador.Utility
Imports Landador.Utility.Strumenti
Imports Landador.Utility.c_Riservato
Imports Landador.Utility.c_StringheNote
Imports Landador.Background
Imports Landador.Controlli
Imports Landador.Driver
Imports Landador.Utils
Imports Landador.RemoteProxy
Imports System.IO

Namespace Finestre
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form

    Private components As System.ComponentModel.IContainer
    Friend WithEvents pnlSX As System.Windows.Forms.Panel
    Friend WithEvents TV As System.Windows.Forms.TreeView
    Friend WithEvents Splitter As System.Windows.Forms.Splitter
    Friend WithEvents Timer1Secondo As System.Windows.Forms.Timer
    Friend WithEvents TabControl As System.Windows.Forms.TabControl
    Friend WithEvents tpVariabili As System.Windows.Forms.TabPage
    Friend WithEvents tpLog As System.Windows.Forms.TabPage
    Friend WithEvents NI As System.Windows.Forms.NotifyIcon
    ''' <summary>
    ''' The log list is shown with three columns, ColumnHeader1 to ColumnHeader3.
    ''' </summary>
    Friend WithEvents LogOutput As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents mnuStrip As System.Windows.Forms.MenuStrip
    Friend WithEvents msFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msFileNuovo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msFileApri As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msFileSalva As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msFileSalvaConNome As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msFileSep1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents msFileProgettiRecenti As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msFileSep2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents msFileImporta As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents msStrumentiConfigServer As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tpStato As System.Windows.Forms.TabPage

    ''' <summary>
    ''' A Windows Forms Timer interval is in milliseconds, so as an interval this value is five
    ''' seconds.
    ''' </summary>
    Private Const IntervalTimerChiusura As Integer = 5000
    Private Const MAX_FILE_RECENTI As Integer = 9

    ''' <summary>
    ''' Sentinel text for a project that has no file name yet.
    ''' </summary>
    Private Const NO_NAME As String = "__NO_NAME__"
    Private mNomeFile As String = StringResolver.ResolveString(-1299197006)

    'ArrayList per memorizzare gli appunti...
    Private mAppunti As New ArrayList
    ''' <summary>
    ''' Because it is declared WithEvents and created here, the status object can raise handled
    ''' events as soon as the form is constructed.
    ''' </summary>
    Private WithEvents mStatusForm As New Landador.Background.Stato

    Private mForCitect As String = String.Empty
    Private mClicks As Integer

    Private mImgVariableMap As New Hashtable

    Private mVariabili As List(Of Variabile) = New List(Of Variabile)

    'Evento usato per collegare la lista con il menu dei progetti recenti(cioè il menu e la listbox con i progetti recenti);
    Private mEventHandlerFileRecenti As New EventHandler(AddressOf msFileRecentiClick)

    '-- Grandezze per il resize del form.
    Private mLeft As Integer
    ''' <summary>
    ''' mLeft, mTop, mWidth and mHeight together hold one saved form rectangle, so they are
    ''' meant to be read and written as a set.
    ''' </summary>
    Private mTop As Integer
    Private mWidth As Integer
    Private mHeight As Integer

    '-- Indica se è stato iniziato il recupero dei dati salvati.
    Private mSettingsReaded As Boolean = False
    Private mStatoFinestra As System.Windows.Forms.FormWindowState = FormWindowState.Normal

    ''' <summary>
    ''' Uses the "description|pattern" format expected by the Filter property of file dialogs.
    ''' </summary>
    Private Const FilterCSV As String = "File CSV (*.csv)|*.csv"

    ''' <summary>
    ''' Eight fields joined by IMP_EXP_SEP; since it is Friend, importer and exporter must keep this
    ''' column order in step.
    ''' </summary>
    Friend Const IMP_EXP_INTESTAZIONE As String = "Name;RefreshTime;Tipo;Indirizzo;TipoDati;Bit;Attivo;Description"
    Friend Const IMP_EXP_SEP As String = ";"

    Private mIsColumnResizing As Boolean = False

    Private mUpdateVar As Boolean = False

    ''' <summary>
    ''' Created in code rather than by the designer, so it is not part of components.
    ''' </summary>
    Private WithEvents mTimerLicenza As New System.Windows.Forms.Timer

    Public Sub New()
        InitializeComponent()
    End Sub
End Class
End Namespace
