' Extends a register with status and capture-time attributes. It reuses the inherited value and
' scaler short names and adds two more at 3*8 and 4*8 above the base name. It then lists four
' access requests and four attribute descriptors (attributes 2 to 5) in matching order, so each
' reply lines up with its attribute.
Imports Landador.Driver.Cosem

Namespace Driver.CosemIC
Public Class ExtendedRegister
    Inherits Register

    Public Sub New()
        ' Runs after the base constructor, so this class ID is the one the descriptors carry.
        mClassID = ClassID.ExtRegister
    End Sub

    Private _status As Object 'immutable
    Private _captureTime As Date

    Public ReadOnly Property Status() As Object
        Get
            Return _status
        End Get
    End Property

    Public Property CaptureTime() As Date
        Get
            Return _captureTime
        End Get
        Set(ByVal value As Date)
            _captureTime = value
        End Set
    End Property

    Public ReadOnly Property SN_Status() As ObjectName
        Get
            Dim SN As New ObjectName
            ' With BaseName 200, status is 224 and capture time is 232.
            SN.Value = BaseName.Value + 3 * 8
            Return SN
        End Get
    End Property

    Public ReadOnly Property SN_CaptureTime() As ObjectName
        Get
            Dim SN As New ObjectName
            SN.Value = BaseName.Value + 4 * 8
            Return SN
        End Get
    End Property


    ''' <summary>
    ''' The first two entries use the short names inherited from Register. The order must match
    ''' GetAttributeDescriptors entry for entry.
    ''' </summary>
    Friend Overrides Function GetSubPDUs() As List(Of AccessRequest)
        Dim subPDUList As New List(Of AccessRequest)
        subPDUList.Add(New AccessRequest(SN_Value))
        subPDUList.Add(New AccessRequest(SN_ScalerUnit))
        subPDUList.Add(New AccessRequest(SN_Status))
        subPDUList.Add(New AccessRequest(SN_CaptureTime))

        Return subPDUList
    End Function

    Friend Overrides Function GetAttributeDescriptors() As List(Of AttributeDescriptor)
        Dim attributeList As New List(Of AttributeDescriptor)

        With attributeList
            .Add(New AttributeDescriptor(LogicalName, ClassID, 2))      'Value
            .Add(New AttributeDescriptor(LogicalName, ClassID, 3))      'Scaler and unit
            .Add(New AttributeDescriptor(LogicalName, ClassID, 4))      'Status
            .Add(New AttributeDescriptor(LogicalName, ClassID, 5))      'CaptureTime
        End With

        Return attributeList
    End Function
End Class
End Namespace
