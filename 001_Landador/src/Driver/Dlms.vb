' Manages devices on a shared connection and models three DLMS/COSEM interface classes. A device
' collection binds each added Dispositivo to the collection's Connessione and registers its tags,
' and undoes both when the device is removed. DeviceEventArgs carries a device and a task type to
' event handlers. ProfileGeneric, Register and SapAssignment each describe their readable
' attributes twice: as short-name access requests offset from BaseName in steps of 8, and as
' logical-name attribute descriptors built from LogicalName, ClassID and the attribute number.
' ScalerUnit holds a register's scaler and unit pair.
Imports System.Xml.Serialization
Imports Landador.Driver.Cosem

Namespace Driver

    ''' <summary>
    ''' Event payload pairing the device concerned with a Connessione task type; both are set at
    ''' construction and exposed read-only.
    ''' </summary>
    Public Class DeviceEventArgs
        Inherits EventArgs

        Protected mDevice As Dispositivo
        Protected mTask As Connessione.TaskType

        Public Sub New(ByVal device As Dispositivo, ByVal task As Connessione.TaskType)
            mDevice = device
            mTask = task
        End Sub

        Public ReadOnly Property Device() As Dispositivo
            Get
                Return mDevice
            End Get
        End Property

        Public ReadOnly Property Task() As Connessione.TaskType
            Get
                Return mTask
            End Get
        End Property
    End Class

    ''' <summary>
    ''' List of devices that all share the one Connessione given at construction; items are bound to
    ''' it as they are added or inserted.
    ''' </summary>
    Public Class Dispositivi
        Inherits Generic.List(Of Dispositivo)

        Private mConnessione As Connessione

        Public Sub New(ByVal conn As Connessione)
            MyBase.New()
            mConnessione = conn
        End Sub

        ''' <summary>
        ''' Shadows hides List.Add rather than overriding it, so the binding and AddTags run only
        ''' when called through a Dispositivi reference; a call through List(Of Dispositivo) adds
        ''' the item without them. The item is stored before it is bound.
        ''' </summary>
        Public Shadows Sub Add(ByVal item As Dispositivo)
            MyBase.Add(item)
            item.Connessione = mConnessione
            item.AddTags()
        End Sub

        ''' <summary>
        ''' Same binding as Add, but at the given position.
        ''' </summary>
        Public Shadows Sub Insert(ByVal index As Integer, ByVal item As Dispositivo)
            MyBase.Insert(index, item)
            item.Connessione = mConnessione
            item.AddTags()
        End Sub

        ''' <summary>
        ''' An item that is not in the list is ignored. Otherwise the device's Variabili are emptied
        ''' before RemoveTags and the removal itself.
        ''' </summary>
        Public Shadows Sub Remove(ByVal item As Dispositivo)
            If MyBase.Contains(item) Then
                ' Walks backwards so that removing element i leaves indices 0 to i-1 unchanged; a
                ' forward loop over shrinking indices would skip every other variable.
                For i As Integer = item.Variabili.Count - 1 To 0 Step -1
                    item.Variabili.Remove(item.Variabili(i))
                Next
                item.RemoveTags()
                MyBase.Remove(item)
            End If
        End Sub
    End Class
End Namespace

