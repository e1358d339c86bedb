Imports System.IO

Namespace McLog

    ''' <summary>
    ''' Log di un programma: ogni riga (ora, tipologia, testo) viene mostrata nella ListView collegata,
    ''' accodata al file del log se le impostazioni lo chiedono, e notificata con l'evento LogWritten
    ''' (il servizio lo usa per inoltrare le righe ai client). Può essere chiamato da qualsiasi thread:
    ''' le righe arrivano alla ListView sul thread dell'interfaccia.
    ''' </summary>
    Public Class Log
        Implements IDisposable

#Region "Variabili Private"
        Private ReadOnly mNome As String
        Private mImpostazioni As New ImpostazioniLog
        Private mAutoscroll As Boolean = True
        Private mListView As ListView
        Private mFilePath As String
        ''' <summary>Righe scritte e non ancora nella ListView (al più MaxRighe).</summary>
        Private ReadOnly mInAttesa As New Queue(Of ListViewItem)
        ''' <summary>
        ''' Porta nella ListView, sul thread dell'interfaccia, le righe scritte dagli altri thread: un
        ''' gruppo per scatto, perché Mono ridispone tutte le righe a ogni modifica della ListView.
        ''' </summary>
        Private WithEvents mTimerMostra As System.Windows.Forms.Timer
        Private Const IntervalloMostraMs As Integer = 250
        Private ReadOnly mLock As New Object
        Private ReadOnly mFileLock As New Object
        Private mDisposed As Boolean
#End Region

#Region "Eventi"
        ''' <summary>
        ''' Sollevato per ogni riga scritta (non per quelle scartate dalle impostazioni), sul thread
        ''' che ha chiamato Write.
        ''' </summary>
        Public Event LogWritten(ByVal testo As String, ByVal tipo As TipoLog)
#End Region

#Region "Costruttori"
        ''' <summary>
        ''' Crea il log.
        ''' </summary>
        ''' <param name="nome">Nome del log: titolo della finestra delle impostazioni e nome del file.</param>
        ''' <param name="scriviSuFile">Valore iniziale di Impostazioni.ScriviSuFile.</param>
        Public Sub New(ByVal nome As String, ByVal scriviSuFile As Boolean)
            If String.IsNullOrEmpty(nome) Then nome = "Log"
            mNome = nome
            mImpostazioni.ScriviSuFile = scriviSuFile
            mFilePath = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), nome & ".log")
        End Sub
#End Region

#Region "Proprietà"
        ''' <summary>
        ''' Impostazioni in uso. Nothing riporta le impostazioni predefinite.
        ''' </summary>
        Public Property Impostazioni() As ImpostazioniLog
            Get
                Return mImpostazioni
            End Get
            Set(ByVal value As ImpostazioniLog)
                If value Is Nothing Then value = New ImpostazioniLog
                mImpostazioni = value
            End Set
        End Property

        ''' <summary>
        ''' Se impostato, la ListView scorre fino all'ultima riga scritta.
        ''' </summary>
        Public Property Autoscroll() As Boolean
            Get
                Return mAutoscroll
            End Get
            Set(ByVal value As Boolean)
                mAutoscroll = value
            End Set
        End Property

        ''' <summary>
        ''' ListView in cui compaiono le righe (colonne: ora, tipo, testo). Al collegamento riceve le
        ''' righe scritte fino a quel momento; se non ha colonne vengono create.
        ''' </summary>
        Public Property ListView() As ListView
            Get
                Return mListView
            End Get
            Set(ByVal value As ListView)
                SyncLock mLock
                    mListView = value
                End SyncLock
                If value Is Nothing Then Return
                If value.Columns.Count = 0 Then
                    value.View = View.Details
                    value.Columns.Add("Ora", 130)
                    value.Columns.Add("Tipo", 80)
                    value.Columns.Add("Messaggio", 500)
                End If
                If mTimerMostra Is Nothing Then
                    mTimerMostra = New System.Windows.Forms.Timer With {.Interval = IntervalloMostraMs}
                    mTimerMostra.Start()
                End If
                AggiungiRighe(value)
            End Set
        End Property

        ''' <summary>
        ''' File a cui vengono accodate le righe quando Impostazioni.ScriviSuFile è impostato.
        ''' </summary>
        Public Property FilePath() As String
            Get
                Return mFilePath
            End Get
            Set(ByVal value As String)
                mFilePath = value
            End Set
        End Property
#End Region

#Region "Scrittura"
        Public Sub WriteInfo(ByVal testo As String)
            Write(testo, TipoLog.Info)
        End Sub

        Public Sub WriteError(ByVal testo As String)
            Write(testo, TipoLog.Error)
        End Sub

        Public Sub WriteTrace(ByVal testo As String)
            Write(testo, TipoLog.Trace)
        End Sub

        Public Sub WriteException(ByVal testo As String)
            Write(testo, TipoLog.Exception)
        End Sub

        ''' <summary>
        ''' Scrive una riga, se le impostazioni abilitano la sua tipologia.
        ''' </summary>
        Public Sub Write(ByVal testo As String, ByVal tipo As TipoLog)
            If mDisposed Then Return
            Dim imp As ImpostazioniLog = mImpostazioni
            If Not imp.IsAbilitato(tipo) Then Return
            If testo Is Nothing Then testo = String.Empty
            Dim ora As DateTime = DateTime.Now

            If imp.ScriviSuFile Then ScriviFile(ora, testo, tipo)

            Dim riga As ListViewItem = CreaRiga(ora, testo, tipo)
            Dim lv As ListView
            SyncLock mLock
                mInAttesa.Enqueue(riga)
                While imp.MaxRighe > 0 AndAlso mInAttesa.Count > imp.MaxRighe
                    mInAttesa.Dequeue()
                End While
                lv = mListView
            End SyncLock
            ' Dal thread dell'interfaccia, se la lista ha già l'handle, la riga compare subito; altrimenti al prossimo scatto.
            If lv IsNot Nothing AndAlso lv.IsHandleCreated AndAlso Not lv.InvokeRequired Then AggiungiRighe(lv)

            RaiseEvent LogWritten(testo, tipo)
        End Sub
