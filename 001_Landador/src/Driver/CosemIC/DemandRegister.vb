' Models a demand-register object holding current and last average values and a scaler/unit. It
' derives each attribute's short name from the base name. It also builds two parallel lists:
' short-name access requests and logical-name attribute descriptors for attributes 2, 3 and 4,
' kept in the same order so the caller can pair each reply with its attribute.
Imports Landador.Driver.Cosem

Namespace Driver.CosemIC
Public Class DemandRegister
    Inherits BaseIC

    Public Sub New()
        ' Sets the class ID that GetAttributeDescriptors passes into every descriptor, so it must
        ' be set before any descriptor list is built.
        mClassID = ClassID.DemandRegister
    End Sub

    Private _currentAverageValue As SubPDU
    Private _lastAverageValue As SubPDU
    ''' <summary>
    ''' Created with the object and exposed read-only, so callers fill in this same instance instead
    ''' of assigning a new one.
    ''' </summary>
    Private _scalerUnit As New ScalerUnit()

    Public Property CurrentAverageValue() As SubPDU
        Get
            Return _currentAverageValue
        End Get
        Set(ByVal value As SubPDU)
            _currentAverageValue = value
        End Set
    End Property

    Public Property LastAverageValue() As SubPDU
        Get
            Return _lastAverageValue
        End Get
        Set(ByVal value As SubPDU)
            _lastAverageValue = value
        End Set
    End Property

    Public ReadOnly Property ScalerUnit() As ScalerUnit
        Get
            Return _scalerUnit
        End Get
    End Property

    Public ReadOnly Property SN_CurrentAverageValue() As ObjectName
        Get
            Dim SN As New ObjectName
            ' Attribute n sits at BaseName + (n - 1) * 8, and multiplication binds first. With
            ' BaseName 200 this gives 208, then 216 and 224 in the next two properties.
            SN.Value = BaseName.Value + 1 * 8
            Return SN
        End Get
    End Property

    Public ReadOnly Property SN_LastAverageValue() As ObjectName
        Get
            Dim SN As New ObjectName
            SN.Value = BaseName.Value + 2 * 8
            Return SN
        End Get
    End Property

    Public ReadOnly Property SN_ScalerUnit() As ObjectName
        Get
            Dim SN As New ObjectName
            SN.Value = BaseName.Value + 3 * 8
            Return SN
        End Get
    End Property

    ''' <summary>
    ''' Entries are added in attribute order (current, last, scaler). A result list matched against
    ''' GetAttributeDescriptors depends on this index-for-index order.
    ''' </summary>
    Friend Overrides Function GetSubPDUs() As List(Of AccessRequest)
        Dim subPDUDescriptorList As New List(Of AccessRequest)
        subPDUDescriptorList.Add(New AccessRequest(SN_CurrentAverageValue))
        subPDUDescriptorList.Add(New AccessRequest(SN_LastAverageValue))
        subPDUDescriptorList.Add(New AccessRequest(SN_ScalerUnit))
        Return subPDUDescriptorList
    End Function

    Friend Overrides Function GetAttributeDescriptors() As List(Of AttributeDescriptor)
        Dim attributeDescriptorList As New List(Of AttributeDescriptor)

        ' Same order as GetSubPDUs, so attribute 4 lines up with SN_ScalerUnit.
        attributeDescriptorList.Add(New AttributeDescriptor(LogicalName, ClassID, 2)) 'current average
        attributeDescriptorList.Add(New AttributeDescriptor(LogicalName, ClassID, 3)) 'last average
        attributeDescriptorList.Add(New AttributeDescriptor(LogicalName, ClassID, 4))

        Return attributeDescriptorList
    End Function

    Public Overrides ReadOnly Property NumberOfVariables() As Integer
        Get
            Return 2
        End Get
    End Property

End Class
End Namespace
