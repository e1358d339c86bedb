''' <summary>
''' Values of a GET or READ reply, handed to the driver by AssociationClient.
''' </summary>
Friend Delegate Sub ProtocolMessageHandler(ByVal sender As Object, ByVal e As DataReceivedArgs)

''' <summary>
''' A message for the driver, e.g. an exception response or an unexpected reply.
''' </summary>
Friend Delegate Sub MsgEventHandler(ByVal sender As Object, ByVal e As MsgEventArgs)

''' <summary>
''' The text of a PDU sent or received, for the communication log.
''' </summary>
Friend Delegate Sub LogMsgEventHandler(ByVal sender As Object, ByVal e As LogMsgEventArgs)

''' <summary>
''' An APDU received by the transport layer.
''' </summary>
Friend Delegate Sub DataEventHandler(ByVal sender As Object, ByVal e As DataEventArgs)

Friend NotInheritable Class DataReceivedArgs
    Inherits EventArgs

    Private ReadOnly mValues As List(Of GetDataResultPdu)

    Public Sub New(ByVal values As List(Of GetDataResultPdu))
        mValues = values
    End Sub

    Public ReadOnly Property Values() As List(Of GetDataResultPdu)
        Get
            Return mValues
        End Get
    End Property
End Class

Friend NotInheritable Class MsgEventArgs
    Inherits EventArgs

    Private ReadOnly mMessage As String

    Public Sub New(ByVal message As String)
        mMessage = message
    End Sub

    Public ReadOnly Property Message() As String
        Get
            Return mMessage
        End Get
    End Property
End Class

Friend NotInheritable Class LogMsgEventArgs
    Inherits EventArgs

    Private ReadOnly mMessage As String
    Private ReadOnly mOutGoing As Boolean

    Public Sub New(ByVal message As String, ByVal outGoing As Boolean)
        mMessage = message
        mOutGoing = outGoing
    End Sub

    Public ReadOnly Property Message() As String
        Get
            Return mMessage
        End Get
    End Property

    ''' <summary>
    ''' True for a PDU sent to the meter, False for one received.
    ''' </summary>
    Public ReadOnly Property OutGoing() As Boolean
        Get
            Return mOutGoing
        End Get
    End Property
End Class

Friend NotInheritable Class DataEventArgs
    Inherits EventArgs

    Private ReadOnly mBytes As Byte()

    ''' <param name="bytes">The APDU, without the HDLC frame and LLC header.</param>
    Public Sub New(ByVal bytes As Byte())
        mBytes = bytes
    End Sub

    Public ReadOnly Property Bytes() As Byte()
        Get
            Return mBytes
        End Get
    End Property
End Class
