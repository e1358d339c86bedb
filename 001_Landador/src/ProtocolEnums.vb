''' <summary>
''' Choice of a GET-Request or GET-Response. Next is get-request-next on requests and
''' get-response-with-datablock on responses (the same wire value 2).
''' </summary>
Friend Enum GetTypeEnum As Byte
    Normal = 1
    [Next] = 2
    WithList = 3
End Enum

''' <summary>
''' Choice of a SET-Request.
''' </summary>
Friend Enum SetTypeEnum As Byte
    Normal = 1
    WithFirstDataBlock = 2
    WithDataBlock = 3
    NormalWithList = 4
    WithListAndWithFirstDatablock = 5
End Enum

''' <summary>
''' State of the association held by AssociationClient.
''' </summary>
Friend Enum ClientState
    Idle = 0
    AssociationOpening
    AssociationOpened
    AssociationClosing
End Enum
