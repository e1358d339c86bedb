Imports Landador.Driver.Cosem

''' <summary>
''' protocol-version of AARQ/AARE (tag 0x80): a BER bit string, version1 is "80 02 07 80". The
''' parsing constructor starts at the length byte after the tag.
''' </summary>
Friend NotInheritable Class ProtocolVersion
    Inherits BerBitStr

    ''' <summary>
    ''' version1, the only one defined.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        mBits.Add(True)
    End Sub

    Public Sub New(ByVal bytes As List(Of Byte))
        MyBase.New(bytes)
    End Sub
End Class
