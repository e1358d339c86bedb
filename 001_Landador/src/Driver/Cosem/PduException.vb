Namespace Driver.Cosem

    ''' <summary>
    ''' Error in a PDU being encoded or decoded.
    ''' </summary>
    Public Class PduException
        Inherits Exception

        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub
    End Class

    ''' <summary>
    ''' Referencing of COSEM objects: logical names (GET/SET) or short names (READ/WRITE).
    ''' </summary>
    Public Enum ReferencingType
        LN = 0
        SN = 1
    End Enum

    ''' <summary>
    ''' Authentication mechanism of the association.
    ''' </summary>
    Public Enum AuthenticationType
        NO_SECURITY = 0
        LOW_SECURITY = 1
    End Enum

End Namespace
