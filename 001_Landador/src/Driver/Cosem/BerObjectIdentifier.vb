' Turns the two kinds of object identifier, application-context-name and mechanism-name, into one
' enum value. Both kinds share a fixed six-byte prefix. The two bytes after it choose the kind (1
' for context, 2 for mechanism) and the variant within it. Bytes writes the same prefix and byte
' pair back, so decoding and encoding are inverses.
Namespace Driver.Cosem
Public Class BerObjectIdentifier
    ''' <summary>
    ''' Values 0 to 3 are context names and 10 to 15 are mechanism names. These numbers are not sent
    ''' on the wire: LOW_SECURITY (11) is written as the pair 2, 1.
    ''' </summary>
    Public Enum ObjectIdentifierValue As Integer
        LN = 0
        SN = 1
        LN_WITH_CIPHERING = 2
        SN_WITH_CIPHERING = 3
        NO_SECURITY = 10
        LOW_SECURITY = 11
        HIGH_SECURITY = 12
        HIGH_SECURITY_MD5 = 13
        HIGH_SECURITY_SHA1 = 14
        HIGH_SECURITY_GMAC = 15
    End Enum
    Protected mValue As ObjectIdentifierValue

    Public Sub New()
        ' The parameterless constructor and any fresh object start out as LN.
        mValue = ObjectIdentifierValue.LN
    End Sub

    ''' <summary>
    ''' Needs at least eight bytes. If a prefix byte differs, it throws with that byte's value and
    ''' removes nothing. On success it consumes exactly eight bytes.
    ''' </summary>
    Public Sub New(ByVal bytes As List(Of Byte))
        Me.New()
        Dim msg As String = StringResolver.ResolveString(-1299210567)
        ' This must stay equal to the prefix that Bytes writes, or encoded values will no longer
        ' decode.
        Dim base() As Byte = {7, &H60, &H85, &H74, 5, 8}
        For a As Integer = 0 To base.Length - 1
            If bytes(a) <> base(a) Then
                Throw New PduException(String.Format(msg, bytes(a).ToString))
            End If
        Next
        bytes.RemoveRange(0, base.Length)
        ' b(0) picks the kind and b(1) picks the variant.
        Dim b(1) As Byte
        b(0) = bytes(0)
        b(1) = bytes(1)
        bytes.RemoveRange(0, 2)

        ' Example: after the prefix, the bytes 2, 5 give HIGH_SECURITY_GMAC, while 1, 3 give
        ' LN_WITH_CIPHERING. A kind byte other than 1 or 2, or an unknown variant, throws with the
        ' offending byte.
        If b(0) = 1 Then
            'application-context-name
            If b(1) = 1 Then
                'LOGICAL_NAME_REFERENCING
                mValue = ObjectIdentifierValue.LN
            ElseIf b(1) = 2 Then
                'SHORT_NAME_REFERENCING
                mValue = ObjectIdentifierValue.SN
            ElseIf b(1) = 3 Then
                'LOGICAL_NAME_REFERENCING_WITH_CIPHERING
                mValue = ObjectIdentifierValue.LN_WITH_CIPHERING
            ElseIf b(1) = 4 Then
                'SHORT_NAME_REFERENCING_WITH_CIPHERING
                mValue = ObjectIdentifierValue.SN_WITH_CIPHERING
            Else
                Throw New PduException(String.Format(msg, b(1).ToString))
            End If
        ElseIf b(0) = 2 Then
            'mechanism-name
            If b(1) = 0 Then
                'NO_SECURITY
                mValue = ObjectIdentifierValue.NO_SECURITY
            ElseIf b(1) = 1 Then
                'LOW_SECURITY
                mValue = ObjectIdentifierValue.LOW_SECURITY
            ElseIf b(1) = 2 Then
                'HIGH_SECURITY
                mValue = ObjectIdentifierValue.HIGH_SECURITY
            ElseIf b(1) = 3 Then
                'HIGH_SECURITY_MD5
                mValue = ObjectIdentifierValue.HIGH_SECURITY_MD5
            ElseIf b(1) = 4 Then
                'HIGH_SECURITY_SHA1
                mValue = ObjectIdentifierValue.HIGH_SECURITY_SHA1
            ElseIf b(1) = 5 Then
                'HIGH_SECURITY_GMAC
                mValue = ObjectIdentifierValue.HIGH_SECURITY_GMAC
            Else
                Throw New PduException(String.Format(msg, b(1).ToString))
            End If
        Else
            Throw New PduException(String.Format(msg, b(0).ToString))
        End If
    End Sub

    Public Property Value() As ObjectIdentifierValue
        Get
            Return mValue
        End Get
        Set(ByVal value As ObjectIdentifierValue)
            mValue = value
        End Set
    End Property

    ''' <summary>
    ''' Every enum member writes the six prefix bytes plus a two-byte pair. A value set through
    ''' Value that is not an enum member matches no case and yields only the six prefix bytes.
    ''' </summary>
    Public Overridable ReadOnly Property Bytes() As List(Of Byte)
        Get
            Dim result As New List(Of Byte)
            With result
                .Add(7)
                .Add(&H60)
                .Add(&H85)
                .Add(&H74)
                .Add(5)
                .Add(8)
                ' Each case is the exact inverse of a branch in the byte-list constructor. Keep
                ' the two in step when adding a variant.
                Select Case mValue
                    Case ObjectIdentifierValue.LN
                        'LOGICAL_NAME_REFERENCING
                        .Add(1)
                        .Add(1)
                    Case ObjectIdentifierValue.LN_WITH_CIPHERING
                        'LOGICAL_NAME_REFERENCING_WITH_CIPHERING
                        .Add(1)
                        .Add(3)
                    Case ObjectIdentifierValue.SN
                        'SHORT_NAME_REFERENCING
                        .Add(1)
                        .Add(2)
                    Case ObjectIdentifierValue.SN_WITH_CIPHERING
                        'SHORT_NAME_REFERENCING_WITH_CIPHERING
                        .Add(1)
                        .Add(4)
                    Case ObjectIdentifierValue.NO_SECURITY
                        'NO_SECURITY
                        .Add(2)
                        .Add(0)
                    Case ObjectIdentifierValue.LOW_SECURITY
                        'LOW_SECURITY
                        .Add(2)
                        .Add(1)
                    Case ObjectIdentifierValue.HIGH_SECURITY
                        'HIGH_SECURITY
                        .Add(2)
                        .Add(2)
                    Case ObjectIdentifierValue.HIGH_SECURITY_MD5
                        'HIGH_SECURITY_MD5
                        .Add(2)
                        .Add(3)
                    Case ObjectIdentifierValue.HIGH_SECURITY_SHA1
                        'HIGH_SECURITY_SHA1
                        .Add(2)
                        .Add(4)
                    Case ObjectIdentifierValue.HIGH_SECURITY_GMAC
                        'HIGH_SECURITY_GMAC
                        .Add(2)
                        .Add(5)
                End Select
            End With
            Return result
        End Get
    End Property

    ''' <summary>
    ''' Returns the enum member's name, or the plain number for a value outside the enum.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return mValue.ToString
    End Function
End Class
End Namespace
