' Wraps a single PDU with a length prefix, decoding the prefix and the inner PDU from a buffer or
' encoding them for output.
Imports System.Text

Friend NotInheritable Class PduEnvelope

#Region "Properties"

    Private field_pdu As Pdu

#End Region

#Region "Methods"

    Public Sub New()

    End Sub

    Public Sub New(ByVal value As Pdu)
        field_pdu = value
    End Sub

    ''' <summary>
    ''' The length that is read is discarded, and Pdu.Decode then works from whatever follows it in
    ''' the buffer.
    ''' </summary>
    Public Sub New(ByVal data As List(Of Byte))
        With Me
            TextFormatter.ReadLength(data)
            .field_pdu = Global.Landador.Pdu.Decode(data)
        End With
    End Sub

    Public Function Pdu() As Pdu
        Return Me.field_pdu
    End Function

    Public Sub SetPdu(ByVal value As Pdu)
        Me.field_pdu = value
    End Sub

    ''' <summary>
    ''' Serialises the inner PDU first so its byte count is known, then inserts the encoded length
    ''' at the front.
    ''' </summary>
    Public Function PduBytes() As List(Of Byte)

        Dim ris As New List(Of Byte)
        With ris
            .AddRange(field_pdu.ToBytes())
            .InsertRange(0, TextFormatter.EncodeLength(.Count))
        End With

        Return ris

    End Function

    Public Overrides Function ToString() As String

        If field_pdu Is Nothing Then
            Return DriverStrings.ProtocolDLMS_PduEnvelopeEmptyToString
        End If

        Dim sb As New StringBuilder
        With sb
            .AppendLine(field_pdu.GetType().Name)
            .Append(TextFormatter.ToText(field_pdu.ToString()))
        End With

        Return sb.ToString

    End Function

#End Region

End Class
