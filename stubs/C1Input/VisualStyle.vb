' Stand-in for ComponentOne's C1.Win.C1Input.VisualStyle enum (the C1Input library is not served by any
' package registry). Only the values part 002 uses.

''' <summary>
''' Stile visuale dei controlli C1Input.
''' </summary>
Public Enum VisualStyle
    Custom = 0
    System = 1
    Office2007Blue = 2
End Enum
