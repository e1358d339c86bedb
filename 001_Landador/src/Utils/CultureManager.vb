Imports System.ComponentModel
Imports System.Globalization
Imports System.Threading

Namespace Utils
    ''' <summary>
    ''' Cambia la lingua dell'interfaccia a programma avviato. Impostando ApplicationUICulture ogni
    ''' istanza viva riapplica alla sua ManagedControl, ai controlli figli, ai loro menu contestuali
    ''' e alle voci dei ToolStrip le risorse localizzate del tipo della ManagedControl
    ''' (ComponentResourceManager.ApplyResources, chiave = Name; "$this" per la ManagedControl),
    ''' senza toccare le proprietà elencate in ExcludeProperties. Posizione e dimensioni della
    ''' ManagedControl restano quelle correnti.
    ''' </summary>
    Public Class CultureManager
        Inherits Component

#Region "Variabili Private"
        Private Shared ReadOnly mIstanze As New List(Of WeakReference)
        Private Shared mApplicationUICulture As CultureInfo
        Private Shared ReadOnly mProprietàRadice() As String = {"Location", "Size", "ClientSize"}

        Private mManagedControl As Control
        Private ReadOnly mExcludeProperties As New List(Of String)
#End Region

#Region "Costruttori"
        Public Sub New(ByVal container As IContainer)
            MyBase.New()
            If container IsNot Nothing Then container.Add(Me)
            SyncLock mIstanze
                mIstanze.Add(New WeakReference(Me))
            End SyncLock
        End Sub
#End Region

#Region "Proprietà"
        ''' <summary>
        ''' Cultura dell'interfaccia. Impostarla cambia la CurrentUICulture del thread corrente
        ''' (e quella di default dei nuovi thread) e ritraduce i controlli gestiti. CurrentCulture
        ''' (formati di numeri e date) resta a carico del chiamante.
        ''' </summary>
        Public Shared Property ApplicationUICulture() As CultureInfo
            Get
                Return If(mApplicationUICulture, Thread.CurrentThread.CurrentUICulture)
            End Get
            Set(ByVal value As CultureInfo)
                If value Is Nothing Then Return
                mApplicationUICulture = value
                Thread.CurrentThread.CurrentUICulture = value
                CultureInfo.DefaultThreadCurrentUICulture = value
                Dim vive As New List(Of CultureManager)
                SyncLock mIstanze
                    mIstanze.RemoveAll(Function(w) Not w.IsAlive)
                    For Each w As WeakReference In mIstanze
                        Dim cm As CultureManager = TryCast(w.Target, CultureManager)
                        If cm IsNot Nothing Then vive.Add(cm)
                    Next
                End SyncLock
                For Each cm As CultureManager In vive
                    cm.ApplicaCultura(value)
                Next
            End Set
        End Property

        ''' <summary>
        ''' Controllo (di solito il form) le cui risorse vengono riapplicate.
        ''' </summary>
        Public Property ManagedControl() As Control
            Get
                Return mManagedControl
            End Get
            Set(ByVal value As Control)
                mManagedControl = value
            End Set
        End Property

        ''' <summary>
        ''' Nomi di proprietà che non vengono riapplicate.
        ''' </summary>
        <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)>
        Public ReadOnly Property ExcludeProperties() As List(Of String)
            Get
                Return mExcludeProperties
            End Get
        End Property
#End Region

#Region "Metodi Privati"
        Private Sub ApplicaCultura(ByVal culture As CultureInfo)
            Dim radice As Control = mManagedControl
            If radice Is Nothing OrElse radice.IsDisposed Then Return
            If radice.InvokeRequired Then
                radice.Invoke(New Action(Of CultureInfo)(AddressOf ApplicaCultura), culture)
                Return
            End If
            Dim rm As New ComponentResourceManager(radice.GetType())
            Dim visti As New HashSet(Of Object)
            radice.SuspendLayout()
            Try
                Applica(rm, radice, "$this", culture, mProprietàRadice)
                visti.Add(radice)
                For Each figlio As Control In radice.Controls
                    ApplicaControllo(rm, figlio, culture, visti)
                Next
                If radice.ContextMenuStrip IsNot Nothing Then ApplicaControllo(rm, radice.ContextMenuStrip, culture, visti)
            Catch ex As System.Resources.MissingManifestResourceException
                ' Il tipo non ha risorse localizzate: non c'è niente da riapplicare.
            Finally
                radice.ResumeLayout(True)
            End Try
        End Sub

        Private Sub ApplicaControllo(ByVal rm As ComponentResourceManager, ByVal c As Control, ByVal culture As CultureInfo, ByVal visti As HashSet(Of Object))
            If Not visti.Add(c) Then Return
            Applica(rm, c, c.Name, culture, Nothing)
            If TypeOf c Is ToolStrip Then
                For Each voce As ToolStripItem In CType(c, ToolStrip).Items
                    ApplicaVoce(rm, voce, culture, visti)
                Next
            End If
            If c.ContextMenuStrip IsNot Nothing Then ApplicaControllo(rm, c.ContextMenuStrip, culture, visti)
            For Each figlio As Control In c.Controls
                ApplicaControllo(rm, figlio, culture, visti)
            Next
        End Sub

        Private Sub ApplicaVoce(ByVal rm As ComponentResourceManager, ByVal voce As ToolStripItem, ByVal culture As CultureInfo, ByVal visti As HashSet(Of Object))
            If Not visti.Add(voce) Then Return
            Applica(rm, voce, voce.Name, culture, Nothing)
            If TypeOf voce Is ToolStripDropDownItem Then
                For Each figlia As ToolStripItem In CType(voce, ToolStripDropDownItem).DropDownItems
                    ApplicaVoce(rm, figlia, culture, visti)
                Next
            End If
        End Sub

        ''' <summary>
        ''' Applica le risorse "nome.Proprietà" a obj e ripristina poi i valori delle proprietà
        ''' escluse.
        ''' </summary>
        Private Sub Applica(ByVal rm As ComponentResourceManager, ByVal obj As Object, ByVal nome As String, ByVal culture As CultureInfo, ByVal altreEscluse() As String)
            If String.IsNullOrEmpty(nome) Then Return
            Dim salvate As New List(Of KeyValuePair(Of PropertyDescriptor, Object))
            Dim props As PropertyDescriptorCollection = TypeDescriptor.GetProperties(obj)
            For Each nomeProp As String In mExcludeProperties.Concat(If(altreEscluse, New String() {}))
                Dim pd As PropertyDescriptor = props(nomeProp)
                If pd IsNot Nothing AndAlso Not pd.IsReadOnly Then
                    salvate.Add(New KeyValuePair(Of PropertyDescriptor, Object)(pd, pd.GetValue(obj)))
                End If
            Next
            rm.ApplyResources(obj, nome, culture)
            For Each kv As KeyValuePair(Of PropertyDescriptor, Object) In salvate
                kv.Key.SetValue(obj, kv.Value)
            Next
        End Sub
#End Region

#Region "Dispose"
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                SyncLock mIstanze
                    mIstanze.RemoveAll(Function(w) Not w.IsAlive OrElse w.Target Is Me)
                End SyncLock
                mManagedControl = Nothing
            End If
            MyBase.Dispose(disposing)
        End Sub
#End Region

    End Class
End Namespace
