Imports System.ComponentModel
Imports System.Text
Imports System.Xml.Serialization

Namespace Driver

''' <summary>
''' Una connessione del progetto: il canale fisico (TCP o seriale) e i dispositivi che vi si
''' leggono. Questa parte contiene il modello salvato nel progetto, lo stato, gli eventi e le tag
''' OPC; Connetti, Disconnetti e i task stanno in Connessione.Tasks.vb.
''' </summary>
Partial Public Class Connessione
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' Cosa fa Connetti: il ciclo di polling di tutti i dispositivi, oppure una lettura singola
    ''' sul dispositivo SelectedDeviceIndex.
    ''' </summary>
    Public Enum TaskType
        Polling
        Readout
        ReadObjectList
        ReadSapAssignmentList
        ReadGenericProfile
    End Enum

    'Proprieta' della connessione (salvate nel progetto)
    Private mName As String = String.Empty              'Nome, prefisso degli ItemID
    Private mAttivo As Boolean = True                   'Connessione attiva
    Private mTipoConnessione As TipiConnessione = TipiConnessione.TCP   'Canale fisico
    Private mHostRemoto As String = String.Empty        'Host TCP
    Private mPortaRemota As Integer                     'Porta TCP
    Private mPortaCOM As String = String.Empty          'Porta seriale
    Private mDescription As String = String.Empty       'Descrizione libera
    Private mDispositivi As Dispositivi                 'Dispositivi della connessione

    'Proprieta' dinamiche
    Private mStatus As StatoEnum = StatoEnum.Disconnesso
    Private mTask As TaskType = TaskType.Polling
    Private mSelectedDeviceIndex As Integer = -1
    Private mReadoutObjectList As New List(Of DataItem)
    Private mTarget As ISynchronizeInvoke

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    Public Event StatusChanged As EventHandler
    Public Event PerformAction(ByVal sender As Object, ByVal e As DeviceEventArgs)

    Public Sub New()
        mDispositivi = New Dispositivi(Me)
    End Sub

#Region " Hook per i task (Connessione.Tasks.vb) "
    ' Metodi parziali: il corpo, se c'e', sta nella parte dei task. Senza corpo la chiamata non
    ' viene compilata.

    ''' <summary>
    ''' Da Init: prepara timer e canale della connessione già letta dal progetto.
    ''' </summary>
    Partial Private Sub OnInit()
    End Sub

    ''' <summary>
    ''' Da Reset: ferma i timer e chiude il canale.
    ''' </summary>
    Partial Private Sub OnReset()
    End Sub

    ''' <summary>
    ''' Da ChiudiConnessione: termina il task e chiude definitivamente il collegamento.
    ''' </summary>
    Partial Private Sub OnChiudiConnessione()
    End Sub
#End Region

