Imports Landador.Driver.Cosem

Namespace Driver.CosemIC

    ''' <summary>
    ''' Base of the COSEM interface classes. An object is addressed by LogicalName (LN
    ''' referencing, GET) or by BaseName (SN referencing, READ): with SN, attribute n is at
    ''' BaseName + 8 * (n - 1).
    ''' </summary>
    Public MustInherit Class BaseIC
        Protected mClassID As ClassID
        Private mLogicalName As OctetString
        Private mBaseName As ObjectName
        Private mErrorResult As DataAccessResult.DataAccessResultValues = DataAccessResult.DataAccessResultValues.Success

#Region "Property e Costruttori"
        Public Sub New()
            mLogicalName = New OctetString
            mBaseName = New ObjectName
        End Sub

        Public ReadOnly Property ClassID() As ClassID
            Get
                Return mClassID
            End Get
        End Property

        Public Property LogicalName() As OctetString
            Get
                Return mLogicalName
            End Get
            Set(ByVal value As OctetString)
                mLogicalName = value
            End Set
        End Property

        Public Property BaseName() As ObjectName
            Get
                Return mBaseName
            End Get
            Set(ByVal value As ObjectName)
                mBaseName = value
            End Set
        End Property

        ''' <summary>
        ''' Result of the last read of this object; Success when every attribute came back.
        ''' </summary>
        Public Property ErrorResult() As DataAccessResult.DataAccessResultValues
            Get
                Return mErrorResult
            End Get
            Set(ByVal value As DataAccessResult.DataAccessResultValues)
                mErrorResult = value
            End Set
        End Property

        ''' <summary>
        ''' Short name of attribute i: BaseName + 8 * (i - 1).
        ''' </summary>
        Default Public Overridable ReadOnly Property ObjectNames(ByVal i As Integer) As ObjectName
            Get
                Dim sn As New ObjectName
                sn.Value = CUShort((CInt(BaseName.Value) + 8 * (i - 1)) And &HFFFF)
                Return sn
            End Get
        End Property

        ''' <summary>
        ''' Number of variables the object list window adds for this object, one per attribute
        ''' from attribute 2.
        ''' </summary>
        Public Overridable ReadOnly Property NumberOfVariables() As Integer
            Get
                Return 1
            End Get
        End Property
#End Region

        ''' <summary>
        ''' The READ requests (SN referencing) for the object's attributes, in the order
        ''' ObjectListElement.ApplyValues consumes the results.
        ''' </summary>
        Friend MustOverride Function GetSubPDUs() As List(Of AccessRequest)

        ''' <summary>
        ''' The GET attribute descriptors (LN referencing) for the object's attributes.
        ''' </summary>
        Friend MustOverride Function GetAttributeDescriptors() As List(Of AttributeDescriptor)
    End Class

    ''' <summary>
    ''' Base of the interface classes read through attribute 2 alone (Data, Clock): one READ
    ''' request and one GET attribute descriptor, both for attribute 2.
    ''' </summary>
    Public MustInherit Class SingleAttributeIC
        Inherits BaseIC

        ''' <summary>
        ''' Short name of attribute 2, 8 past the base name.
        ''' </summary>
        Protected Function SN_Attribute2() As ObjectName
            Dim sn As New ObjectName
            sn.Value = BaseName.Value + 8US
            Return sn
        End Function

        Friend Overrides Function GetSubPDUs() As List(Of AccessRequest)
            Dim ris As New List(Of AccessRequest)
            ris.Add(New AccessRequest(SN_Attribute2))
            Return ris
        End Function

        Friend Overrides Function GetAttributeDescriptors() As List(Of AttributeDescriptor)
            Dim ris As New List(Of AttributeDescriptor)
            ris.Add(New AttributeDescriptor(LogicalName, ClassID, 2))
            Return ris
        End Function
    End Class

    ''' <summary>
    ''' Interface class 1, Data: one value (attribute 2).
    ''' </summary>
    Public Class Data
        Inherits SingleAttributeIC

        Private mValue As SubPDU

        Public Sub New()
            MyBase.New()
            mClassID = ClassID.Data
        End Sub

        Public Property Value() As SubPDU
            Get
                Return mValue
            End Get
            Set(ByVal value As SubPDU)
                mValue = value
            End Set
        End Property

        ''' <summary>
        ''' Attribute 2 (value), 8 past the base name.
        ''' </summary>
        Public ReadOnly Property SN_Value() As ObjectName
            Get
                Return SN_Attribute2()
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Interface class 8, Clock: the time (attribute 2).
    ''' </summary>
    Public Class Clock
        Inherits SingleAttributeIC

        Private mTime As SubPDU

        Public Sub New()
            MyBase.New()
            mClassID = ClassID.Clock
        End Sub

        Public Property Time() As SubPDU
            Get
                Return mTime
            End Get
            Set(ByVal value As SubPDU)
                mTime = value
            End Set
        End Property
    End Class

End Namespace
