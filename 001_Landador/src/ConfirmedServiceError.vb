' Models a confirmed-service-error PDU as three one-byte codes: the failing service, an error
' class, and a detail code whose meaning depends on that class. The parsing constructor takes the
' three bytes off the front of the caller's list in order and checks each one against its enum.
' The class byte decides which detail enum is checked and which of the ten detail fields is
' filled. ToBytes and ToString make the same class-driven choice, so when the object is built
' through the setters, the class and its matching detail field must be kept in step.
Option Explicit On
Option Strict On

Imports System.Text
Imports Landador.Driver.Cosem

Friend NotInheritable Class ConfirmedServiceError
    Inherits Pdu

    ''' <summary>
    ''' This is the first byte of the encoded body. Only these three codes parse; any other value
    ''' raises a PduException.
    ''' </summary>
    Public Enum ConfirmedServiceErrorValues

        InitiateError = 1

        Read = 5

        Write = 6
    End Enum

    ''' <summary>
    ''' This is the second byte, the error class. It has no member for 8, so a byte of 8 is rejected
    ''' like any other unlisted value.
    ''' </summary>
    Public Enum ServiceErrorValues

        ApplicationReference = 0

        HardwareResource = 1

        VdeStateError = 2

        Service = 3

        Definition = 4

        Access = 5

        Initiate = 6

        LoadDataSet = 7

        Task = 9

        OtherError = 10
    End Enum

    ''' <summary>
    ''' These are the detail codes for the ApplicationReference class. Each enum below pairs in the
    ''' same way with the class member of the same name.
    ''' </summary>
    Public Enum ApplicationReferenceValues

        Other = 0

        TimeElapsed = 1

        ApplicationUnreachable = 2

        ApplicationReferenceInvalid = 3

        ApplicationContextUnsupported = 4

        ProviderCommunicationError = 5

        DecipheringError = 6
    End Enum

    Public Enum HardwareResourceValues

        Other = 0

        MemoryUnavailable = 1

        ProcessorResourceUnavailable = 2

        MassStorageUnavailable = 3

        OtherResourceUnavailable = 4
    End Enum

    Public Enum VdeStateErrorValues

        Other = 0

        NoDlmsContext = 1

        LoadingDataSet = 2

        StatusNochange = 3

        StatusInoperable = 4
    End Enum

    Public Enum ServiceValues

        Other = 0

        PduSize = 1

        ServiceUnsupported = 2
    End Enum

    Public Enum DefinitionValues

        Other = 0

        ObjectUndefined = 1

        ObjectClassInconsistent = 2

        ObjectAttributeInconsistent = 3
    End Enum

    Public Enum AccessValues

        Other = 0

        ScopeOfAccessViolated = 1

        ObjectAccessInvalid = 2

        HardwareFault = 3

        ObjectUnavailable = 4
    End Enum

    Public Enum InitiateValues

        Other = 0

        DlmsVersionTooLow = 1

        IncompatibleConformance = 2

        PduSizeTooShort = 3

        RefusedByTheVDEHandler = 4
    End Enum

    Public Enum LoadDataSetValues

        Other = 0

        PrimitiveOutOfSequence = 1

        NotLoadable = 2

        DatasetSizeTooLarge = 3

        NotAwaitedSegment = 4

        InterpretationFailure = 5

        StorageFailure = 6

        DataSetNotReady = 7
    End Enum

    Public Enum TaskValues

        Other = 0

        NoRemoteControl = 1

        TiStopped = 2

        TiRunning = 3

        TiUnusable = 4
    End Enum

    Private mConfirmedServiceErrorValue As ConfirmedServiceErrorValues

    ''' <summary>
    ''' This field decides which single detail field below is meaningful. The other nine keep their
    ''' last assigned or default value and are neither written nor shown.
    ''' </summary>
    Private mServiceErrorValue As ServiceErrorValues

    Private mApplicationReferenceValue As ApplicationReferenceValues

    Private mHardwareResourceValue As HardwareResourceValues

    Private mVdeStateErrorValue As VdeStateErrorValues

    Private mServiceValue As ServiceValues

    Private mDefinitionValue As DefinitionValues

    Private mAccessValue As AccessValues

    Private mInitiateValue As InitiateValues

    Private mLoadDataSetValue As LoadDataSetValues

    Private mTaskValue As TaskValues

    ''' <summary>
    ''' This is the raw detail byte for the OtherError class, which has no detail enum, so any value
    ''' from 0 to 255 is kept as is.
    ''' </summary>
    Private mOtherValue As Byte

    ''' <summary>
    ''' Every code field starts at 0, and 0 is not a named ConfirmedServiceErrorValues member. A PDU
    ''' built this way therefore encodes as the tag followed by 0, 0, 0 until the setters run.
    ''' </summary>
    Public Sub New()
        _pduType = Pdu.PduType.ConfirmedServiceError
    End Sub

    ''' <summary>
    ''' Parses a body that starts after the PDU tag and takes up to three bytes off the front of b,
    ''' shortening the caller's list. A valid body needs all three bytes; if the list runs short,
    ''' the indexer throws ArgumentOutOfRangeException rather than PduException. For example, {5, 5,
    ''' 2} gives Read, Access and ObjectAccessInvalid, and ToBytes then returns the tag followed by
    ''' 5, 5, 2.
    ''' </summary>
    Public Sub New(ByVal b As List(Of Byte))

        Me.New()

        ' The byte is widened to Int32 because these enums have an Integer underlying type, and
        ' Enum.IsDefined requires a value of that same type.
        Dim code As Int32 = b(0)

        b.RemoveAt(0)

        ' Each byte is removed before it is checked, so a failed check still leaves the list
        ' shorter by every byte read so far.
        If ([Enum].IsDefined(GetType(ConfirmedServiceErrorValues), code) = False) Then

            Throw New PduException(StringResolver.ResolveString(-1299214263) + code.ToString())
        Else
            Me.mConfirmedServiceErrorValue = CType(code, ConfirmedServiceErrorValues)

            code = b(0)

            b.RemoveAt(0)


            If ([Enum].IsDefined(GetType(ServiceErrorValues), code) = False) Then
                Throw New PduException(StringResolver.ResolveString(-1299214218) + code.ToString())
            Else

                Me.mServiceErrorValue = CType(code, ServiceErrorValues)

                ' The third byte is consumed for every class, including OtherError, so the detail
                ' always takes exactly one byte.
                code = b(0)

                b.RemoveAt(0)


                ' There is no Case Else: the IsDefined check above has already limited the class
                ' to the members that have a branch here.
                Select Case (Me.mServiceErrorValue)

                    Case ServiceErrorValues.ApplicationReference

                        If ([Enum].IsDefined(GetType(ApplicationReferenceValues), code) = False) Then
                            Throw New PduException(StringResolver.ResolveString(-1299210264) + code.ToString())
                        Else
                            Me.mApplicationReferenceValue = CType(code, ApplicationReferenceValues)
                        End If

                    Case ServiceErrorValues.HardwareResource

                        If ([Enum].IsDefined(GetType(HardwareResourceValues), code) = False) Then
                            Throw New PduException(StringResolver.ResolveString(-1299210437) + code.ToString())
                        Else
                            Me.mHardwareResourceValue = CType(code, HardwareResourceValues)

                        End If

                    Case ServiceErrorValues.VdeStateError

                        If ([Enum].IsDefined(GetType(VdeStateErrorValues), code) = False) Then
                            Throw New PduException(StringResolver.ResolveString(-1299210486) + code.ToString())
                        Else
                            Me.mVdeStateErrorValue = CType(code, VdeStateErrorValues)

                        End If

                    Case ServiceErrorValues.Service

                        If ([Enum].IsDefined(GetType(ServiceValues), code) = False) Then
                            Throw New PduException(StringResolver.ResolveString(-1299210402) + code.ToString())
                        Else
                            Me.mServiceValue = CType(code, ServiceValues)
                        End If

                    Case ServiceErrorValues.Definition

                        If ([Enum].IsDefined(GetType(DefinitionValues), code) = False) Then
                            Throw New PduException(StringResolver.ResolveString(-1299214156) + code.ToString())
                        Else
                            Me.mDefinitionValue = CType(code, DefinitionValues)
                        End If

                    Case ServiceErrorValues.Access

                        If ([Enum].IsDefined(GetType(AccessValues), code) = False) Then
                            Throw New PduException(StringResolver.ResolveString(-1299214195) + code.ToString())
                        Else
                            Me.mAccessValue = CType(code, AccessValues)
                        End If

                    Case ServiceErrorValues.Initiate

                        If ([Enum].IsDefined(GetType(InitiateValues), code) = False) Then
                            Throw New PduException(StringResolver.ResolveString(-1299214102) + code.ToString())
                        Else
                            Me.mInitiateValue = CType(code, InitiateValues)

                        End If

                    Case ServiceErrorValues.LoadDataSet

                        If ([Enum].IsDefined(GetType(LoadDataSetValues), code) = False) Then
                            Throw New PduException(StringResolver.ResolveString(-1299214143) + code.ToString())
                        Else
                            Me.mLoadDataSetValue = CType(code, LoadDataSetValues)

                        End If

                    Case ServiceErrorValues.Task

                        If ([Enum].IsDefined(GetType(TaskValues), code) = False) Then
                            Throw New PduException(StringResolver.ResolveString(-1299214309) + code.ToString())
                        Else
                            Me.mTaskValue = CType(code, TaskValues)
                        End If

                    ' No enum check is needed here; the value fits in a Byte because it was read
                    ' from the byte list.
                    Case ServiceErrorValues.OtherError
                        Me.mOtherValue = CType(code, Byte)

                End Select
            End If
        End If
    End Sub


    Public Function GetConfirmedServiceError() As ConfirmedServiceErrorValues

        Return Me.mConfirmedServiceErrorValue
    End Function

    Public Sub SetConfirmedServiceError(ByVal value As ConfirmedServiceErrorValues)

        Me.mConfirmedServiceErrorValue = value
    End Sub

    Public Function GetServiceError() As ServiceErrorValues

        Return Me.mServiceErrorValue
    End Function

    ''' <summary>
    ''' Changing the class does not touch any detail field. Unless the matching detail setter is
    ''' also called, ToBytes writes that detail field's current value, which is 0 by default.
    ''' </summary>
    Public Sub SetServiceError(ByVal value As ServiceErrorValues)

        Me.mServiceErrorValue = value
    End Sub


    Public Function GetApplicationReference() As ApplicationReferenceValues

        Return Me.mApplicationReferenceValue
    End Function

    Public Sub SetApplicationReference(ByVal value As ApplicationReferenceValues)

        Me.mApplicationReferenceValue = value
    End Sub


    Public Function GetHardwareResource() As HardwareResourceValues

        Return Me.mHardwareResourceValue
    End Function

    Public Sub SetHardwareResource(ByVal value As HardwareResourceValues)

        Me.mHardwareResourceValue = value
    End Sub


    Public Function GetVdeStateError() As VdeStateErrorValues

        Return Me.mVdeStateErrorValue
    End Function

    Public Sub SetVdeStateError(ByVal value As VdeStateErrorValues)

        Me.mVdeStateErrorValue = value
    End Sub


    Public Function GetService() As ServiceValues

        Return Me.mServiceValue
    End Function

    Public Sub SetService(ByVal value As ServiceValues)

        Me.mServiceValue = value
    End Sub


    Public Function GetDefinition() As DefinitionValues

        Return Me.mDefinitionValue
    End Function

    Public Sub SetDefinition(ByVal value As DefinitionValues)

        Me.mDefinitionValue = value
    End Sub


    Public Function GetAccess() As AccessValues

        Return Me.mAccessValue
    End Function

    Public Sub SetAccess(ByVal value As AccessValues)

        Me.mAccessValue = value
    End Sub


    Public Function GetInitiate() As InitiateValues

        Return Me.mInitiateValue
    End Function

    Public Sub SetInitiate(ByVal value As InitiateValues)

        Me.mInitiateValue = value
    End Sub


    Public Function GetLoadDataSet() As LoadDataSetValues

        Return Me.mLoadDataSetValue
    End Function

    Public Sub SetLoadDataSet(ByVal value As LoadDataSetValues)

        Me.mLoadDataSetValue = value
    End Sub


    Public Function GetTask() As TaskValues

        Return Me.mTaskValue
    End Function

    Public Sub SetTask(ByVal value As TaskValues)

        Me.mTaskValue = value
    End Sub


    Public Function GetOtherErrorCode() As Byte

        Return Me.mOtherValue
    End Function

    Public Sub SetOtherErrorCode(ByVal value As Byte)

        Me.mOtherValue = value
    End Sub


    ''' <summary>
    ''' Writes the tag, then the same three-byte layout that the parsing constructor reads, choosing
    ''' the detail byte by mServiceErrorValue. For any named class the result has four bytes.
    ''' </summary>
    Public Overrides Function ToBytes() As List(Of Byte)

        Dim result As New List(Of Byte)
        With result

            ' The tag is written from the enum, not taken from _pduType. The parsing constructor
            ' never reads it, so the bytes passed there start after it.
            .Add(CByte(Pdu.PduType.ConfirmedServiceError))

            ' CType keeps the enum's numeric value; every listed member is below 256, so the
            ' conversion cannot overflow.
            .Add(CType(Me.mConfirmedServiceErrorValue, Byte))

            .Add(CType(Me.mServiceErrorValue, Byte))

            Select Case (Me.mServiceErrorValue)

                Case Is = ServiceErrorValues.ApplicationReference

                    .Add(CType(Me.mApplicationReferenceValue, Byte))

                Case Is = ServiceErrorValues.HardwareResource

                    .Add(CType(Me.mHardwareResourceValue, Byte))

                Case Is = ServiceErrorValues.VdeStateError

                    .Add(CType(Me.mVdeStateErrorValue, Byte))

                Case Is = ServiceErrorValues.Service

                    .Add(CType(Me.mServiceValue, Byte))

                Case Is = ServiceErrorValues.Definition

                    .Add(CType(Me.mDefinitionValue, Byte))

                Case Is = ServiceErrorValues.Access

                    .Add(CType(Me.mAccessValue, Byte))

                Case Is = ServiceErrorValues.Initiate

                    .Add(CType(Me.mInitiateValue, Byte))

                Case Is = ServiceErrorValues.LoadDataSet

                    .Add(CType(Me.mLoadDataSetValue, Byte))

                Case Is = ServiceErrorValues.Task

                    .Add(CType(Me.mTaskValue, Byte))

                Case Is = ServiceErrorValues.OtherError

                    .Add(Me.mOtherValue)
            End Select
        End With

        Return result
    End Function

    ''' <summary>
    ''' Produces full lines for the service and the class, then the detail text without a trailing
    ''' line break. The detail label is chosen to match the class.
    ''' </summary>
    Public Overrides Function ToString() As String

        Dim result As New StringBuilder()
        With result

            .AppendLine(TextFormatter.ToText(StringResolver.ResolveString(-1299213931), Me.mConfirmedServiceErrorValue.ToString()))

            .AppendLine(TextFormatter.ToText(StringResolver.ResolveString(-1299213943), Me.mServiceErrorValue.ToString()))

            Select Case (Me.mServiceErrorValue)

                Case Is = ServiceErrorValues.ApplicationReference

                    .Append(TextFormatter.ToText(StringResolver.ResolveString(-1299213836), Me.mApplicationReferenceValue.ToString()))

                Case Is = ServiceErrorValues.HardwareResource

                    .Append(TextFormatter.ToText(StringResolver.ResolveString(-1299213857), Me.mHardwareResourceValue.ToString()))

                Case Is = ServiceErrorValues.VdeStateError

                    .Append(TextFormatter.ToText(StringResolver.ResolveString(-1299213882), Me.mVdeStateErrorValue.ToString()))

                Case Is = ServiceErrorValues.Service

                    .Append(TextFormatter.ToText(StringResolver.ResolveString(-1299214030), Me.mServiceValue.ToString()))

                Case Is = ServiceErrorValues.Definition

                    .Append(TextFormatter.ToText(StringResolver.ResolveString(-1299214048), Me.mDefinitionValue.ToString()))

                Case Is = ServiceErrorValues.Access

                    .Append(TextFormatter.ToText(StringResolver.ResolveString(-1299214063), Me.mAccessValue.ToString()))

                Case Is = ServiceErrorValues.Initiate

                    .Append(TextFormatter.ToText(StringResolver.ResolveString(-1299214074), Me.mInitiateValue.ToString()))

                Case Is = ServiceErrorValues.LoadDataSet

                    .Append(TextFormatter.ToText(StringResolver.ResolveString(-1299213963), Me.mLoadDataSetValue.ToString()))

                Case Is = ServiceErrorValues.Task

                    .Append(TextFormatter.ToText(StringResolver.ResolveString(-1299213977), Me.mTaskValue.ToString()))

                Case Is = ServiceErrorValues.OtherError

                    ' There is no enum name for this detail, so the raw byte is shown as a decimal
                    ' number; a byte of 12 appears as "12".
                    .Append(TextFormatter.ToText(StringResolver.ResolveString(-1299213990), Me.mOtherValue.ToString()))
            End Select
        End With

        Return result.ToString()
    End Function
End Class