#Region " Proprieta' salvate "
    ''' <summary>
    ''' Nome della connessione e prefisso degli ItemID dei suoi dispositivi e variabili: cambiarlo
    ''' sposta le loro tag sotto il nuovo nome. Dichiarato prima di Dispositivi, così nel file del
    ''' progetto precede i dispositivi e questi si registrano già con il nome giusto.
    ''' </summary>
    Public Property Name() As String
        Get
            Return mName
        End Get
        Set(ByVal value As String)
            If value = mName Then Return
            ' Le tag escono dal server con gli ItemID vecchi e rientrano con quelli nuovi.
            For Each d As Dispositivo In mDispositivi
                d.RemoveTags()
            Next
            mName = value
            For Each d As Dispositivo In mDispositivi
                d.AddTags()
            Next
            NotifyPropertyChanged("Name")
        End Set
    End Property

    Public Property Attivo() As Boolean
        Get
            Return mAttivo
        End Get
        Set(ByVal value As Boolean)
            mAttivo = value
            NotifyPropertyChanged("Attivo")
        End Set
    End Property

    Public Property TipoConnessione() As TipiConnessione
        Get
            Return mTipoConnessione
        End Get
        Set(ByVal value As TipiConnessione)
            mTipoConnessione = value
            NotifyPropertyChanged("TipoConnessione")
        End Set
    End Property

    Public Property HostRemoto() As String
        Get
            Return mHostRemoto
        End Get
        Set(ByVal value As String)
            mHostRemoto = value
            NotifyPropertyChanged("HostRemoto")
        End Set
    End Property

    Public Property PortaRemota() As Integer
        Get
            Return mPortaRemota
        End Get
        Set(ByVal value As Integer)
            mPortaRemota = value
            NotifyPropertyChanged("PortaRemota")
        End Set
    End Property

    Public Property PortaCOM() As String
        Get
            Return mPortaCOM
        End Get
        Set(ByVal value As String)
            mPortaCOM = value
            NotifyPropertyChanged("PortaCOM")
        End Set
    End Property

    Public Property Description() As String
        Get
            Return mDescription
        End Get
        Set(ByVal value As String)
            mDescription = value
            NotifyPropertyChanged("Description")
        End Set
    End Property

    ''' <summary>
    ''' Dispositivi della connessione. In lettura dal progetto XmlSerializer chiama
    ''' Dispositivi.Add, che collega il dispositivo e ne registra le tag.
    ''' </summary>
    Public ReadOnly Property Dispositivi() As Dispositivi
        Get
            Return mDispositivi
        End Get
    End Property
#End Region

#Region " Proprieta' dinamiche "
    ''' <summary>
    ''' Prefisso degli ItemID dei dispositivi (nome del dispositivo = ItemID & "." & nome).
    ''' </summary>
    Public ReadOnly Property ItemID() As String
        Get
            Return mName
        End Get
    End Property

    <XmlIgnore()>
    Public Property Status() As StatoEnum
        Get
            Return mStatus
        End Get
        Set(ByVal value As StatoEnum)
            If value = mStatus Then Return
            mStatus = value
            If mTarget Is Nothing Then
                RaiseEvent StatusChanged(Me, EventArgs.Empty)
            ElseIf StatusChangedEvent IsNot Nothing Then
                mTarget.BeginInvoke(StatusChangedEvent, New Object() {Me, EventArgs.Empty})
            End If
        End Set
    End Property

    ''' <summary>
    ''' Attività che Connetti avvia; Polling se non indicato.
    ''' </summary>
    <XmlIgnore()>
    Public Property Task() As TaskType
        Get
            Return mTask
        End Get
        Set(ByVal value As TaskType)
            mTask = value
        End Set
    End Property

    ''' <summary>
    ''' Indice in Dispositivi del dispositivo dei task singoli; -1 nessuno.
    ''' </summary>
    <XmlIgnore()>
    Public Property SelectedDeviceIndex() As Integer
        Get
            Return mSelectedDeviceIndex
        End Get
        Set(ByVal value As Integer)
            mSelectedDeviceIndex = value
        End Set
    End Property

    ''' <summary>
    ''' Voci dell'ultimo readout IEC (una per riga di dati), riempita dal task Readout.
    ''' </summary>
    Friend ReadOnly Property ReadoutObjectList() As List(Of DataItem)
        Get
            Return mReadoutObjectList
        End Get
    End Property

    ''' <summary>
    ''' Oggetto sul cui thread vengono sollevati gli eventi (la finestra principale); senza
    ''' Target gli eventi partono sul thread che li genera.
    ''' </summary>
    <XmlIgnore()>
    Public Property Target() As ISynchronizeInvoke
        Get
            Return mTarget
        End Get
        Set(ByVal value As ISynchronizeInvoke)
            mTarget = value
        End Set
    End Property

    ''' <summary>
    ''' Il driver è in simulazione (Settings.Simulation): le scritture si applicano solo in locale.
    ''' </summary>
    Public ReadOnly Property IsSimulation() As Boolean
        Get
            Dim s As Settings = Application2.Settings()
            Return s IsNot Nothing AndAlso s.Simulation
        End Get
    End Property
#End Region

