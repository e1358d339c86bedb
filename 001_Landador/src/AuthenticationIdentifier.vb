' Object identifier for the authentication mechanism, chosen from an AuthenticationType or parsed
' from BER bytes.
Imports Landador.Driver.Cosem

Friend NotInheritable Class AuthenticationIdentifier
    Inherits BerObjectIdentifier

    Public Sub New()
    End Sub

    Public Sub New(ByVal val As AuthenticationType)
        ' Only NO_SECURITY and LOW_SECURITY are mapped here; any other value leaves mValue as the
        ' base constructor set it.
        Select Case val
            Case AuthenticationType.NO_SECURITY : mValue = ObjectIdentifierValue.NO_SECURITY
            Case AuthenticationType.LOW_SECURITY : mValue = ObjectIdentifierValue.LOW_SECURITY
        End Select
    End Sub

    Public Sub New(ByVal raw As List(Of Byte))
        Me.New()
        ' Parses through a temporary BerObjectIdentifier and keeps only its Value.
        mValue = New BerObjectIdentifier(raw).Value
    End Sub

End Class
