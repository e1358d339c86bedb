Namespace Driver.CosemIC

    ''' <summary>
    ''' COSEM interface class ids handled by the driver. The member names are shown as the class
    ''' name. The underlying type is UShort because Enum.IsDefined is called with UShort values.
    ''' </summary>
    Public Enum ClassID As UShort
        ''' <summary>Not a COSEM class: stands for any id not listed here.</summary>
        BadClassID = &HFFFF
        Data = 1
        Register = 3
        ExtRegister = 4
        DemandRegister = 5
        ProfileGeneric = 7
        Clock = 8
        SapAssignment = 17
        IECLocalPortSetup = 19
    End Enum

    ''' <summary>
    ''' Access to an attribute (object_list access_rights).
    ''' </summary>
    Public Enum AccessMode
        NoAccess = 0
        [ReadOnly] = 1
        [WriteOnly] = 2
        ReadAndWrite = 3
        AuthenticatedReadOnly = 4
        AuthenticatedWriteOnly = 5
        AuthenticatedReadAndWrite = 6
    End Enum

End Namespace
