Imports Landador.Driver.Cosem

Namespace Driver.CosemIC
''' <summary>
''' Interface class 19 (ClassID.IECLocalPortSetup, matched without regard to case). Each attribute
''' is a plain field behind a property; GetSubPDUs and GetAttributeDescriptors request only
''' attributes 2 to 6, paired by position.
''' </summary>
Public Class IecLocalPortSetup
    Inherits BaseIC

    ''' <summary>
    ''' The implicit call to BaseIC.New runs first and creates the empty LogicalName and BaseName,
    ''' so only the class id is set here.
    ''' </summary>
    Public Sub New()
        mClassID = ClassID.IecLocalPortSetup
    End Sub

    ''' <summary>
    ''' Byte codes 0 to 2; the mode field defaults to IEC, code 0.
    ''' </summary>
    Public Enum ModeType As Byte
        IEC = 0
        HDLC = 1
        NotSpecified = 2
    End Enum

    ''' <summary>
    ''' Values are byte codes in ascending rate order, not the rates themselves. B009600 is sent as
    ''' 5 and B115200 as 9.
    ''' </summary>
    Public Enum BaudrateType As Byte
        ''' <summary>
        ''' Code 0 is also the starting value of both Baudrate and ProposedBaudrate.
        ''' </summary>
        B000300 = 0
        B000600 = 1
        B001200 = 2
        B002400 = 3
        B004800 = 4
        B009600 = 5
        B019200 = 6
        B038400 = 7
        B057600 = 8
        B115200 = 9
    End Enum

    ''' <summary>
    ''' Stored and sent as the codes 0 and 1; the digits in the names are not the value.
    ''' </summary>
    Public Enum ResponseTimeType As Byte
        RT20 = 0
        RT200 = 1
    End Enum

    ''' <summary>
    ''' Defaults are IEC mode, code 0 for both baud rates and RT20. The strings start empty rather
    ''' than Nothing.
    ''' </summary>
    Private _mode As ModeType = ModeType.IEC
    Private _baudrate As BaudrateType = BaudrateType.B000300
    Private _proposedBaudrate As BaudrateType = BaudrateType.B000300
    Private _responseTime As ResponseTimeType = ResponseTimeType.RT20
    Private _deviceAddress As String = String.Empty
    Private _passwordP1 As String = String.Empty
    Private _passwordP2 As String = String.Empty
    Private _passwordW5 As String = String.Empty

    ''' <summary>
    ''' None of the setters check their input: an enum property stores any Byte cast to its type,
    ''' even one with no named member.
    ''' </summary>
    Public Property Mode() As ModeType
        Get
            Return _mode
        End Get
        Set(value As ModeType)
            _mode = value
        End Set
    End Property

    Public Property Baudrate() As BaudrateType
        Get
            Return _baudrate
        End Get
        Set(value As BaudrateType)
            _baudrate = value
        End Set
    End Property

    Public Property ProposedBaudrate() As BaudrateType
        Get
            Return _proposedBaudrate
        End Get
        Set(value As BaudrateType)
            _proposedBaudrate = value
        End Set
    End Property

    Public Property ResponseTime() As ResponseTimeType
        Get
            Return _responseTime
        End Get
        Set(value As ResponseTimeType)
            _responseTime = value
        End Set
    End Property

    ''' <summary>
    ''' A Nothing assigned here replaces the empty-string default, as with the three password
    ''' properties.
    ''' </summary>
    Public Property DeviceAddress() As String
        Get
            Return _deviceAddress
        End Get
        Set(value As String)
            _deviceAddress = value
        End Set
    End Property

    Public Property PasswordP1() As String
        Get
            Return _passwordP1
        End Get
        Set(value As String)
            _passwordP1 = value
        End Set
    End Property

    Public Property PasswordP2() As String
        Get
            Return _passwordP2
        End Get
        Set(value As String)
            _passwordP2 = value
        End Set
    End Property

    Public Property PasswordW5() As String
        Get
            Return _passwordW5
        End Get
        Set(value As String)
            _passwordW5 = value
        End Set
    End Property

    ''' <summary>
    ''' Attribute n lives at BaseName + (n-1)*8, so mode (attribute 2) is at +8 and PasswordW5
    ''' (attribute 9) at +64.
    ''' </summary>
    Public ReadOnly Property SN_Mode() As ObjectName
        Get
            Dim SN As New ObjectName
            ' Worked example: BaseName 0xFA00 gives 0xFA08, the same value the BaseIC indexer
            ' gives for attribute 2, but computed without the And &HFFFF mask that indexer
            ' applies.
            SN.Value = BaseName.Value + 1 * 8
            Return SN
        End Get
    End Property
    Public ReadOnly Property SN_Baudrate() As ObjectName
        Get
            Dim SN As New ObjectName
            SN.Value = BaseName.Value + 2 * 8
            Return SN
        End Get
    End Property
    Public ReadOnly Property SN_ProposedBaudrate() As ObjectName
        Get
            Dim SN As New ObjectName
            ' Attribute 4 at +24: with BaseName 0xFA00 the proposed baud rate is read from 0xFA18.
            SN.Value = BaseName.Value + 3 * 8
            Return SN
        End Get
    End Property
    Public ReadOnly Property SN_ResponseTime() As ObjectName
        Get
            Dim SN As New ObjectName
            SN.Value = BaseName.Value + 4 * 8
            Return SN
        End Get
    End Property
    Public ReadOnly Property SN_DeviceAddress() As ObjectName
        Get
            Dim SN As New ObjectName
            ' Attribute 6 at +40, 0xFA28 for BaseName 0xFA00; it is the last short name GetSubPDUs
            ' requests.
            SN.Value = BaseName.Value + 5 * 8
            Return SN
        End Get
    End Property
    Public ReadOnly Property SN_PasswordP1() As ObjectName
        Get
            Dim SN As New ObjectName
            SN.Value = BaseName.Value + 6 * 8
            Return SN
        End Get
    End Property
    Public ReadOnly Property SN_PasswordP2() As ObjectName
        Get
            Dim SN As New ObjectName
            SN.Value = BaseName.Value + 7 * 8
            Return SN
        End Get
    End Property
    Public ReadOnly Property SN_PasswordW5() As ObjectName
        Get
            Dim SN As New ObjectName
            ' Attribute 9 at +64, 0xFA40 for BaseName 0xFA00, the highest offset this class
            ' computes.
            SN.Value = BaseName.Value + 8 * 8
            Return SN
        End Get
    End Property

    ''' <summary>
    ''' Only attributes 2 to 6 are requested, and the password short names are not read here. The
    ''' order is the same as in GetAttributeDescriptors.
    ''' </summary>
    Friend Overrides Function GetSubPDUs() As List(Of AccessRequest)
        Dim subPDUList As New List(Of AccessRequest)
        ' Results come back matched by position, so the first belongs to mode and the fifth to
        ' device address; reordering these adds without matching ObjectListElement.ApplyValues
        ' would put values in the wrong properties.
        subPDUList.Add(New AccessRequest(SN_Mode))
        subPDUList.Add(New AccessRequest(SN_Baudrate))
        subPDUList.Add(New AccessRequest(SN_ProposedBaudrate))
        subPDUList.Add(New AccessRequest(SN_ResponseTime))
        subPDUList.Add(New AccessRequest(SN_DeviceAddress))

        Return subPDUList
    End Function

    Friend Overrides Function GetAttributeDescriptors() As List(Of AttributeDescriptor)
        Dim attributeList As New List(Of AttributeDescriptor)

        With attributeList
            ' Uses the mClassID field directly, which holds the same value the ClassID property
            ' returns; each id 2 to 6 sits at the same index as its short-name request in
            ' GetSubPDUs.
            .Add(New AttributeDescriptor(LogicalName, mClassID, 2))      'mode
            .Add(New AttributeDescriptor(LogicalName, mClassID, 3))      'baudrate
            .Add(New AttributeDescriptor(LogicalName, mClassID, 4))      'proposedBaudrate
            .Add(New AttributeDescriptor(LogicalName, mClassID, 5))      'responseTime
            .Add(New AttributeDescriptor(LogicalName, mClassID, 6))      'deviceAddress
        End With

        Return attributeList
    End Function

    ''' <summary>
    ''' Equals the five entries in each read list above.
    ''' </summary>
    Public Overrides ReadOnly Property NumberOfVariables() As Integer
        Get
            ' Adding or removing an attribute in both lists should move this count with them,
            ' since the object list window adds this many variables for the object.
            Return 5
        End Get
    End Property

End Class
End Namespace