#Region " Eventi "
    ' Come Dispositivo: con un Target gli eventi girano sul suo thread tramite BeginInvoke e chi
    ' li solleva non attende i gestori.
    Private Sub NotifyPropertyChanged(ByVal proprieta As String)
        Dim e As New PropertyChangedEventArgs(proprieta)
        If mTarget Is Nothing Then
            RaiseEvent PropertyChanged(Me, e)
        ElseIf PropertyChangedEvent IsNot Nothing Then
            mTarget.BeginInvoke(PropertyChangedEvent, New Object() {Me, e})
        End If
    End Sub

    ''' <summary>
    ''' Segnala la fine di un task singolo sul dispositivo indicato.
    ''' </summary>
    Friend Sub RaisePerformAction(ByVal device As Dispositivo)
        Dim e As New DeviceEventArgs(device, mTask)
        If mTarget Is Nothing Then
            RaiseEvent PerformAction(Me, e)
        ElseIf PerformActionEvent IsNot Nothing Then
            mTarget.BeginInvoke(PerformActionEvent, New Object() {Me, e})
        End If
    End Sub
#End Region

#Region " Ciclo di vita "
    ''' <summary>
    ''' Chiamata da Connessioni.Add/Insert, anche in lettura dal progetto a connessione già letta.
    ''' Si può ripetere: collega i dispositivi, ne registra le tag che mancano e riparte da
    ''' Disconnesso.
    ''' </summary>
    Public Sub Init()
        For Each d As Dispositivo In mDispositivi
            If d.Connessione IsNot Me Then d.Connessione = Me
            d.AddTags()
        Next
        mTask = TaskType.Polling
        mSelectedDeviceIndex = -1
        OnInit()
        Status = StatoEnum.Disconnesso
    End Sub

    ''' <summary>
    ''' Chiamata da Connessioni.Remove dopo aver tolto i dispositivi: ferma timer e canale.
    ''' </summary>
    Public Sub Reset()
        OnReset()
        mReadoutObjectList.Clear()
        mTask = TaskType.Polling
        mSelectedDeviceIndex = -1
        Status = StatoEnum.Disconnesso
    End Sub

    ''' <summary>
    ''' Chiude definitivamente il collegamento, prima che la connessione lasci il progetto.
    ''' </summary>
    Public Sub ChiudiConnessione()
        OnChiudiConnessione()
        Status = StatoEnum.Disconnesso
    End Sub

    ''' <summary>
    ''' Copia tramite XmlSerializer, come Dispositivo.DeepClone: le proprietà XmlIgnore (stato,
    ''' Target, task) non passano. I dispositivi della copia hanno gli stessi ItemID
    ''' dell'originale finché la copia non prende un nome nuovo.
    ''' </summary>
    Public Function DeepClone() As Connessione
        Dim ms As New System.IO.MemoryStream
        Dim s As New XmlSerializer(Me.GetType())
        s.Serialize(ms, Me)
        ms.Position = 0
        Return CType(s.Deserialize(ms), Connessione)
    End Function

    Public Overrides Function ToString() As String
        Return mName
    End Function
#End Region

#Region " Testi "
    ''' <summary>
    ''' Testo di una riga di log di un dispositivo di questa connessione.
    ''' </summary>
    Friend Function FormatDeviceMessage(ByVal d As Dispositivo, ByVal detail As String) As String
        Return My.Resources.TestiCommon.ConnessioneDispositivoFormat(mName, d.Name, detail)
    End Function

    ''' <summary>
    ''' Rende leggibile un messaggio IEC 62056-21: i caratteri di controllo diventano il loro nome
    ''' fra parentesi angolari (&lt;STX&gt;, &lt;ETX&gt;, ...) e dopo ogni LF si va a capo.
    ''' </summary>
    Public Shared Function ControlCharsToText(ByVal s As String) As String
        If String.IsNullOrEmpty(s) Then Return String.Empty
        Dim sb As New StringBuilder(s.Length * 2)
        For Each c As Char In s
            Dim code As Integer = AscW(c)
            If code < 32 Then
                sb.Append("<"c).Append(NomiControllo(code)).Append(">"c)
                If code = LF Then sb.Append(Environment.NewLine)
            ElseIf code = 127 Then
                sb.Append("<DEL>")
            Else
                sb.Append(c)
            End If
        Next
        Return sb.ToString()
    End Function

    Private Shared ReadOnly NomiControllo As String() = {
        "NUL", "SOH", "STX", "ETX", "EOT", "ENQ", "ACK", "BEL", "BS", "HT", "LF", "VT", "FF", "CR", "SO", "SI",
        "DLE", "DC1", "DC2", "DC3", "DC4", "NAK", "SYN", "ETB", "CAN", "EM", "SUB", "ESC", "FS", "GS", "RS", "US"}
#End Region

#Region " Tag OPC "
    ' Shared: i chiamanti in Variabile.vb e Dispositivo.vb le raggiungono come Connessione.X anche
    ' quando il dispositivo non ha (ancora) una connessione.

    Public Shared Sub AddTag(ByVal item As IVariable, ByVal q As Quality)
        Application2.GetServerOpc().AddTag(item, q)
    End Sub

    Public Shared Sub RemoveTag(ByVal item As IVariable, ByVal q As Quality)
        Application2.GetServerOpc().RemoveTag(item, q)
    End Sub

    ''' <summary>
    ''' Le voci senza tag (Handle &lt;= 0) sono saltate: lo stato di una variabile cambia anche
    ''' prima che sia registrata.
    ''' </summary>
    Public Shared Sub UpdateTag(ByVal item As IVariable, ByVal q As Quality)
        If item.Handle <= 0 Then Return
        Application2.GetServerOpc().UpdateTag(item, q)
    End Sub

    Public Shared Sub UpdateTagWithTimestamp(ByVal item As IVariable, ByVal q As Quality, ByVal t As DateTime)
        If item.Handle <= 0 Then Return
        Application2.GetServerOpc().UpdateTagWithTimeStamp(item, q, t)
    End Sub
#End Region

End Class
End Namespace
