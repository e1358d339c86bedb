' Holds one entry of a COSEM object list: the object's class, logical name, base name, access
' rights and the attribute currently of interest, together with a live interface-class instance
' that stores the attribute values read from a meter. Setting ClassID builds that instance from
' the BaseName and LogicalName already set. ApplyValues then takes a batch of get results in a
' fixed per-class order, stores them in the instance, and calls EvaluateValue. EvaluateValue turns
' the stored attribute chosen by AttributeID into Value, ValueString and a display data type.
' Changing AttributeID re-runs EvaluateValue, so the same read data can be shown for another
' attribute without a new read.
Imports System.ComponentModel
Imports Landador.Driver.Cosem
Imports Landador.Driver.Cosem.Data

Namespace Driver.CosemIC
Public Class ObjectListElement
    ''' <summary>
    ''' Copied into the class instance only at the moment ClassID is assigned.
    ''' </summary>
    Private m_BaseName As UInt16
    Private m_ClassID As UInt16
    Private m_Version As Byte
    Private m_LogicalName As OctetString
    Private m_AccessRight As AccessRight
    Private m_Description As String
    ''' <summary>
    ''' Type of the attribute as received in the get result; EvaluateValue may override it for
    ''' attributes whose type it fixes itself.
    ''' </summary>
    Private m_DataType As DataType
    ''' <summary>
    ''' Type exposed through DataType for display; it differs from m_DataType when a register value
    ''' is scaled to Float64 or a uniform sequence is shown as a typed array.
    ''' </summary>
    Private m_VisibleDataType As DataType
    ''' <summary>
    ''' Created by the ClassID setter and Nothing for any class ID that setter does not handle;
    ''' ApplyValues and EvaluateValue store and read all attribute values here.
    ''' </summary>
    Private m_ClassInstance As BaseIC
    Private m_Unit As String = String.Empty
    ''' <summary>
    ''' Filled by EvaluateValue together with m_Value; both keep their previous contents whenever
    ''' evaluation returns early.
    ''' </summary>
    Private m_ValueString As String = String.Empty
    Private m_Value As Object = Nothing
    ''' <summary>
    ''' Defaults to attribute 2, so a fresh element evaluates that attribute until another ID is
    ''' assigned.
    ''' </summary>
    Private m_AttributeID As Integer = 2

    Public Sub New()
        m_LogicalName = New OctetString
        ' Sets the default logical name through the OctetString's string form.
        m_LogicalName.ValueString = StringResolver.ResolveString(-1299209590)
        ' Written to the field directly, bypassing the LogicalName setter, so construction does no
        ' description lookup.
        m_Description = String.Empty
    End Sub
     
    Public Property BaseName() As UInt16
        Get
            Return m_BaseName
        End Get
        Set(ByVal value As UInt16)
            m_BaseName = value
        End Set
    End Property
     
    Public Property LogicalName() As OctetString
        Get
            Return m_LogicalName
        End Get
        Set(ByVal value As OctetString)
            m_LogicalName = value
            ' Every assignment also refreshes Description from the OBIS configuration, which keeps
            ' Description in step with the name; the class instance made earlier by ClassID is not
            ' given the new name.
            m_Description = Application2.ObisConfig.ObisCodes.GetObisDescription(m_LogicalName)
        End Set
    End Property

    Public Property ClassID() As UInt16
        Get
            Return m_ClassID
        End Get
        Set(ByVal value As UInt16)
            ' Assigning a class ID always replaces m_ClassInstance, so any values already applied
            ' are dropped; BaseName and LogicalName must be set beforehand because their current
            ' values are copied into the new instance here.
            m_ClassID = value
            Select Case m_ClassID
                Case Landador.Driver.CosemIC.ClassID.Data
                    Dim ld As New Data
                    ld.LogicalName = m_LogicalName
                    ld.BaseName.Value = m_BaseName
                    m_ClassInstance = ld

                Case Landador.Driver.CosemIC.ClassID.Register
                    Dim lr As New Register
                    lr.LogicalName = m_LogicalName
                    lr.BaseName.Value = m_BaseName
                    m_ClassInstance = lr

                Case Landador.Driver.CosemIC.ClassID.ExtRegister
                    Dim ler As New ExtendedRegister
                    ler.LogicalName = m_LogicalName
                    ler.BaseName.Value = m_BaseName
                    m_ClassInstance = ler

                Case Landador.Driver.CosemIC.ClassID.DemandRegister
                    Dim ldr As New DemandRegister
                    ldr.LogicalName = m_LogicalName
                    ldr.BaseName.Value = m_BaseName
                    m_ClassInstance = ldr

                Case Landador.Driver.CosemIC.ClassID.IECLocalPortSetup
                    Dim lps As New IecLocalPortSetup
                    lps.LogicalName = m_LogicalName
                    lps.BaseName.Value = m_BaseName
                    m_ClassInstance = lps

                Case Landador.Driver.CosemIC.ClassID.Clock
                    Dim lc As New Clock
                    lc.LogicalName = m_LogicalName
                    lc.BaseName.Value = m_BaseName
                    m_ClassInstance = lc

                Case Landador.Driver.CosemIC.ClassID.ProfileGeneric
                    Dim lpg As New ProfileGeneric
                    lpg.LogicalName = m_LogicalName
                    lpg.BaseName.Value = m_BaseName
                    m_ClassInstance = lpg

                ' Unhandled class IDs leave no instance, which makes EvaluateValue do nothing and
                ' IsManaged return False.
                Case Else
                    m_ClassInstance = Nothing
            End Select
        End Set
    End Property

    Public Property Version() As Byte
        Get
            Return m_Version
        End Get
        Set(ByVal value As Byte)
            m_Version = value
        End Set
    End Property

    Public Property AccessRight() As AccessRight
        Get
            Return m_AccessRight
        End Get
        Set(ByVal value As AccessRight)
            m_AccessRight = value
        End Set
    End Property

    ''' <summary>
    ''' Without access rights the attribute is reported as read-only; otherwise the mode is taken
    ''' from entry 1 of the attribute access list for every class ID.
    ''' </summary>
    Public ReadOnly Property AttributeAccessMode() As AccessMode
        Get
            If m_AccessRight Is Nothing Then
                Return AccessMode.ReadOnly
            Else
                With m_AccessRight
                    Select Case m_ClassID
                        Case Landador.Driver.CosemIC.ClassID.Data, Landador.Driver.CosemIC.ClassID.Clock
                            Return .AttributeAccessList(1).AccessMode

                        Case Landador.Driver.CosemIC.ClassID.Register
                            Return .AttributeAccessList(1).AccessMode

                        Case Else
                            Return .AttributeAccessList(1).AccessMode
                    End Select
                End With
            End If
        End Get
    End Property

    Public ReadOnly Property Description() As String
        Get
            Return m_Description
        End Get
    End Property

    Public ReadOnly Property ClassIDToString() As String
        Get
            ' A known class ID is shown by its enum name; any other number is shown as its decimal
            ' text.
            If [Enum].IsDefined(GetType(Landador.Driver.CosemIC.ClassID), m_ClassID) Then
                Return CType(m_ClassID, Landador.Driver.CosemIC.ClassID).ToString
            Else
                Return (m_ClassID.ToString)
            End If
        End Get
    End Property

    Public ReadOnly Property ClassInstance() As Landador.Driver.CosemIC.BaseIC
        Get
            Return m_ClassInstance
        End Get
    End Property

    ''' <summary>
    ''' Returns the display type, not the received type; the received type is exposed separately as
    ''' InternalDataType.
    ''' </summary>
    Public Property DataType() As Landador.Driver.Cosem.Data.DataType
        Get
            Return m_VisibleDataType
        End Get
        Set(ByVal value As Landador.Driver.Cosem.Data.DataType)
            m_VisibleDataType = value
        End Set
    End Property

    Public Property InternalDataType() As Landador.Driver.Cosem.Data.DataType
        Get
            Return m_DataType
        End Get
        Set(ByVal value As Landador.Driver.Cosem.Data.DataType)
            m_DataType = value
        End Set
    End Property

    Public Property Unit() As String
        Get
            Return m_Unit
        End Get
        Set(ByVal value As String)
            m_Unit = value
        End Set
    End Property

    Public Property ValueString() As String
        Get
            Return m_ValueString
        End Get
        Set(ByVal value As String)
            m_ValueString = value
        End Set
    End Property

    ''' <summary>
    ''' Excluded from XML serialization, so Clone does not carry the value object across;
    ''' ValueString is serialized and does carry the text.
    ''' </summary>
    <Xml.Serialization.XmlIgnore()> Public Property Value() As Object
        Get
            Return m_Value
        End Get
        Set(ByVal vValue As Object)
            m_Value = vValue
        End Set
    End Property

    Public Property AttributeID() As Integer
        Get
            Return m_AttributeID
        End Get
        Set(ByVal vAttributeID As Integer)
            ' The new ID is stored before evaluation, so even when EvaluateValue throws and the
            ' exception is swallowed, the element refers to the new attribute while Value and
            ' ValueString may still describe the previous one.
            m_AttributeID = vAttributeID
            Try
                EvaluateValue()
            Catch ex As Exception

            End Try

        End Set
    End Property

    Public ReadOnly Property AttributeIDToString() As String
        Get
            ' Looks up a configured row keyed by class ID and attribute ID and shows its OBIS
            ' text; when no row matches, the plain number is returned instead, for example "2".
            Dim lo As ObisDS.PageRow = Application2.ObisConfig.ObisDS.GetPageTable().GetObisDatasbyID(CInt(m_ClassID), m_AttributeID)
            If Not (lo Is Nothing) Then
                Return lo.ObisStr
            End If
            Return m_AttributeID.ToString
        End Get
    End Property

    ''' <summary>
    ''' Derives m_Value, m_ValueString and m_VisibleDataType from the class instance for the current
    ''' class and attribute ID, and for some attributes also overwrites m_DataType. It does nothing
    ''' without an instance or after a failed access result, so stale values remain visible in those
    ''' cases.
    ''' </summary>
    Private Sub EvaluateValue()
        If Not (m_ClassInstance Is Nothing) Then
            If Not (m_ClassInstance.ErrorResult = DataAccessResult.DataAccessResultValues.Success) Then
                Return
            End If
            Select Case m_ClassID
                Case Landador.Driver.CosemIC.ClassID.Clock
                    With CType(m_ClassInstance, Clock)
                        If Not (.Time Is Nothing) Then
                            m_ValueString = .Time.ToString
                            m_Value = .Time.GetValue
                        End If
                        m_VisibleDataType = m_DataType
                    End With
                ' Only attributes 4, 5, 7 and 8 produce a value; for any other attribute ID the
                ' previous value and text are kept while the visible type is reset to m_DataType.
                Case Landador.Driver.CosemIC.ClassID.ProfileGeneric
                    With CType(m_ClassInstance, ProfileGeneric)
                        Select Case m_AttributeID
                            Case 4
                                m_DataType = DataType.TypeUnsigned32
                                m_ValueString = .CapturePeriod.ToString
                                m_Value = .CapturePeriod
                            Case 5
                                m_DataType = DataType.TypeUnsigned8
                                m_ValueString = .SortMethod.ToString
                                m_Value = .SortMethod
                            Case 7
                                m_DataType = DataType.TypeUnsigned32
                                m_ValueString = .EntriesInUse.ToString
                                m_Value = .EntriesInUse
                            Case 8
                                m_DataType = DataType.TypeUnsigned32
                                m_ValueString = .ProfileEntries.ToString
                                m_Value = .ProfileEntries
                        End Select
                        m_VisibleDataType = m_DataType
                    End With
                Case Landador.Driver.CosemIC.ClassID.Data
                    With CType(m_ClassInstance, Data)
                        ' A sequence whose elements all share one integer type is flattened into a
                        ' typed .NET array. For example, three Unsigned16 elements 1, 2 and 3
                        ' become a UInt16 array with visible type ArrayUnsigned16. Empty, mixed or
                        ' non-integer sequences fall through to the generic ToString handling
                        ' below.
                        If (m_DataType = DataType.SequenceStructure) OrElse (m_DataType = DataType.SequenceArray) Then
                            Dim lsa As SequenceArray = .Value
                            If lsa.Elements.Count > 0 Then
                                Dim lisSameTypes As Boolean = True
                                ' The first element's type is the reference; the loop stops at the
                                ' first element that differs from it.
                                Dim ldatType = lsa.Elements(0).Type
                                For Each lf As Cosem.Data In lsa.Elements
                                    If Not (lf.Type = ldatType) Then
                                        lisSameTypes = False
                                        Exit For
                                    End If
                                Next
                                If lisSameTypes Then
                                    Select Case ldatType
                                        Case DataType.TypeUnsigned8
                                            m_VisibleDataType = DataType.ArrayUnsigned8
                                            Dim larr As New List(Of Byte)
                                            For Each lf As Cosem.Data In lsa.Elements
                                                larr.Add(CType(lf.Value, TypeUnsigned8).Value)
                                            Next
                                            ' Each typed branch returns immediately, so the
                                            ' generic assignment below, which would reset the
                                            ' visible type to m_DataType, is skipped.
                                            m_Value = larr.ToArray
                                            m_ValueString = TextFormatter.ToText(m_Value)
                                            Return
                                        Case DataType.TypeUnsigned16
                                            m_VisibleDataType = DataType.ArrayUnsigned16
                                            Dim larr As New List(Of UInt16)
                                            For Each lf As Cosem.Data In lsa.Elements
                                                larr.Add(CType(lf.Value, TypeUnsigned16).Value)
                                            Next
                                            m_Value = larr.ToArray
                                            m_ValueString = TextFormatter.ToText(m_Value)
                                            Return
                                        Case DataType.TypeUnsigned32
                                            m_VisibleDataType = DataType.ArrayUnsigned32
                                            Dim larr As New List(Of UInt32)
                                            For Each lf As Cosem.Data In lsa.Elements
                                                larr.Add(CType(lf.Value, TypeUnsigned32).Value)
                                            Next
                                            m_Value = larr.ToArray
                                            m_ValueString = TextFormatter.ToText(m_Value)
                                            Return
                                        Case DataType.TypeUnsigned64
                                            m_VisibleDataType = DataType.ArrayUnsigned64
                                            Dim larr As New List(Of UInt64)
                                            For Each lf As Cosem.Data In lsa.Elements
                                                larr.Add(CType(lf.Value, TypeUnsigned64).Value)
                                            Next
                                            m_Value = larr.ToArray
                                            m_ValueString = TextFormatter.ToText(m_Value)
                                            Return
                                        Case DataType.TypeInteger8
                                            m_VisibleDataType = DataType.ArrayInteger8
                                            Dim larr As New List(Of SByte)
                                            For Each lf As Cosem.Data In lsa.Elements
                                                larr.Add(CType(lf.Value, TypeInteger8).Value)
                                            Next
                                            m_Value = larr.ToArray
                                            m_ValueString = TextFormatter.ToText(m_Value)
                                            Return
                                        Case DataType.TypeInteger16
                                            m_VisibleDataType = DataType.ArrayInteger16
                                            Dim larr As New List(Of Int16)
                                            For Each lf As Cosem.Data In lsa.Elements
                                                larr.Add(CType(lf.Value, TypeInteger16).Value)
                                            Next
                                            m_Value = larr.ToArray
                                            m_ValueString = TextFormatter.ToText(m_Value)
                                            Return
                                        Case DataType.TypeInteger32
                                            m_VisibleDataType = DataType.ArrayInteger32
                                            Dim larr As New List(Of Int32)
                                            For Each lf As Cosem.Data In lsa.Elements
                                                larr.Add(CType(lf.Value, TypeInteger32).Value)
                                            Next
                                            m_Value = larr.ToArray
                                            m_ValueString = TextFormatter.ToText(m_Value)
                                            Return
                                        Case DataType.TypeInteger64
                                            m_VisibleDataType = DataType.ArrayInteger64
                                            Dim larr As New List(Of Int64)
                                            For Each lf As Cosem.Data In lsa.Elements
                                                larr.Add(CType(lf.Value, TypeInteger64).Value)
                                            Next
                                            m_Value = larr.ToArray
                                            m_ValueString = TextFormatter.ToText(m_Value)
                                            Return
                                        Case Else
                                            ' Sequences of other element types are left to the
                                            ' generic text form below.
                                            lisSameTypes = False
                                    End Select
                                End If
                            End If
                        End If

                        If Not (.Value Is Nothing) Then
                            m_ValueString = .Value.ToString
                            m_Value = .Value.GetValue
                        End If
                        m_VisibleDataType = m_DataType
                    End With
                Case Landador.Driver.CosemIC.ClassID.Register, Landador.Driver.CosemIC.ClassID.ExtRegister
                    ' ExtRegister is evaluated through the Register view of the instance, so its
                    ' value and scaler are read the same way as a plain register.
                    With CType(m_ClassInstance, Register)
                        ' A nonzero scaler counts as True, so only a real scaling produces a
                        ' Float64. For example, a raw value of 1234 with scaler -2 gives 1234 ×
                        ' 10^-2 = 12.34; with scaler 0 the raw value and received type are kept.
                        If (.ScalerUnit.Scaler) Then
                            m_Value = CDbl(.Value.GetValue) * (10 ^ .ScalerUnit.Scaler)
                            m_ValueString = m_Value.ToString
                            m_VisibleDataType = DataType.TypeFloat64
                        Else
                            If Not (.Value Is Nothing) Then
                                m_ValueString = .Value.ToString
                                m_Value = .Value.GetValue
                            End If
                            m_VisibleDataType = m_DataType
                        End If
                    End With
                Case Landador.Driver.CosemIC.ClassID.DemandRegister
                    With CType(m_ClassInstance, DemandRegister)
                        Dim ltd As SubPDU
                        ' Attribute 3 selects the last average value; every other attribute ID
                        ' shows the current average, with the same scaler rule as registers.
                        If m_AttributeID = 3 Then
                            ltd = .LastAverageValue
                        Else
                            ltd = .CurrentAverageValue
                        End If
                        If (.ScalerUnit.Scaler) Then
                            m_Value = CDbl(ltd.GetValue) * (10 ^ .ScalerUnit.Scaler)
                            m_ValueString = m_Value.ToString
                            m_VisibleDataType = DataType.TypeFloat64
                        Else
                            m_ValueString = ltd.ToString
                            m_Value = ltd.GetValue
                            m_VisibleDataType = m_DataType
                        End If
                    End With
                Case Landador.Driver.CosemIC.ClassID.IECLocalPortSetup
                    With CType(m_ClassInstance, IecLocalPortSetup)
                        ' Attributes 3 to 6 select baud rate, proposed baud rate, response time
                        ' and device address; any other ID, including the default 2, shows the
                        ' mode.
                        Select Case (m_AttributeID)
                            Case 3
                                m_ValueString = .Baudrate.ToString
                                m_Value = .Baudrate
                                m_VisibleDataType = DataType.TypeEnum

                            Case 4
                                m_ValueString = .ProposedBaudrate.ToString
                                m_Value = .ProposedBaudrate
                                m_VisibleDataType = DataType.TypeEnum

                            Case 5
                                m_ValueString = .ResponseTime.ToString
                                m_Value = .ResponseTime
                                m_VisibleDataType = DataType.TypeEnum

                            Case 6
                                ' The device address was stored as text, so both the received and
                                ' display types are forced to VisibleString.
                                m_DataType = DataType.VisibleString
                                m_VisibleDataType = DataType.VisibleString
                                m_ValueString = .DeviceAddress.ToString
                                m_Value = .DeviceAddress

                            Case Else
                                m_ValueString = .Mode.ToString
                                m_Value = .Mode
                                m_VisibleDataType = DataType.TypeEnum
                        End Select
                    End With

                Case Else
                    m_ValueString = String.Empty
                    m_Value = String.Empty
                    m_VisibleDataType = DataType.VisibleString
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Copies scaler and unit from a structure result into the register's ScalerUnit: element 0 is
    ''' read as a signed 8-bit scaler and element 1 as an enum byte for the unit. A unit byte
    ''' outside the Units enum becomes NotDefined with empty unit text. A non-structure result
    ''' resets the scaler to 0, which later makes EvaluateValue skip scaling.
    ''' </summary>
    Private Sub GetScalerUnitFromData(ByVal vDataObject As Cosem.Data)
        Dim lsu As ScalerUnit = Nothing
        Select Case m_ClassID
            Case Landador.Driver.CosemIC.ClassID.Register, Landador.Driver.CosemIC.ClassID.ExtRegister
                lsu = CType(m_ClassInstance, Register).ScalerUnit
            Case Landador.Driver.CosemIC.ClassID.DemandRegister
                lsu = CType(m_ClassInstance, DemandRegister).ScalerUnit
        End Select
        If vDataObject.Value.GetType Is GetType(SequenceStructure) Then
            Dim seq As SequenceStructure = CType(vDataObject.Value, SequenceStructure)
            lsu.Scaler = CType(seq.Elements(0).Value, TypeInteger8).Value
            Dim li As Byte = CType(seq.Elements(1).Value, TypeEnum).Value
            If [Enum].IsDefined(GetType(Units), li) Then
                lsu.Unit = CType(li, Units)
                m_Unit = lsu.Unit.ToString
            Else
                lsu.Unit = Units.NotDefined
                m_Unit = String.Empty
            End If
        Else
            lsu.Scaler = 0
            lsu.Unit = Units.NotDefined
            m_Unit = String.Empty
        End If
    End Sub

    ''' <summary>
    ''' Decodes an octet string result as a date-time and stores it as the extended register's
    ''' capture time; any failure in the cast or the decode is swallowed and leaves the capture time
    ''' unchanged.
    ''' </summary>
    Private Sub GetCaptureTimeFromData(ByVal vDataObject As Cosem.Data)
        Try
            Dim ls As OctetString = CType(vDataObject.Value, OctetString)
            Dim ler As ExtendedRegister = CType(m_ClassInstance, ExtendedRegister)
            Dim ldat As New List(Of Byte)
            ' The bytes are copied into a list because TypeDateTime is built from a List(Of Byte).
            ldat.AddRange(ls.Value)
            ler.CaptureTime = New TypeDateTime(ldat).Value
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Returns True when a result may be applied. Once the instance holds a non-success result,
    ''' every later call returns False, so one failed attribute makes the rest of the batch be
    ''' skipped while the caller still removes their entries. A result without an access result
    ''' counts as success; otherwise its access result is recorded on the instance.
    ''' </summary>
    Private Function GetDataErrorResult(ByVal vData As GetDataResultPdu) As Boolean
        If Not (m_ClassInstance.ErrorResult = DataAccessResult.DataAccessResultValues.Success) Then
            Return False
        End If
        With vData
            If .AccessResult Is Nothing Then
                Return True
            Else
                m_ClassInstance.ErrorResult = .AccessResult.Value
                Return (m_ClassInstance.ErrorResult = DataAccessResult.DataAccessResultValues.Success)
            End If
        End With
    End Function

    ''' <summary>
    ''' Consumes results from the front of vData in the attribute order expected for the class: Data
    ''' and Clock take one, Register two, DemandRegister three, ExtRegister four, IECLocalPortSetup
    ''' five and ProfileGeneric six. The caller must supply them in that order, and the class
    ''' instance must exist, meaning ClassID was set to a handled class. Entries are removed even
    ''' when skipped, so a caller can pass one list holding the results for several elements in
    ''' sequence.
    ''' </summary>
    Friend Sub ApplyValues(ByVal vData As List(Of GetDataResultPdu))
        ' Clears any error from a previous read so this batch starts fresh for GetDataErrorResult.
        m_ClassInstance.ErrorResult = DataAccessResult.DataAccessResultValues.Success
        Select Case m_ClassID
            Case Landador.Driver.CosemIC.ClassID.Data
                If (GetDataErrorResult(vData.Item(0))) Then
                    m_DataType = vData.Item(0).DataValue.Type
                    m_VisibleDataType = vData.Item(0).DataValue.Type
                    CType(m_ClassInstance, Data).Value = vData.Item(0).DataValue.Value
                End If
                vData.RemoveAt(0)

            Case Landador.Driver.CosemIC.ClassID.ProfileGeneric
                With CType(m_ClassInstance, ProfileGeneric)
                    If (GetDataErrorResult(vData.Item(0))) Then
                        ' Each capture object is rebuilt from the raw bytes of its structure,
                        ' replacing the whole previous list.
                        Dim lsa As SequenceArray = vData.Item(0).DataValue.Value
                        .CaptureObjects.Clear()
                        Dim lco As CaptureObject
                        For Each ld As Cosem.Data In lsa.Elements
                            lco = New CaptureObject(CType(ld.Value, SequenceStructure).Bytes)
                            .CaptureObjects.Add(lco)
                        Next
                    End If
                    vData.RemoveAt(0)

                    If (GetDataErrorResult(vData.Item(0))) Then
                        .CapturePeriod = CType(vData.Item(0).DataValue.Value, TypeUnsigned32).Value
                    End If
                    vData.RemoveAt(0)

                    If (GetDataErrorResult(vData.Item(0))) Then
                        .SortMethod = CType(vData.Item(0).DataValue.Value.GetValue, ProfileGeneric.SortType)
                    End If
                    vData.RemoveAt(0)

                    If (GetDataErrorResult(vData.Item(0))) Then
                        .SortObject = New CaptureObject(CType(vData.Item(0).DataValue.Value, SequenceStructure).Bytes)
                    End If
                    vData.RemoveAt(0)

                    If (GetDataErrorResult(vData.Item(0))) Then
                        .EntriesInUse = CType(vData.Item(0).DataValue.Value, TypeUnsigned32).Value
                    End If
                    vData.RemoveAt(0)

                    If (GetDataErrorResult(vData.Item(0))) Then
                        .ProfileEntries = CType(vData.Item(0).DataValue.Value, TypeUnsigned32).Value
                    End If
                    vData.RemoveAt(0)
                End With

            Case Landador.Driver.CosemIC.ClassID.Clock
                If (GetDataErrorResult(vData.Item(0))) Then
                    m_DataType = vData.Item(0).DataValue.Type
                    m_VisibleDataType = vData.Item(0).DataValue.Type
                    CType(m_ClassInstance, Clock).Time = vData.Item(0).DataValue.Value
                End If
                vData.RemoveAt(0)

            Case Landador.Driver.CosemIC.ClassID.Register
                If (GetDataErrorResult(vData.Item(0))) Then
                    m_DataType = vData.Item(0).DataValue.Type
                    m_VisibleDataType = vData.Item(0).DataValue.Type
                    CType(m_ClassInstance, Data).Value = vData.Item(0).DataValue.Value
                End If
                vData.RemoveAt(0)
                ' The scaler is only read when the value read succeeded; a failed scaler read
                ' falls back to scaler 0 and unit NotDefined and resets the error to Success, so
                ' the raw value still gets evaluated.
                If (m_ClassInstance.ErrorResult = DataAccessResult.DataAccessResultValues.Success) Then
                    If (GetDataErrorResult(vData.Item(0))) Then
                        GetScalerUnitFromData(vData.Item(0).DataValue)
                    Else
                        With CType(m_ClassInstance, Register).ScalerUnit
                            .Scaler = 0
                            .Unit = Units.NotDefined
                            m_Unit = String.Empty
                        End With
                        m_ClassInstance.ErrorResult = DataAccessResult.DataAccessResultValues.Success
                    End If
                End If
                vData.RemoveAt(0)

            Case Landador.Driver.CosemIC.ClassID.ExtRegister
                If (GetDataErrorResult(vData.Item(0))) Then
                    m_DataType = vData.Item(0).DataValue.Type
                    m_VisibleDataType = vData.Item(0).DataValue.Type
                    CType(m_ClassInstance, Data).Value = vData.Item(0).DataValue.Value
                End If
                vData.RemoveAt(0)
                If (m_ClassInstance.ErrorResult = DataAccessResult.DataAccessResultValues.Success) Then
                    If (GetDataErrorResult(vData.Item(0))) Then
                        GetScalerUnitFromData(vData.Item(0).DataValue)
                    Else
                        With CType(m_ClassInstance, Register).ScalerUnit
                            .Scaler = 0
                            .Unit = Units.NotDefined
                            m_Unit = String.Empty
                        End With
                        m_ClassInstance.ErrorResult = DataAccessResult.DataAccessResultValues.Success
                    End If
                End If
                ' Consumes the scaler entry and then one further entry without reading it, so that
                ' the next entry is the one passed to GetCaptureTimeFromData.
                vData.RemoveAt(0)
                vData.RemoveAt(0)
                If (GetDataErrorResult(vData.Item(0))) Then
                    GetCaptureTimeFromData(vData.Item(0).DataValue)
                End If
                vData.RemoveAt(0)

            Case Landador.Driver.CosemIC.ClassID.DemandRegister
                ' The current average comes first and the last average second; if the first fails,
                ' the second is skipped as well through the sticky error result.
                If (GetDataErrorResult(vData.Item(0))) Then
                    m_DataType = vData.Item(0).DataValue.Type
                    m_VisibleDataType = vData.Item(0).DataValue.Type
                    CType(m_ClassInstance, DemandRegister).CurrentAverageValue = vData.Item(0).DataValue.Value
                End If
                vData.RemoveAt(0)
                If (GetDataErrorResult(vData.Item(0))) Then
                    CType(m_ClassInstance, DemandRegister).LastAverageValue = vData.Item(0).DataValue.Value
                End If
                vData.RemoveAt(0)
                If (m_ClassInstance.ErrorResult = DataAccessResult.DataAccessResultValues.Success) Then
                    If (GetDataErrorResult(vData.Item(0))) Then
                        GetScalerUnitFromData(vData.Item(0).DataValue)
                    Else
                        With CType(m_ClassInstance, DemandRegister).ScalerUnit
                            .Scaler = 0
                            .Unit = Units.NotDefined
                            m_Unit = String.Empty
                        End With
                        m_ClassInstance.ErrorResult = DataAccessResult.DataAccessResultValues.Success
                    End If
                End If
                vData.RemoveAt(0)

            Case Landador.Driver.CosemIC.ClassID.IECLocalPortSetup
                With CType(m_ClassInstance, IecLocalPortSetup)
                    If (GetDataErrorResult(vData.Item(0))) Then
                        m_DataType = vData.Item(0).DataValue.Type
                        m_VisibleDataType = vData.Item(0).DataValue.Type
                        ' The mode is taken from the decoded value and converted to the port
                        ' setup's mode enum; the next three results are converted to the baud rate
                        ' and response time enums the same way.
                        .Mode = CType(vData.Item(0).DataValue.Value.GetValue, IecLocalPortSetup.ModeType)
                    End If
                    vData.RemoveAt(0)

                    If (GetDataErrorResult(vData.Item(0))) Then
                        .Baudrate = CType(vData.Item(0).DataValue.Value.GetValue, IecLocalPortSetup.BaudrateType)
                    End If
                    vData.RemoveAt(0)

                    If (GetDataErrorResult(vData.Item(0))) Then
                        .ProposedBaudrate = CType(vData.Item(0).DataValue.Value.GetValue, IecLocalPortSetup.BaudrateType)
                    End If
                    vData.RemoveAt(0)

                    If (GetDataErrorResult(vData.Item(0))) Then
                        .ResponseTime = CType(vData.Item(0).DataValue.Value.GetValue, IecLocalPortSetup.ResponseTimeType)
                    End If
                    vData.RemoveAt(0)

                    If (GetDataErrorResult(vData.Item(0))) Then
                        Dim lad As New VisibleString
                        ' The device address arrives as an octet string, and its bytes are re-read
                        ' as a visible string to obtain text.
                        lad.Value = CType(vData.Item(0).DataValue.Value, OctetString).Value
                        .DeviceAddress = lad.ValueString
                    End If
                    vData.RemoveAt(0)
                End With
        End Select

        ' Runs after the class-specific step and any entry removals, so Value and ValueString
        ' reflect the new data for the current AttributeID.
        EvaluateValue()
    End Sub

    ''' <summary>
    ''' Makes the copy by an XML serialization round trip through memory. It therefore requires the
    ''' public parameterless constructor and carries only public read-write properties: Value and
    ''' read-only members such as ClassInstance are not copied but rebuilt by the setters that run
    ''' during deserialization.
    ''' </summary>
    Public Function Clone() As ObjectListElement
        Dim lstrmMemStream As New System.IO.MemoryStream
        Dim lxmr As New Xml.Serialization.XmlSerializer(Me.GetType)
        lxmr.Serialize(lstrmMemStream, Me)
        ' The stream must be rewound before Deserialize, otherwise reading would start at the end
        ' of the serialized data.
        lstrmMemStream.Position = 0
        Return CType(lxmr.Deserialize(lstrmMemStream), ObjectListElement)
    End Function

    ''' <summary>
    ''' Tells whether the element's value can be handled. ProfileGeneric always qualifies; the six
    ''' other handled classes qualify only for scalar received types or for sequences that
    ''' EvaluateValue turned into a typed integer array. Any unhandled class ID returns False.
    ''' </summary>
    Public ReadOnly Property IsManaged() As Boolean
        Get
            Select Case m_ClassID
                Case Landador.Driver.CosemIC.ClassID.ProfileGeneric
                    Return True

                Case Landador.Driver.CosemIC.ClassID.Clock, Landador.Driver.CosemIC.ClassID.Data, Landador.Driver.CosemIC.ClassID.ExtRegister, Landador.Driver.CosemIC.ClassID.IECLocalPortSetup, Landador.Driver.CosemIC.ClassID.Register, Landador.Driver.CosemIC.ClassID.DemandRegister
                    Select Case m_DataType
                        Case  _
                        DataType.TypeBoolean, _
                        DataType.BitString, _
                        DataType.TypeInteger32, _
                            DataType.TypeUnsigned32, _
                            DataType.OctetString, _
                            DataType.VisibleString, _
                            DataType.TypeInteger8, _
                            DataType.TypeInteger16, _
                            DataType.TypeUnsigned8, _
                            DataType.TypeUnsigned16, _
                            DataType.TypeInteger64, _
                            DataType.TypeUnsigned64, _
                            DataType.TypeEnum, _
                            DataType.TypeFloat32, _
                            DataType.TypeFloat64, _
                            DataType.TypeDateTime, _
                            DataType.TypeDate, _
                            DataType.TypeTime
                            Return True

                        Case DataType.SequenceArray, DataType.SequenceStructure
                            ' For sequences, the display type shows whether flattening succeeded;
                            ' a mixed or empty sequence keeps a non-array display type and is
                            ' rejected.
                            Select Case m_VisibleDataType
                                Case _
                            DataType.ArrayUnsigned8, _
                                 DataType.ArrayUnsigned16, _
                                 DataType.ArrayUnsigned32, _
                                 DataType.ArrayUnsigned64, _
                                 DataType.ArrayInteger8, _
                                 DataType.ArrayInteger16, _
                                 DataType.ArrayInteger32, _
                                 DataType.ArrayInteger64
                                    Return True
                                Case Else
                                    Return False
                            End Select
                        Case Else
                            Return False
                    End Select
                Case Else
                    Return False
            End Select
        End Get
    End Property

    Public Overrides Function ToString() As String
        ' Joins the class text and the attribute text with a resolved separator string.
        Return Me.ClassIDToString & StringResolver.ResolveString(-1299215972) & Me.AttributeIDToString
    End Function

End Class
End Namespace
