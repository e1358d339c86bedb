' Holds one method's identifier and a boolean access mode as a plain settable pair. The
' parameterless constructor leaves them at 0 and False.
Namespace Driver.CosemIC
Public Class MethodAccess

    Public Sub New()

    End Sub

    Public Sub New(ByVal methodID As SByte, ByVal accessMode As Boolean)
        _methodID = methodID
        _accessMode = accessMode
    End Sub

    ''' <summary>
    ''' A signed byte, so identifiers range from -128 to 127.
    ''' </summary>
    Private _methodID As SByte
    Private _accessMode As Boolean

    Public Property MethodID() As SByte
        Get
            Return _methodID
        End Get
        Set(ByVal value As SByte)
            _methodID = value
        End Set
    End Property

    Public Property AccessMode() As Boolean
        Get
            Return _accessMode
        End Get
        Set(ByVal value As Boolean)
            _accessMode = value
        End Set
    End Property
End Class
End Namespace