Namespace Driver.CosemIC

    ''' <summary>
    ''' XmlInclude lets XmlSerializer recognise SequenceArray instances among this class's
    ''' serialized members.
    ''' </summary>
    <XmlInclude(GetType(Cosem.SequenceArray))> _
    Public Class ProfileGeneric
        Inherits BaseIC

        ''' <summary>
        ''' Attribute numbers 2 to 8 of the profile class; ObjectNames turns each one into a short
        ''' name.
        ''' </summary>
        Public Const AttributeID_Buffer As Integer = 2
        Public Const AttributeID_CaptureObjects As Integer = 3
        Public Const AttributeID_CapturePeriod As Integer = 4
        Public Const AttributeID_SortMethod As Integer = 5
        Public Const AttributeID_SortObject As Integer = 6
        Public Const AttributeID_EntriesInUse As Integer = 7
        Public Const AttributeID_ProfileEntries As Integer = 8

        Private mBuffer As Cosem.SubPDU
        Private mCaptureObjects As List(Of CaptureObject)
        Private mCapturePeriod As UInt32
        Private mSortMethod As SortType
        Private mSortObject As CaptureObject
        Private mEntriesInUse As UInt32
        Private mProfileEntries As UInt32

        ''' <summary>
        ''' Starts with no capture objects, FIFO sorting and all counters at zero.
        ''' </summary>
        Public Sub New()
            mCaptureObjects = New List(Of CaptureObject)
            mSortMethod = SortType.FIFO
            mClassID = ClassID.ProfileGeneric
        End Sub

        ''' <summary>
        ''' Byte-sized sort method code; FIFO is 1 and the rest follow in order, so FILO is 2 and
        ''' FarestFromZero is 6.
        ''' </summary>
        Public Enum SortType As Byte
            FIFO = &H1S
            FILO
            Largest
            Smallest
            NearestToZero
            FarestFromZero
        End Enum


        ''' <summary>
        ''' The short name of attribute i is BaseName plus 8*(i-1). For example, with base
        ''' &amp;H1000, attribute 3 (capture objects) maps to &amp;H1010 and attribute 8 to
        ''' &amp;H1038. An index outside 1 to 8 returns Nothing rather than throwing.
        ''' </summary>
        Default Public Overrides ReadOnly Property ObjectNames(ByVal i As Integer) As Cosem.ObjectName
            Get
                If i < 1 OrElse i > 8 Then Return Nothing
                Dim sn As New Cosem.ObjectName
                sn.Value = BaseName.Value + CUShort(8 * (i - 1))
                Return sn
            End Get
        End Property


        Public Property Buffer() As Cosem.SubPDU
            Get
                Return mBuffer
            End Get
            Set(ByVal value As Cosem.SubPDU)
                mBuffer = value
            End Set
        End Property

        ''' <summary>
        ''' Only the reference is fixed; callers add and remove capture objects in place.
        ''' </summary>
        Public ReadOnly Property CaptureObjects() As List(Of CaptureObject)
            Get
                Return mCaptureObjects
            End Get
        End Property

        Public Property CapturePeriod() As UInt32
            Get
                Return mCapturePeriod
            End Get
            Set(ByVal value As UInt32)
                mCapturePeriod = value
            End Set
        End Property

        Public Property SortMethod() As SortType
            Get
                Return mSortMethod
            End Get
            Set(ByVal value As SortType)
                mSortMethod = value
            End Set
        End Property

        Public Property SortObject() As CaptureObject
            Get
                Return mSortObject
            End Get
            Set(ByVal value As CaptureObject)
                mSortObject = value
            End Set
        End Property

        Public Property EntriesInUse() As UInt32
            Get
                Return mEntriesInUse
            End Get
            Set(ByVal value As UInt32)
                mEntriesInUse = value
            End Set
        End Property

        Public Property ProfileEntries() As UInt32
            Get
                Return mProfileEntries
            End Get
            Set(ByVal value As UInt32)
                mProfileEntries = value
            End Set
        End Property

        ''' <summary>
        ''' Short-name requests for attributes 3 to 8 in ascending order. Each name comes from
        ''' ObjectNames, so changing BaseName shifts them all.
        ''' </summary>
        Friend Overloads Overrides Function GetSubPDUs() As List(Of AccessRequest)
            Dim ris As New List(Of AccessRequest)
            ris.Add(New AccessRequest(ObjectNames(AttributeID_CaptureObjects)))
            ris.Add(New AccessRequest(ObjectNames(AttributeID_CapturePeriod)))
            ris.Add(New AccessRequest(ObjectNames(AttributeID_SortMethod)))
            ris.Add(New AccessRequest(ObjectNames(AttributeID_SortObject)))
            ris.Add(New AccessRequest(ObjectNames(AttributeID_EntriesInUse)))
            ris.Add(New AccessRequest(ObjectNames(AttributeID_ProfileEntries)))
            Return ris
        End Function

        Friend Overloads Overrides Function GetAttributeDescriptors() As List(Of AttributeDescriptor)
            Dim ris As New List(Of AttributeDescriptor)
            ' Attributes 3 to 8, as GetSubPDUs, in the order ObjectListElement.ApplyValues
            ' reads them; the buffer (2) is read by the profile read.
            ris.Add(New AttributeDescriptor(LogicalName, ClassID, AttributeID_CaptureObjects))
            ris.Add(New AttributeDescriptor(LogicalName, ClassID, AttributeID_CapturePeriod))
            ris.Add(New AttributeDescriptor(LogicalName, ClassID, AttributeID_SortMethod))
            ris.Add(New AttributeDescriptor(LogicalName, ClassID, AttributeID_SortObject))
            ris.Add(New AttributeDescriptor(LogicalName, ClassID, AttributeID_EntriesInUse))
            ris.Add(New AttributeDescriptor(LogicalName, ClassID, AttributeID_ProfileEntries))
            Return ris
        End Function
    End Class

    ''' <summary>
    ''' Extends Data with the scaler and unit attribute.
    ''' </summary>
    Public Class Register
        Inherits Data


        Private mScalerUnit As ScalerUnit

        ''' <summary>
        ''' The ScalerUnit starts with scaler 0 and unit NotDefined. The property returns this same
        ''' instance, so its fields are updated in place.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            mScalerUnit = New ScalerUnit
            mClassID = ClassID.Register
        End Sub

        Public ReadOnly Property ScalerUnit() As ScalerUnit
            Get
                Return mScalerUnit
            End Get
        End Property

        ''' <summary>
        ''' Attribute 3 lies 16 past BaseName, matching the step of 8 per attribute: 8*(3-1) = 16.
        ''' </summary>
        Public ReadOnly Property SN_ScalerUnit() As Cosem.ObjectName
            Get
                Dim sn As New Cosem.ObjectName
                sn.Value = BaseName.Value + 16
                Return sn
            End Get
        End Property


        ''' <summary>
        ''' Two requests, value then scaler-unit, in the same order in which GetAttributeDescriptors
        ''' lists attributes 2 and 3.
        ''' </summary>
        Friend Overloads Overrides Function GetSubPDUs() As List(Of AccessRequest)
            Dim ris As New List(Of AccessRequest)
            Dim sPDU As New AccessRequest
            sPDU.SetSubPdu(SN_Value)
            ris.Add(sPDU)
            sPDU = New AccessRequest
            sPDU.SetSubPdu(SN_ScalerUnit)
            ris.Add(sPDU)
            Return ris
        End Function


        ''' <summary>
        ''' Attribute 2 is the value and attribute 3 the scaler and unit, both addressed by logical
        ''' name.
        ''' </summary>
        Friend Overloads Overrides Function GetAttributeDescriptors() As List(Of AttributeDescriptor)
            Dim ris As New List(Of AttributeDescriptor)
            ris.Add(New AttributeDescriptor(LogicalName, ClassID, &H2S))
            ris.Add(New AttributeDescriptor(LogicalName, ClassID, &H3S))
            Return ris
        End Function

    End Class

    ''' <summary>
    ''' The constructor fixes this object's identity, so every instance addresses the same logical
    ''' name and short-name base.
    ''' </summary>
    Public Class SapAssignment
        Inherits BaseIC

        Protected mSapAssignmentList As New List(Of AssignmentElement)

        Public Sub New()
            MyBase.New()
            ' With this base, the list attribute's short name is &HFC00 + 8 = &HFC08.
            LogicalName.ValueString = "0.0.41.0.0.255"
            BaseName.Value = &HFC00US
            mClassID = ClassID.SapAssignment
        End Sub

        Public ReadOnly Property SapAssignmentList() As List(Of AssignmentElement)
            Get
                Return mSapAssignmentList
            End Get
        End Property

        ''' <summary>
        ''' An offset of 8 past the base is attribute 2, following the same step as
        ''' ProfileGeneric.ObjectNames.
        ''' </summary>
        Public ReadOnly Property SN_SapAssignmentList() As Cosem.ObjectName
            Get
                Dim SN As New Cosem.ObjectName
                SN.Value = BaseName.Value + &H8S
                Return SN
            End Get
        End Property

        ''' <summary>
        ''' Only attribute 2, the assignment list, is read. It is addressed by short name here and
        ''' by logical name in GetAttributeDescriptors.
        ''' </summary>
        Friend Overloads Overrides Function GetSubPDUs() As List(Of AccessRequest)
            Dim ris As New List(Of AccessRequest)
            Dim sp As New AccessRequest
            sp.SetSubPdu(SN_SapAssignmentList)
            ris.Add(sp)
            Return ris
        End Function

        Friend Overloads Overrides Function GetAttributeDescriptors() As List(Of AttributeDescriptor)
            Dim ris As New List(Of AttributeDescriptor)
            ris.Add(New AttributeDescriptor(LogicalName, ClassID, &H2S))
            Return ris
        End Function
    End Class

    ''' <summary>
    ''' Plain pair of scaler and unit; the parameterless constructor leaves scaler 0 and unit
    ''' NotDefined.
    ''' </summary>
    Public Class ScalerUnit
        Private mScaler As Integer = 0
        Private mUnit As Units = Units.NotDefined

        Public Sub New()
        End Sub

        Public Sub New(ByVal scaler As Integer, ByVal unit As Units)
            mScaler = scaler
            mUnit = unit
        End Sub

        Public Property Scaler() As Integer
            Get
                Return mScaler
            End Get
            Set(ByVal value As Integer)
                mScaler = value
            End Set
        End Property

        Public Property Unit() As Units
            Get
                Return mUnit
            End Get
            Set(ByVal value As Units)
                mUnit = value
            End Set
        End Property
    End Class

End Namespace
