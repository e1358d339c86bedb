''' <summary>
''' Kinds of the settings of an import Profile (AutoImportConfig.vb). Profile has no caller: these
''' types carry only what its fields and its constructor use.
''' </summary>
Friend Enum ProtocolFrameType
    None = 0
End Enum

''' <summary>
''' Codec setting of a Profile; it keeps the type default.
''' </summary>
Friend Enum EncodingKind
    None = 0
End Enum

''' <summary>
''' Route setting of a Profile; it keeps the type default.
''' </summary>
Friend Enum RouteKind
    None = 0
End Enum

''' <summary>
''' Channel setting of a Profile; it keeps the type default.
''' </summary>
Friend Enum ChannelInfo
    None = 0
End Enum

''' <summary>
''' Slot of a Profile: an index, -1 while none is chosen.
''' </summary>
Friend Enum SlotIndex
    None = -1
End Enum
