Namespace Driver.CosemIC

    ''' <summary>
    ''' access_rights of an object_list element: the access of each attribute.
    ''' </summary>
    Public Class AccessRight
        ''' <summary>
        ''' Created with the object and never replaced, so the list is never Nothing; items are
        ''' added to it through AttributeAccessList rather than by assigning a new list.
        ''' </summary>
        Private ReadOnly mAttributeAccessList As New List(Of AttributeAccessItem)

        Public Sub New()
        End Sub

        ''' <summary>
        ''' One item per attribute, attribute 1 first.
        ''' </summary>
        Public ReadOnly Property AttributeAccessList() As List(Of AttributeAccessItem)
            Get
                ' Hands out the live list, not a copy, so whatever a caller adds, removes or
                ' reorders changes this object directly.
                Return mAttributeAccessList
            End Get
        End Property
    End Class

    ''' <summary>
    ''' attribute_access_item: attribute id and its access mode.
    ''' </summary>
    Public Class AttributeAccessItem
        ''' <summary>
        ''' SByte, so ids run from -128 to 127; the parameterless constructor leaves it 0 and
        ''' mAccessMode at NoAccess, the enum's zero value.
        ''' </summary>
        Private mAttributeID As SByte
        Private mAccessMode As AccessMode

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Stores both values as given, with no check that the id is positive or that the mode is a
        ''' defined AccessMode member.
        ''' </summary>
        Public Sub New(ByVal attributeID As SByte, ByVal accessMode As AccessMode)
            mAttributeID = attributeID
            mAccessMode = accessMode
        End Sub

        Public Property AttributeID() As SByte
            Get
                Return mAttributeID
            End Get
            Set(ByVal value As SByte)
                mAttributeID = value
            End Set
        End Property

        Public Property AccessMode() As AccessMode
            Get
                Return mAccessMode
            End Get
            Set(ByVal value As AccessMode)
                mAccessMode = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' asso_list element of the SAP assignment: a SAP and the logical device name.
    ''' </summary>
    Public Class AssignmentElement
        Private mSap As UShort
        ''' <summary>
        ''' Starts as an empty string, but both the constructor and the setter store Nothing as
        ''' given, so a reader cannot rely on it being non-null.
        ''' </summary>
        Private mLogicalDeviceName As String = String.Empty

        Public Sub New()
        End Sub

        Public Sub New(ByVal sap As UShort, ByVal logicalDeviceName As String)
            mSap = sap
            mLogicalDeviceName = logicalDeviceName
        End Sub

        Public Property Sap() As UShort
            Get
                Return mSap
            End Get
            Set(ByVal value As UShort)
                mSap = value
            End Set
        End Property

        Public Property LogicalDeviceName() As String
            Get
                Return mLogicalDeviceName
            End Get
            Set(ByVal value As String)
                mLogicalDeviceName = value
            End Set
        End Property
    End Class

End Namespace
