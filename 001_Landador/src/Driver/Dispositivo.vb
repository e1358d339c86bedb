Imports System.Timers
Imports System.Xml.Serialization
Imports System.ComponentModel
Imports Landador.Driver.Cosem
Imports System.Text
Imports Landador.Driver.CosemIC

Namespace Driver

Public Class Dispositivo
    Implements INotifyPropertyChanged
    Implements IParentObject

    'Costanti proprieta' con limiti massimi e minimi.
    Public Const RetryMin As Integer = 0
    ''' <summary>
    ''' Limits published for callers. The RetryOnLRCError, Timeout and WatchTime setters store any
    ''' value as given.
    ''' </summary>
    Public Const RetryMax As Integer = 8
    Public Const TimeoutMin As Integer = 0
    Public Const TimeoutMax As Integer = 32000
    Public Const WatchTimeMin As Integer = 1
    Public Const WatchTimeMax As Integer = 600

    Public Const PROP As String = "Property"

    'Proprieta' del dispositivo
    Private mName As String                             'Nome
    Private mIndirizzoIEC As String                     'Indirizzo utilizzato nelle comunicazioni IEC
    Private mPasswordLogin As String                    'Password da utilizzare per fare login
    Private mPasswordW5 As String                       'Password da utilizzare per fare login W5
    Private mStringaW5 As String = String.Empty         'Stringa di servizio W5
    Private mTimeFormat As String = My.Resources.TestiCommon.DefTimeFormat   'Formato per la visualizzazione delle ora
    Private mDateFormat As String = My.Resources.TestiCommon.DefDateFormat   'Formato per la visualizzazione delle data
    Private mDateTimeFormat As String = My.Resources.TestiCommon.DefDateTimeFormat 'Formato per la visualizzazione delle data/ora
    Private mRetryOnLRCError As Integer = 0             'Numero volte da reinviare la richiesta in caso di errore LRC
    Private mCurrentRetry As Integer = 0                'Conteggio attuale degli errori
    Private mDelayBetweenMessages As Integer = 0        'Gestire il ritardo da inserire fra l'invio di due messaggi successivi.
    Private mHdlcAddressSize As Integer = 1             'SizeOf LogicalAddress ridefinito nella XML Configuration. (1, 2, 4 byte)
    Private mHdlcLogicalAddress As Integer = 1          'Indirizzo logico del Server  
    Private mHdlcPhysicalAddress As Integer = 0         '(0 to 0x3FFF,(16383)  default=0)
    Private mHdlcClientAddress As Integer = 16          '(1 to 0x7f, default = 0x10)
    Private mReferencingType As ReferencingType = ReferencingType.SN    'Tipo di riferimento degli oggetti.
    Private mAuthenticationType As AuthenticationType = AuthenticationType.NO_SECURITY  'Tipo di autenticazione.
    Private mAuthenticationValue As String = My.Resources.TestiCommon.DefPassword 'Valore autenticazione.
    Private mDlmsConformance As Conformance             'Conformance dell'implementazione
    Private mTimeout As Integer = 1000                  'Timeout di risposta (in ms.)
    Private mWatchTime As Integer = 30                  'Tempo di aggiornamento delle variabili (in sec.)
    Private mReadout As Boolean                         'Indica lo stato readout
    Private mResponseOnSetMode As Boolean = True        'Flag per verificare che la richiesta dei set mode siano confermati a pronti
    Private mAttivo As Boolean                          'Indica lo stato attivo
    Private mDescription As String = String.Empty       'Descrizione libera
    Private mRefreshTime As Integer = 30                'Tempo su web
    Private mStartAt300 As Boolean = False              'Imposta la velocita' di start a 300
    Private mModeA As Boolean = False                   'Usa il protocollo Modalita' A
    Private mWaitReadout As Boolean = False             'Uso del readout per attendere il seriale pronto
    Private msSNInSend As Boolean = False               'Invia la stringa nulla dopo ogni messaggio
    Private mIsA1700 As Boolean = False

    'Parametri seriali
    Private mIecSerialParameters As New SerialParameters
    Private mDlmsSerialParameters As New SerialParameters

    Private mObjectList As New List(Of Landador.Driver.CosemIC.ObjectListElement) 'Oggetti disponibili
    Private mGenericProfileList As New List(Of Landador.Driver.CosemIC.ProfileGeneric) 'Lista delle code FIFO disponibili
    Private mSapAssignmentList As New List(Of CosemIC.AssignmentElement) 'Lista delle associazione fra client e pacchetti disponibili

    ' Protocollo di utilizzo
    Private mProtocolType As ProtocolType = ProtocolType.IEC   'Tipo di protocollo
    Private mStartWithIEC As Boolean = True             'Inizio la sessione rispettando il protocollo iec 1107

    Private mVariabili As New Variabili(Me)             'Variabili

    'Proprieta' dinamiche
    Private mOnline As Boolean                          'Stato di utilizzo del dispositivo
    Private mStatus As StatoEnum                        'Stato del dispositivo
    Private mConnessione As Connessione                 'Connessione del dispositivo

    'Variabili interne
    Private WithEvents mTmrPresenza As New System.Timers.Timer       'Temporizzatore di invio presenza
    Private WithEvents mTmrPresenzaVar As New System.Timers.Timer    'Temporizzatore di invio valore variabile presenza
    Private WithEvents tmrWait As New System.Timers.Timer            'Temporizzatore di attesa pronto al ciclo successivo

    Private tagList As New List(Of VarInternal)         'Lista delle tag interne
    Private tagAttivo As VarInternal                    'Tag interno richiesta di aggiornamento
    Private tagPresenza As VarInternal                  'Tag interno attivo
    Private tagValorePresenza As VarInternal            'Tag interno richiesta esportazione profilo
    Private tagProfileName As VarInternal               'Tag interno nome del profilo
    Private tagDateFrom As VarInternal                  'Tag interno inizio profilo
    Private tagDateTo As VarInternal                    'Tag interno fine profilo

    Private mFase As ProtocolStage = ProtocolStage.Start   'Fase corrente del dispositivo
    Private mIsWaiting As Boolean = False               'Il dispositivo e' in attesa del timer
    Private mPasswordW5Sended As Boolean                'Password W5 inviata

    'metodi NotifyPropertyChanged
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    Public Event VarChanged(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event ObjectListReaded(ByVal sender As Object, ByVal total As Integer, ByVal current As Integer)


    'PropertyChanged: notifica cambio proprieta'.
    Private Sub NotifyPropertyChanged(ByVal proprieta As String)
        Dim e As New System.ComponentModel.PropertyChangedEventArgs(proprieta)
        If Target Is Nothing Then
            RaiseEvent PropertyChanged(Me, e)
        ElseIf PropertyChangedEvent IsNot Nothing Then
            ' With a Target, handlers run later on its thread through BeginInvoke, and the caller
            ' does not wait for them.
            Me.Target.BeginInvoke(PropertyChangedEvent, New Object() {Me, e})
        End If
    End Sub

    'VarChanged: segnala l'avvenuto cambiamento delle variabili.
    Friend Sub RaiseVarChanged()
        Dim e As New System.EventArgs
        If Target Is Nothing Then
            RaiseEvent VarChanged(Me, e)
        ElseIf VarChangedEvent IsNot Nothing Then
            Me.Target.BeginInvoke(VarChangedEvent, New Object() {Me, e})
        End If
    End Sub

    'ObjectListReaded: segnala la lettura di una nuova objectlist
    Friend Sub RaiseObjectListReaded(ByVal current As Integer)
        If Target Is Nothing Then
            RaiseEvent ObjectListReaded(Me, mObjectList.Count, current)
        ElseIf ObjectListReadedEvent IsNot Nothing Then
            Me.Target.BeginInvoke(ObjectListReadedEvent, New Object() {Me, mObjectList.Count, current})
        End If
    End Sub

    'metodi di compatibilita'
    Public Event Changed As System.EventHandler
    Protected Sub OnChanged()
        Dim e As System.EventArgs = System.EventArgs.Empty
        If Target Is Nothing Then
            RaiseEvent Changed(Me, e)
        ElseIf ChangedEvent IsNot Nothing Then
            Me.Target.BeginInvoke(ChangedEvent, New Object() {Me, e})
        End If
    End Sub


    'Costruttore della classe.
    Public Sub New()
        'Imposta il contenuto delle tag interne
        tagAttivo = New VarInternal(My.Resources.TestiCommon.Attivo, String.Empty, True, False, Me)
        tagPresenza = New VarInternal(My.Resources.TestiCommon.PassWStato, String.Empty, True, True, Me)
        tagValorePresenza = New VarInternal(My.Resources.TestiCommon.PassWStatoValore, String.Empty, True, False, Me)
        ' The text of this tag is the logical name that BuildProfileRequest and
        ' ExportGenericProfile look up in GenericProfileList.
        tagProfileName = New VarInternal(My.Resources.TestiCommon.RefreshTime, String.Empty, True, My.Resources.TestiCommon.DefRefreshTime + ".000", Me)
        ' The default export range runs from yesterday 00:01 to today 00:00, which covers the
        ' whole previous day.
        Dim today As New DateTime(Now.Year, Now.Month, Now.Day)
        tagDateFrom = New VarInternal(My.Resources.TestiCommon.DateFrom, String.Empty, True, today.AddDays(-1).AddMinutes(1), Me)
        tagDateTo = New VarInternal(My.Resources.TestiCommon.DateTo, String.Empty, True, today, Me)
        'Aggiunge le tag interne alla collection
        tagList.Add(tagAttivo)
        tagList.Add(tagPresenza)
        tagList.Add(tagValorePresenza)
        tagList.Add(tagProfileName)
        tagList.Add(tagDateFrom)
        tagList.Add(tagDateTo)
        'Imposta i valori iniziali
        mOnline = True
        'Timer di Presenza on-line
        mTmrPresenza.AutoReset = False
        'Timer di Presenza Variabili on-line
        mTmrPresenzaVar.AutoReset = True
        ' Timer attesa ciclo successivo
        tmrWait.AutoReset = False
        'Imposta il dispositivo come disconnesso
        Status = StatoEnum.Disconnesso
    End Sub

    'Legge il contenuto del tag passato come parametro
    Public Function IsPresent(ByVal name As String) As Boolean
        Dim var As Variabile
        ' The first variable with a matching name wins.
        For Each var In Variabili
            If var.Name = name Then Return True
        Next
        Return False
    End Function

    'Restituisce il contenuto della variabile Name
    Public Function GetVariabile(ByVal name As String) As Variabile
        Dim var As Variabile
        For Each var In Variabili
            ' Returns the first match, or Nothing when no variable matches.
            If var.Name = name Then Return var
        Next
        Return Nothing
    End Function

    'Legge il contenuto del tag passato come parametro
    Public Function IsPresentAddress(ByVal address As String) As Boolean
        Dim var As Variabile
        For Each var In Variabili
            If var.Indirizzo = address Then Return True
        Next
        Return False
    End Function

    'Restituisce il contenuto della variabile Name
    Public Function GetVariabileAddress(ByVal address As String) As Variabile
        Dim var As Variabile
        For Each var In Variabili
            ' Returns the first match on address, or Nothing when no variable matches.
            If var.Indirizzo = address Then Return var
        Next
        Return Nothing
    End Function

    'Aggiorna i valori dei tag.
    Public Sub Refresh()
        Dim var As Variabile
        For Each var In Variabili
            var.Refresh()
        Next
    End Sub

    'Identificativo del dispositivo
    Public ReadOnly Property ItemID() As String Implements IParentObject.ItemID
        Get
            ' Empty while the device has no connection. For example, connection "C1" with device
            ' "M1" gives "C1.M1".
            If mConnessione Is Nothing Then Return String.Empty
            Return mConnessione.ItemID & "." & mName
        End Get
    End Property


    '--- Gestione dei timer ---
    'Timer presenza connessione aggiornamento stato variabili
    Private Sub TimerPresenzaVar(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles mTmrPresenzaVar.Elapsed
        ' If Target needs marshalling, the handler reposts itself to Target's thread and returns,
        ' so the loop below only runs there.
        If (Not Target Is Nothing) AndAlso Target.InvokeRequired Then
            Dim d As New System.Timers.ElapsedEventHandler(AddressOf TimerPresenzaVar)
            Target.BeginInvoke(d, New Object() {sender, e})
            Exit Sub
        End If
        For Each v As Variabile In Variabili
            If v.Status = StatoEnum.Errore Then
                v.Status = StatoEnum.Indefinito
            End If
        Next
    End Sub
    'Timer presenza connessione dispositivo
    Private Sub TimerPresenza(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles mTmrPresenza.Elapsed
        ' Same marshalling as TimerPresenzaVar; the phase and online flag are only changed on
        ' Target's thread.
        If (Not Target Is Nothing) AndAlso Target.InvokeRequired Then
            Dim d As New System.Timers.ElapsedEventHandler(AddressOf TimerPresenza)
            Target.BeginInvoke(d, New Object() {sender, e})
            Exit Sub
        End If
        ' After WatchTime seconds offline, the device goes back to the Start phase and is marked
        ' online so the next cycle begins again. mOnline is set directly, so no log line is
        ' written.
        mFase = ProtocolStage.Start
        mOnline = True
    End Sub

    'Timer attesa pronto al ciclo successivo
    Private Sub TmrWait_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles tmrWait.Elapsed
        StopWaiting()
    End Sub

    ''' <summary>
    ''' Uses the same lock as the IsWaiting setter, so starting and stopping a wait cannot
    ''' interleave.
    ''' </summary>
    Friend Sub StopWaiting()
        SyncLock Me
            tmrWait.Stop()
            Me.mIsWaiting = False
        End SyncLock
    End Sub

    'Descrizione del dispositivo
    Public Property Name() As String
        Get
            Return mName
        End Get
        Set(ByVal value As String)
            ' Tags are taken out of the connection before mName changes and added back after, so
            ' the connection only ever holds them under the current name.
            RemoveTags()
            mName = value
            AddTags()
            Me.NotifyPropertyChanged(My.Resources.TestiCommon.Name)
        End Set
    End Property
    Public Property IndirizzoIEC() As String
        Get
            Return mIndirizzoIEC
        End Get
        Set(ByVal value As String)
            mIndirizzoIEC = value
        End Set
    End Property
    Public Property PasswordLogin() As String
        Get
            Return mPasswordLogin
        End Get
        Set(ByVal value As String)
            mPasswordLogin = value
        End Set
    End Property
    Public Property PasswordW5() As String
        Get
            Return mPasswordW5
        End Get
        Set(ByVal value As String)
            mPasswordW5 = value
        End Set
    End Property
    <XmlIgnore()> _
    Public Property PasswordW5Sended() As Boolean
        Get
            ' With no W5 password configured this reports True, so callers treat the W5 step as
            ' already done. It is False only when a password exists and has not been sent.
            If Not mPasswordW5Sended AndAlso Not String.IsNullOrEmpty(mPasswordW5) Then
                Return False
            End If
            Return True
        End Get
        Set(ByVal value As Boolean)
            ' The flag can only change when a W5 password is set; otherwise the assignment is
            ' ignored.
            If Not String.IsNullOrEmpty(mPasswordW5) Then
                mPasswordW5Sended = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Kept in a Friend field with no public property, so XmlSerializer does not save it.
    ''' </summary>
    Friend Function GetStringaW5() As String
        Return mStringaW5
    End Function
    Friend Sub SetStringaW5(ByVal value As String)
        mStringaW5 = value
    End Sub
    Public Property TimeFormat() As String
        Get
            Return mTimeFormat
        End Get
        Set(ByVal value As String)
            mTimeFormat = value
        End Set
    End Property
    Public ReadOnly Property TimeFormatShort() As String
        Get
            ' Drops the last three characters, for example "HH:mm:ss" becomes "HH:mm". A format
            ' shorter than 3 characters makes Substring throw.
            Return mTimeFormat.Substring(0, mTimeFormat.Length - 3)
        End Get
    End Property
    Public Property DateFormat() As String
        Get
            Return mDateFormat
        End Get
        Set(ByVal value As String)
            mDateFormat = value
        End Set
    End Property
    Public Property DateTimeFormat() As String
        Get
            Return mDateTimeFormat
        End Get
        Set(ByVal value As String)
            mDateTimeFormat = value
        End Set
    End Property
    Public ReadOnly Property DateTimeFormatShort() As String
        Get
            ' Drops the last three characters, the same way as TimeFormatShort.
            Return mDateTimeFormat.Substring(0, mDateTimeFormat.Length - 3)
        End Get
    End Property
    Public Property RetryOnLRCError() As Integer
        Get
            Return mRetryOnLRCError
        End Get
        Set(ByVal value As Integer)
            mRetryOnLRCError = value
        End Set
    End Property
    ''' <summary>
    ''' Runtime counter, left out of the saved configuration.
    ''' </summary>
    <XmlIgnore()> _
    Public Property CurrentRetry() As Integer
        Get
            Return mCurrentRetry
        End Get
        Set(ByVal value As Integer)
            mCurrentRetry = value
        End Set
    End Property
    Public Property DelayBetweenMessages() As Integer
        Get
            Return mDelayBetweenMessages
        End Get
        Set(ByVal value As Integer)
            'Controlli sul ritardo tra i messaggi utilizzato nella logica di scambio Request/Reply
            If value < 0 Then value = 0
            If value > 500 Then value = 500
            mDelayBetweenMessages = value
        End Set
    End Property
    Public Property HdlcAddressSize() As Integer
        Get
            Return mHdlcAddressSize
        End Get
        Set(ByVal value As Integer)
            'Controlli sulla dimensione indirizzo
            If value = 1 OrElse value = 2 OrElse value = 4 Then
                mHdlcAddressSize = value
            End If
        End Set
    End Property
    Public Property HdlcClientAddress() As Integer
        Get
            Return mHdlcClientAddress
        End Get
        Set(ByVal value As Integer)
            'Controlli sulla dimensione indirizzo
            If value > 0 AndAlso value < &H7F Then
                mHdlcClientAddress = value
            End If
        End Set
    End Property
    Public Property HdlcPhysicalAddress() As Integer
        Get
            Return mHdlcPhysicalAddress
        End Get
        Set(ByVal value As Integer)
            'Controlli sulla dimensione indirizzo 
            If value >= 0 AndAlso value <= &H3FFF Then
                mHdlcPhysicalAddress = value
            End If
        End Set
    End Property
    Public Property HdlcLogicalAddress() As Integer
        Get
            Return mHdlcLogicalAddress
        End Get
        Set(ByVal value As Integer)
            'Controlli sulla dimensione indirizzo 
            If value >= 0 AndAlso value <= &H3FFF Then
                mHdlcLogicalAddress = value
            End If
        End Set
    End Property
    Public Property Referencing() As ReferencingType
        Get
            Return mReferencingType
        End Get
        Set(ByVal value As ReferencingType)
            mReferencingType = value
        End Set
    End Property
    Public Property Authentication() As AuthenticationType
        Get
            Return mAuthenticationType
        End Get
        Set(ByVal value As AuthenticationType)
            mAuthenticationType = value
        End Set
    End Property
    Public Property AuthenticationValue() As String
        Get
            Return mAuthenticationValue
        End Get
        Set(ByVal value As String)
            mAuthenticationValue = value
        End Set
    End Property
    Public Property Conformance() As Conformance
        Get
            ' Created lazily on first read, with defaults taken from the referencing type at that
            ' moment. Changing Referencing later does not rebuild it.
            If mDlmsConformance Is Nothing Then
                mDlmsConformance = New Conformance(24)
                mDlmsConformance.SetDefaultValue(mReferencingType)
            End If
            Return mDlmsConformance
        End Get
        Set(ByVal value As Conformance)
            mDlmsConformance = value
        End Set
    End Property
    Public ReadOnly Property IsReferencingLN() As Boolean
        Get
            Return mReferencingType = ReferencingType.LN
        End Get
    End Property
    Public Property Timeout() As Integer
        Get
            Return mTimeout
        End Get
        Set(ByVal value As Integer)
            mTimeout = value
        End Set
    End Property
    Public Property WatchTime() As Integer
        Get
            Return mWatchTime
        End Get
        Set(ByVal value As Integer)
            mWatchTime = value
        End Set
    End Property
    Public Property Attivo() As Boolean
        Get
            Return mAttivo
        End Get
        Set(ByVal value As Boolean)
            mAttivo = value
            'Imposta la variabile interna attivo come lo stato del dispositivo
            GetActiveVar().Value = mAttivo
            'Imposta lo stato disconnesso se modificato il parametro
            If Not mAttivo Then Status = StatoEnum.Disconnesso
        End Set
    End Property
    Public Property Description() As String
        Get
            Return mDescription
        End Get
        Set(ByVal value As String)
            mDescription = value
        End Set
    End Property
    Public Property StartAt300() As Boolean
        Get
            Return mStartAt300
        End Get
        Set(ByVal value As Boolean)
            mStartAt300 = value
        End Set
    End Property
    Public Property ModeA() As Boolean
        Get
            Return mModeA
        End Get
        Set(ByVal value As Boolean)
            mModeA = value
        End Set
    End Property
    Public Property WaitReadout() As Boolean
        Get
            Return mWaitReadout
        End Get
        Set(ByVal value As Boolean)
            mWaitReadout = value
        End Set
    End Property
    Public Property SendNullString() As Boolean
        Get
            Return msSNInSend
        End Get
        Set(ByVal value As Boolean)
            msSNInSend = value
        End Set
    End Property

    Public Property IsA1700() As Boolean
        Get
            Return mIsA1700
        End Get
        Set(ByVal value As Boolean)
            mIsA1700 = value
        End Set
    End Property

    Public Property IecSerialParameters() As SerialParameters
        Get
            Return mIecSerialParameters
        End Get
        Set(ByVal value As SerialParameters)
            mIecSerialParameters = value
        End Set
    End Property
    Public Property DlmsSerialParameters() As SerialParameters
        Get
            Return mDlmsSerialParameters
        End Get
        Set(ByVal value As SerialParameters)
            mDlmsSerialParameters = value
        End Set
    End Property
    Public Property Readout() As Boolean
        Get
            Return mReadout
        End Get
        Set(ByVal value As Boolean)
            mReadout = value
        End Set
    End Property
    Public Property ProtocolType() As ProtocolType
        Get
            Return mProtocolType
        End Get
        Set(ByVal value As ProtocolType)
            mProtocolType = value
        End Set
    End Property
    Public ReadOnly Property IsProtocolIEC() As Boolean
        Get
            Return mProtocolType = Landador.Driver.ProtocolType.IEC
        End Get
    End Property
    Public Property StartWithIEC() As Boolean
        Get
            Return mStartWithIEC
        End Get
        Set(ByVal value As Boolean)
            mStartWithIEC = value
        End Set
    End Property

    'Lista degli oggetti disponibili
    Public ReadOnly Property ObjectList() As List(Of Landador.Driver.CosemIC.ObjectListElement)
        Get
            Return mObjectList
        End Get
    End Property
    'Lista dei profili generici disponibili
    Public ReadOnly Property GenericProfileList() As List(Of Landador.Driver.CosemIC.ProfileGeneric)
        Get
            Return mGenericProfileList
        End Get
    End Property
    'Lista degli assignment disponibili
    Public ReadOnly Property SapAssignmentList() As List(Of Landador.Driver.CosemIC.AssignmentElement)
        Get
            Return mSapAssignmentList
        End Get
    End Property

    'Gestione sincronizzazione oggetti invocatori
    <XmlIgnore()> _
    Public Property Target() As ISynchronizeInvoke
        Get
            Return mTarget
        End Get
        Set(ByVal value As ISynchronizeInvoke)
            mTarget = value
            ' Setting Target also makes all three timers raise Elapsed on Target's thread.
            mTmrPresenza.SynchronizingObject = mTarget
            mTmrPresenzaVar.SynchronizingObject = mTarget
            tmrWait.SynchronizingObject = mTarget
        End Set
    End Property
    Private mTarget As ISynchronizeInvoke

    'Connessione di appartenenza del dispositivo
    <XmlIgnore()> _
    Public Property Connessione() As Connessione
        Get
            Return mConnessione
        End Get
        Set(ByVal value As Connessione)
            mConnessione = value
        End Set
    End Property

    'Online e Offline
    <XmlIgnore()> _
    Public Property Online() As Boolean
        Get
            Return mOnline
        End Get
        Set(ByVal value As Boolean)
            If value Then
                mOnline = True
                mTmrPresenza.Stop()
            Else
                mOnline = False
                ' WatchTime is in seconds. For example, 30 gives a 30000 ms one-shot timer.
                ' Timer.Interval rejects zero or negative values, so WatchTime must be at least 1.
                mTmrPresenza.Interval = mWatchTime * 1000
                mTmrPresenza.Start()
                Application2.Log().WriteTrace(FormatMessage(My.Resources.TestiCommon.Offline))
            End If
        End Set
    End Property

    'Scambio dati con la connessione
    <XmlIgnore()> _
    Public Property Status() As StatoEnum
        Get
            Return mStatus
        End Get
        Set(ByVal value As StatoEnum)
            ' An inactive device always ends up Disconnesso, whatever value was requested.
            If Not mAttivo Then value = StatoEnum.Disconnesso

            'Gestione delle variabili durante lo stato disconnesso o dialog
            If value = StatoEnum.Disconnesso OrElse value = StatoEnum.Indefinito Then
                Dim var As Variabile
                For Each var In Variabili
                    var.Status = value
                Next
            ElseIf value = StatoEnum.Errore Then
                Dim var As Variabile
                For Each var In Variabili
                    var.Status = StatoEnum.Indefinito
                Next
            End If

            'Gestione timer di presenza
            If value = StatoEnum.Connesso Then
                ' Started only if not already running, so repeated Connesso assignments do not
                ' restart the countdown.
                If Not mTmrPresenzaVar.Enabled Then
                    mTmrPresenzaVar.Interval = mWatchTime * 1000
                    mTmrPresenzaVar.Start()
                End If
            Else
                mTmrPresenzaVar.Stop()
            End If

            ' OnChanged is raised on every assignment, even when the status did not change.
            If value <> mStatus Then mStatus = value
            Me.OnChanged()
        End Set
    End Property
    Friend Function GetRefreshRequest() As VarInternal
        Return tagAttivo
    End Function
    Friend Function GetActiveVar() As VarInternal
        Return tagPresenza
    End Function
    Friend Function GetExportRequest() As VarInternal
        Return tagValorePresenza
    End Function
    Friend Function GetProfileName() As VarInternal
        Return tagProfileName
    End Function
    Friend Function GetFromDate() As VarInternal
        Return tagDateFrom
    End Function
    Friend Function GetToDate() As VarInternal
        Return tagDateTo
    End Function

    'Recupera le variabili del dispositivo
    Public Property RefreshTime() As Integer
        Get
            Return mRefreshTime
        End Get
        Set(ByVal value As Integer)
            mRefreshTime = value
        End Set
    End Property
    Public ReadOnly Property Variabili() As Variabili
        Get
            Return mVariabili
        End Get
    End Property
    Public ReadOnly Property Index() As Integer
        Get
            If Connessione Is Nothing Then Return -1
            ' -1 while the device has no connection.
            Return Connessione.Dispositivi.IndexOf(Me)
        End Get
    End Property

    'Fase di scambio dati
    Friend Function GetPhase() As ProtocolStage
        Return mFase
    End Function
    Friend Sub SetPhase(ByVal value As ProtocolStage)
        If mFase <> value Then
            mFase = value
            ' Traces only when the phase actually changes. Chr(58) is a colon.
            Application2.Log().WriteTrace(FormatMessage(My.Resources.TestiDlms.Fase & Chr(58) & mFase.ToString))
        End If
    End Sub

    'Il dispositivo e' in attesa del timer
    <XmlIgnore()> _
    Public Property IsWaiting() As Boolean
        Get
            Return Me.mIsWaiting
        End Get
        Set(ByVal value As Boolean)
            SyncLock Me
                Me.mIsWaiting = value
                If mIsWaiting Then
                    ' RefreshTime is in seconds. For example, 30 waits 30000 ms before StopWaiting
                    ' clears the flag. Setting False only clears the flag; a timer already running
                    ' still fires later and clears it again.
                    tmrWait.Interval = mRefreshTime * 1000
                    tmrWait.Start()
                End If
            End SyncLock
        End Set
    End Property
    Public Property ResponseOnSetMode() As Boolean
        Get
            Return mResponseOnSetMode
        End Get
        Set(ByVal value As Boolean)
            mResponseOnSetMode = value
        End Set
    End Property

    ' Rigenera la lista dei profili generici
    Public Sub UpdateGenericProfile()
        ' The list is rebuilt from scratch from the ClassID 7 entries. DirectCast throws if such
        ' an entry's ClassInstance is not a ProfileGeneric.
        Me.mGenericProfileList.Clear()
        For Each oe As Landador.Driver.CosemIC.ObjectListElement In mObjectList
            If oe.ClassID = CosemIC.ClassID.ProfileGeneric Then
                Me.mGenericProfileList.Add(DirectCast(oe.ClassInstance, Landador.Driver.CosemIC.ProfileGeneric))
            End If
        Next
    End Sub

    Public Overrides Function ToString() As String
        Return Name
    End Function


#Region " Funzioni interne "
    'FormatMessage: restituisce la stringa da utilizzare nelle attivita' del dispositivo.
    Friend Function FormatMessage(ByVal detail As String) As String
        ' Requires mConnessione; without it this throws NullReferenceException. Online and
        ' SetPhase log through here.
        Return mConnessione.FormatDeviceMessage(Me, detail)
    End Function

#End Region '------------- Funzioni interne ------------------------------------

#Region " Gestione registri interni "

    'Inserisce i tag di questo dispositivo nella connessione utilizzata. Presume che il nome del dispositivo sia gia' conosciuto (setName deve essere chiamata prima).
    Friend Sub AddTags()
        ' Does nothing while the device has no connection. Internal tags start with Good quality;
        ' variables start with NotConnected.
        If mConnessione Is Nothing Then Exit Sub

        For Each tag As VarInternal In tagList
            Connessione.AddTag(tag, Quality.Good)
        Next
        For Each var As Variabile In mVariabili
            'Aggiunge le variabili 
            Connessione.AddTag(var, Quality.NotConnected)
        Next

    End Sub
    'Rimuove i tag di questo dispositivo dalla connessione utilizzata.
    Friend Overridable Sub RemoveTags()
        For Each tag As VarInternal In tagList
            Connessione.RemoveTag(tag, Quality.Good)
        Next
        For Each var As Variabile In mVariabili
            'Rimuove le variabili
            Connessione.RemoveTag(var, Quality.Good)
        Next

    End Sub

    'Permette di scrivere le tag interne
    'Risale il dispositivo con WriteVar
    Friend Overridable Function WriteVarInternal(ByVal r As VarInternal, ByRef value As Object) As Boolean Implements IParentObject.WriteVarInternal
        'Aggiorna le variabili dello stesso dispositivo in base al valore trasmesso.
        'Gestione della variabile di richiesta aggiornamento
        If (r Is tagAttivo) Then
            ' This is a momentary trigger: writing True runs Refresh, then both the tag and the
            ' value handed back are reset to False. Values that do not convert count as False.
            Dim newValue As Boolean
            Try
                newValue = CType(value, Boolean)
            Catch ex As Exception
                newValue = False
            End Try
            If newValue Then Refresh()
            tagAttivo.Value = False
            value = False
        End If
        'Gestione della variabile di Attivo on line
        If (r Is tagPresenza) Then
            Dim newValue As Boolean
            Try
                newValue = CType(value, Boolean)
            Catch ex As Exception
                newValue = False
            End Try
            ' Writing this tag drives Attivo, which in turn sets the tag's value and may force
            ' Disconnesso.
            Attivo = newValue
            value = newValue
        End If
        'Gestione della variabile di richiesta esportazione profilo
        If (r Is tagValorePresenza) Then
            Dim newValue As Boolean
            Try
                newValue = CType(value, Boolean)
            Catch ex As Exception
                newValue = False
            End Try
            ' An export request is refused, and the tag forced to False, while no profile name is
            ' set.
            If String.IsNullOrEmpty(tagProfileName.Value.ToString) Then newValue = False
            tagValorePresenza.Value = newValue
            value = newValue
        End If

        'Gestione della variabile nome del profilo
        If (r Is tagProfileName) Then
            Dim newValue As String
            newValue = value.ToString
            tagProfileName.Value = newValue
            value = newValue
        End If

        'Gestione della variabile DateFrom 
        If (r Is tagDateFrom) Then
            ' If conversion fails, this falls back to the constructor's default start, yesterday
            ' at 00:01.
            Dim oldValue As DateTime = New DateTime(Now.Year, Now.Month, Now.Day).AddDays(-1).AddMinutes(1)
            Dim newValue As DateTime
            Try
                newValue = CType(value, Date)
            Catch ex As Exception
                newValue = oldValue
            End Try
            tagDateFrom.Value = newValue
            value = newValue
        End If

        'Gestione della variabile DateTo 
        If (r Is tagDateTo) Then
            ' If conversion fails, this falls back to the constructor's default end, today at
            ' 00:00.
            Dim oldValue As New DateTime(Now.Year, Now.Month, Now.Day)
            Dim newValue As DateTime
            Try
                newValue = CType(value, Date)
            Catch ex As Exception
                newValue = oldValue
            End Try
            tagDateTo.Value = newValue
            value = newValue
        End If

        ' Always True. The normalised value goes back to the caller through the ByRef value.
        Return True
    End Function

#End Region

    Public Function GetUniqueVarName(ByVal name As String) As String
        If Not IsPresent(name) Then Return name

        Dim r As Text.RegularExpressions.Regex = New Text.RegularExpressions.Regex("[\d]+$")
        Dim i As Integer = 1
        Dim m As Text.RegularExpressions.Match = r.Match(name)
        ' At most 5 trailing digits are incremented in place, which keeps CInt within Integer
        ' range. Examples: "Var9" gives "Var10" and "Var007" gives "Var008". Longer digit runs,
        ' like "X123456", fall to the "_n" form and give "X123456_1".
        If m.Success And m.Length < 6 Then
            Dim newName As String = name.Substring(0, name.Length - m.Length)
            Dim nextIndex As Integer = CInt(m.Value) + 1
            Dim formatString As New String("0"c, m.Length)
            While (IsPresent(newName & nextIndex.ToString(formatString)))
                nextIndex = nextIndex + 1
            End While
            'Nome disponibile trovato
            Return newName & nextIndex.ToString(formatString)
        Else
            ' Names without trailing digits get "_1", "_2" and so on until a free one is found.
            ' Example: "Temp" gives "Temp_1".
            While (IsPresent(name & "_" & i))
                i = i + 1
            End While
        End If

        Return name & "_" & i
    End Function

    ''' <summary>
    ''' Copies through XmlSerializer, so XmlIgnore properties (Target, Connessione, Online, Status,
    ''' CurrentRetry, IsWaiting, PasswordW5Sended) are not carried over. The copy's constructor also
    ''' gives its internal tags fresh default values.
    ''' </summary>
    Public Function DeepClone() As Dispositivo
        Dim ms As New System.IO.MemoryStream
        Dim s As New XmlSerializer(Me.GetType())
        s.Serialize(ms, Me)
        ms.Position = 0
        Return CType(s.Deserialize(ms), Dispositivo)
    End Function

    'Ottiene la prima variabile da scrivere fra tutte le tipologie
    Public Function GetVarToWrite() As Variabile
        For Each var As Variabile In mVariabili
            ' Returns the first variable flagged for writing, or Nothing when none is.
            If var.Scrivi Then Return var
        Next
        Return Nothing
    End Function

    'Restituisce un profile generic sulla base del logical name
    Private Function CercaGenericProfile(ByVal LogicalName As String) As Landador.Driver.CosemIC.ProfileGeneric
        For Each g As Landador.Driver.CosemIC.ProfileGeneric In mGenericProfileList
            If g.LogicalName.ToString = LogicalName Then Return g
        Next
        Return Nothing
    End Function

#Region " Gestione della trasparenza "
    Friend Function BuildProfileRequest() As List(Of AccessRequest)
        Dim aPLogical As String
        Dim aPOctetString As Landador.Driver.Cosem.OctetString
        Dim aPSeq As ParametrisedAccess
        Dim aProfileGeneric As Landador.Driver.CosemIC.ProfileGeneric
        Dim aPRange As Landador.Driver.Cosem.RangeDescriptor
        Dim aPDateTime As Landador.Driver.Cosem.TypeDateTime
        Dim aPRequest As AccessRequest

        Dim aList As New List(Of AccessRequest)

        aPRequest = New AccessRequest
        aPSeq = New ParametrisedAccess

        ' Imposta il valore del logical name
        aPLogical = tagProfileName.Value.ToString
        aProfileGeneric = CercaGenericProfile(aPLogical)
        ' GenericProfileList is only filled by UpdateGenericProfile, so it must run after the
        ' object list is read, or this throws.
        If aProfileGeneric Is Nothing Then Throw New Exception(My.Resources.TestiDLMS.ProfilesGenericNotAvailable & aPLogical)
        aPSeq.SetVariableName(aProfileGeneric(ProfileGeneric.AttributeID_Buffer))

        ' Richiede l'accesso selettivo per intervallo
        aPSeq.SetSelector(ParametrisedAccess.SelectorKind.Range)

        ' Costruisce il parametro richiedere selective access, solo un range sull'orario
        aPRange = New Landador.Driver.Cosem.RangeDescriptor
        ' The range is applied to the first capture object, and both bounds below are date-time
        ' octet strings, so the profile's first column has to be its timestamp.
        aPRange.RestrictingObject = aProfileGeneric.CaptureObjects(0)

        ' Imposta il FromValue
        aPDateTime = New Landador.Driver.Cosem.TypeDateTime
        ' CDate needs a date here. The constructor and WriteVarInternal only ever store DateTime
        ' values in these tags.
        aPDateTime.Value = CDate(tagDateFrom.Value)
        aPOctetString = New Landador.Driver.Cosem.OctetString
        aPOctetString.Value = aPDateTime.Bytes.ToArray
        aPRange.FromValue.Value = aPOctetString
        ' Imposta il ToValue
        aPDateTime = New Landador.Driver.Cosem.TypeDateTime
        aPDateTime.Value = CDate(tagDateTo.Value)
        aPOctetString = New Landador.Driver.Cosem.OctetString
        aPOctetString.Value = aPDateTime.Bytes.ToArray
        aPRange.ToValue.Value = aPOctetString

        ' Inserisce il range nei parametri di accesso
        aPSeq.SetParameter(aPRange)

        ' Assegna i parametri alla richiesta 
        aPRequest.SetSubPdu(aPSeq)

        ' Assegna la richiesta dei dati con il profilo precedentemente selezionato
        aList.Add(aPRequest)

        ' The list always holds exactly one request.
        Return aList

    End Function

    Friend Sub ExportGenericProfile(ByVal aData As Cosem.Data)
        Try
            ' The pattern contains no "/" or ":", so the Replace calls leave FormatString equal to
            ' Formato. The time in the file name uses dots, which Windows file names allow.
            Dim Formato As String = "yyyy-MM-dd HH.mm(ss)"
            Dim FormatString As String = Formato.Replace("/"c, "-"c).Replace(":"c, "."c)

            ' Cancella l'elemento della variabile
            tagValorePresenza.Value = False

            Dim aDataArray As SequenceArray = aData.Value
            Dim aProfileName As String = tagProfileName.Value.ToString
            Dim aProfileGeneric As Landador.Driver.CosemIC.ProfileGeneric = CercaGenericProfile(aProfileName)
            If aProfileGeneric Is Nothing Then Throw New Exception(My.Resources.TestiDLMS.ProfilesGenericNotAvailable & aProfileName)

            ' La read ha restituito un valore, non c'e' nessuna necessita' di svuotare l'intero array
            ' e' possibile procedere alla creazione del file
            Dim aBuilder As New StringBuilder

            ' Si estraggono le singole informazioni 
            Dim sDataRecords As String = String.Empty
            ' The first header line holds the logical names of the capture objects, separated by
            ' ";".
            For i As Integer = 0 To aProfileGeneric.CaptureObjects.Count - 1
                sDataRecords += aProfileGeneric.CaptureObjects(i).LogicalName.ToString
                If (i < aProfileGeneric.CaptureObjects.Count - 1) Then sDataRecords += ";"
            Next
            aBuilder.AppendLine(sDataRecords)

            sDataRecords = String.Empty
            For i As Integer = 0 To aProfileGeneric.CaptureObjects.Count - 1
                ' The second header line holds the descriptions, with ";" turned into "," so a
                ' description cannot split a column.
                sDataRecords += aProfileGeneric.CaptureObjects(i).Description.Replace(";"c, ","c)
                If (i < aProfileGeneric.CaptureObjects.Count - 1) Then sDataRecords += ";"
            Next
            aBuilder.AppendLine(sDataRecords)

            ' Si estraggono le singole informazioni 
            For Each aDataApp As Cosem.Data In aDataArray.Elements
                Dim aSequence As SequenceStructure = aDataApp.Value
                sDataRecords = String.Empty
                For Each aRecord As Cosem.Data In aSequence.Elements
                    ' Every octet string cell is decoded as a date-time. Every other type is
                    ' written as its plain value.
                    If aRecord.Type = Cosem.Data.DataType.OctetString Then
                        Dim newOS As Landador.Driver.Cosem.OctetString = aRecord.Value
                        Dim newDT As New Landador.Driver.Cosem.TypeDateTime(newOS.Value)
                        sDataRecords += (newDT.Value.ToString(Formato)) & ";"
                    Else
                        sDataRecords += aRecord.Value.GetValue().ToString + ";"
                    End If
                Next

                ' Drops the trailing ";". A record with no elements leaves an empty string here,
                ' Substring(0, -1) throws, and the whole export ends in the error log below.
                sDataRecords = sDataRecords.Substring(0, sDataRecords.Length - 1)
                aBuilder.AppendLine(sDataRecords)
            Next
            ' The file is written to GenericProfileFolder as <device name>_<profile logical
            ' name>_<time>.csv. Chr(92) is a backslash.
            Dim sProfileName As String = aProfileGeneric.LogicalName.ToString & "_" & Now.ToString(FormatString) & ".csv"
            Dim sDirectory As String = Application2.Project().OpzioniProgetto.GenericProfileFolder & Chr(92)
            Dim sFileName As String = sDirectory & Me.Name & "_" & sProfileName
            Landador.Utils.FileUtils.WriteToFile(aBuilder.ToString, sFileName)
            Application2.Log().WriteInfo(FormatMessage(My.Resources.TestiDLMS.GenericProfileCreated & sFileName))
        Catch ex As Exception
            ' No failure propagates. The caller is not told, and the error only shows in the log.
            Application2.Log().WriteError(FormatMessage(My.Resources.TestiDLMS.GenericProfileNotCreated & ex.ToString))
        End Try
    End Sub

#End Region
End Class
End Namespace