#End Region

#Region "Impostazioni"
        ''' <summary>
        ''' Mostra la finestra che modifica le Impostazioni; con OK le nuove impostazioni sostituiscono
        ''' quelle in uso. Ogni flag abilita nella finestra l'opzione corrispondente.
        ''' </summary>
        ''' <param name="icona">Icona della finestra (Nothing: nessuna).</param>
        ''' <param name="owner">Finestra proprietaria (un IWin32Window) o Nothing.</param>
        Public Function ShowSettingForm(ByVal icona As Icon, Optional ByVal owner As Object = Nothing,
                                        Optional ByVal abilitaInfo As Boolean = True,
                                        Optional ByVal abilitaErrori As Boolean = True,
                                        Optional ByVal abilitaTrace As Boolean = True,
                                        Optional ByVal abilitaEccezioni As Boolean = True,
                                        Optional ByVal abilitaMaxRighe As Boolean = True,
                                        Optional ByVal abilitaFile As Boolean = True) As DialogResult
            Using frm As New frmImpostazioniLog(mNome, mImpostazioni.Clone(), abilitaInfo, abilitaErrori,
                                                abilitaTrace, abilitaEccezioni, abilitaMaxRighe, abilitaFile)
                If icona IsNot Nothing Then frm.Icon = icona Else frm.ShowIcon = False
                Dim proprietario As IWin32Window = TryCast(owner, IWin32Window)
                Dim esito As DialogResult
                If proprietario IsNot Nothing Then esito = frm.ShowDialog(proprietario) Else esito = frm.ShowDialog()
                If esito = DialogResult.OK Then Me.Impostazioni = frm.Impostazioni
                Return esito
            End Using
        End Function
#End Region

#Region "Funzioni private"
        Private Shared Function CreaRiga(ByVal ora As DateTime, ByVal testo As String, ByVal tipo As TipoLog) As ListViewItem
            Dim riga As New ListViewItem(ora.ToString("G"))
            riga.SubItems.Add(tipo.ToString())
            riga.SubItems.Add(testo)
            Select Case tipo
                Case TipoLog.Error : riga.ForeColor = Color.Red
                Case TipoLog.Exception : riga.ForeColor = Color.DarkRed
                Case TipoLog.Trace : riga.ForeColor = Color.DimGray
            End Select
            Return riga
        End Function

        Private Sub mTimerMostra_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles mTimerMostra.Tick
            Dim lv As ListView = mListView
            If lv IsNot Nothing Then AggiungiRighe(lv)
        End Sub

        ''' <summary>
        ''' Aggiunge le righe in attesa in un colpo solo; le righe oltre MaxRighe escono tutte insieme.
        ''' Il lock non è tenuto mentre si tocca la ListView.
        ''' </summary>
        Private Sub AggiungiRighe(ByVal lv As ListView)
            Dim righe As ListViewItem()
            SyncLock mLock
                righe = mInAttesa.ToArray()
                mInAttesa.Clear()
            End SyncLock
            If lv.IsDisposed OrElse righe.Length = 0 Then Return
            Dim max As Integer = mImpostazioni.MaxRighe
            lv.BeginUpdate()
            Try
                If max > 0 AndAlso lv.Items.Count + righe.Length > max Then
                    Dim tenute As New List(Of ListViewItem)(lv.Items.Cast(Of ListViewItem)())
                    tenute.AddRange(righe)
                    righe = tenute.GetRange(tenute.Count - max, max).ToArray()
                    lv.Items.Clear()
                End If
                lv.Items.AddRange(righe)
                If mAutoscroll AndAlso lv.Items.Count > 0 AndAlso lv.IsHandleCreated Then
                    lv.Items(lv.Items.Count - 1).EnsureVisible()
                End If
            Finally
                lv.EndUpdate()
            End Try
        End Sub

        Private Sub ScriviFile(ByVal ora As DateTime, ByVal testo As String, ByVal tipo As TipoLog)
            SyncLock mFileLock
                Try
                    Dim cartella As String = Path.GetDirectoryName(mFilePath)
                    If Not String.IsNullOrEmpty(cartella) AndAlso Not Directory.Exists(cartella) Then Directory.CreateDirectory(cartella)
                    File.AppendAllText(mFilePath, String.Format("{0:yyyy-MM-dd HH:mm:ss.fff}{1}{2}{1}{3}{4}",
                                                                ora, ControlChars.Tab, tipo, testo, Environment.NewLine))
                Catch ex As Exception
                    ' Un file non scrivibile non deve far fallire chi scrive nel log.
                    Debug.WriteLine(ex.Message)
                End Try
            End SyncLock
        End Sub
#End Region

#Region "IDisposable"
        ''' <summary>
        ''' Scollega la ListView; le scritture successive vengono ignorate.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            mDisposed = True
            If mTimerMostra IsNot Nothing Then mTimerMostra.Dispose()
            SyncLock mLock
                mListView = Nothing
                mInAttesa.Clear()
            End SyncLock
        End Sub
#End Region

    End Class

End Namespace
