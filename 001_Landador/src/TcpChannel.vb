' Runs a request/response link over TCP on top of ChannelPh and reports through its OnConnected,
' OnData, OnTimeout and OnError methods. Connect starts an asynchronous connect guarded by a
' one-shot timer; TCPOpenCallback completes it, sets mState to Connected and starts a background
' receive thread. Receive sets mState to Receiving and signals m_SendEvent, which wakes that
' thread to collect a reply by fixed length, by the frame checker, or until the line goes quiet.
' Disconnect sets mClosing and signals the same event so the thread exits; mState, mClosing and
' the receive buffer are shared by the caller and that thread.
Option Strict Off
Imports System.IO
Imports System.IO.Ports
Imports System.Threading
Imports System.IO.IsolatedStorage
Imports Microsoft.Win32
Imports System.Timers

Imports System.Net.Sockets

Imports Landador.DriverIO

Friend NotInheritable Class TcpChannel
    Inherits Landador.DriverIO.ChannelPh

    Private mTCPClient As TcpClient

    Private mTCPStream As NetworkStream
    '------------------------------------------------
    '   Variabili per la ricezione dei dati
    '------------------------------------------------
    Private mData(16384) As Byte
    ''' <summary>
    ''' One-shot connect timer, with AutoReset cleared in Connect. Any positive SetTimeout value
    ''' replaces its 1000 ms interval.
    ''' </summary>
    Private WithEvents mTmrTimeout As New Timers.Timer(1000)
    ''' <summary>
    ''' The only constructor shown replaces this default with its argument.
    ''' </summary>
    Private mTCPParameters As New TCPParameters("localhost", 8000)

    ''' <summary>
    ''' An AutoResetEvent releases one WaitOne per Set and stays signaled until then, so a Receive
    ''' issued before the thread is waiting is not lost.
    ''' </summary>
    Private m_SendEvent As AutoResetEvent = New AutoResetEvent(False)

    Private mReceiveThread As Thread
    Private mClosing As Boolean
    Private mTxRxError As String

    ''' <summary>
    ''' In milliseconds, this is the sleep between polls once a reply has started, and also the
    ''' quiet gap that ends a read-until-quiet reply.
    ''' </summary>
    Private mReadDataTimeout As Integer = 30                         'tempo di attesa tra la lettura di un gruppo di caratteri
    ''' <summary>
    ''' In milliseconds, this is the wait for the first byte and, with a frame checker or a fixed
    ''' length, the wait for the rest of the reply.
    ''' </summary>
    Private mReadTimeout As Integer = 1000

    ''' <summary>
    ''' Integer.MinValue means no fixed reply length; any other value makes the thread wait until
    ''' exactly that many bytes are buffered.
    ''' </summary>
    Private mReadCharCount As Integer = Integer.MinValue

    Private mReadCheckFunctionCallback As Landador.DriverIO.CheckIncomingData = Nothing
    Private mRemoveParity As Boolean

    ''' <summary>
    ''' Starts empty (upper bound -1). The receive thread clears it for each reply and grows it as
    ''' bytes arrive.
    ''' </summary>
    Private mInternalDataBuffer(-1) As Byte



    Public Sub New(ByVal aTCPParameters As TCPParameters)
        mTCPParameters = aTCPParameters
    End Sub

#Region "Proprietà"
    Public Function Parameters() As TCPParameters
        Return mTCPParameters
    End Function

    Public Sub SetParameters(ByVal value As TCPParameters)
        mTCPParameters = value
    End Sub

    Public Function PollDelay() As Int32
        Return mReadDataTimeout
    End Function

    Public Sub SetPollDelay(ByVal value As Int32)
        mReadDataTimeout = value
    End Sub

    ''' <summary>
    ''' Counts bytes the socket has received but that have not yet been read; it is 0 before the
    ''' first Connect and after Disconnect.
    ''' </summary>
    Public Function AvailableBytes() As Int32
        If mTCPClient IsNot Nothing Then
            Return mTCPClient.Available
        End If

        Return 0
    End Function

    Public Function ExpectedLength() As Int32
        Return mReadCharCount
    End Function

    Public Sub SetExpectedLength(ByVal value As Int32)
        mReadCharCount = value
    End Sub

    Public Function FrameChecker() As Landador.DriverIO.CheckIncomingData
        Return mReadCheckFunctionCallback
    End Function

    Public Sub SetFrameChecker(ByVal value As Landador.DriverIO.CheckIncomingData)
        mReadCheckFunctionCallback = value
    End Sub

    Public Function RemoveParity() As Boolean
        Return mRemoveParity
    End Function

    Public Sub SetRemoveParity(ByVal value As Boolean)
        mRemoveParity = value
    End Sub


    ''' <summary>
    ''' Reads the bytes waiting on the socket and drops them, which keeps them out of the next
    ''' reply. It does nothing unless mState is Connected.
    ''' </summary>
    Public Sub DiscardPending()
        If mState = Landador.DriverIO.ConnectionStates.Connected Then
            Dim Data As Byte()
            With mTCPStream
                If .DataAvailable Then
                    ReDim Data(mTCPClient.Available)
                    mTCPStream.Read(Data, 0, mTCPClient.Available)
                End If
            End With
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Poll waits 10 microseconds, and a closed or reset peer makes it return True with no byte
    ''' available; unread bytes of a late reply make it return True too, and the socket is then
    ''' alive. Any exception text is kept in mTxRxError for the message raised by Send.
    ''' </summary>
    Public Function IsSocketAlive() As Boolean
        If mTCPClient IsNot Nothing Then
            Try
                mTxRxError = String.Empty
                Return Not (mTCPClient.Client.Poll(10, SelectMode.SelectRead) AndAlso mTCPClient.Available = 0)
            Catch ex As Exception
                mTxRxError = ex.Message
                Return False
            End Try
        End If
        Return False
    End Function

    Private Sub mTmrTimeout_Elapsed(ByVal sender As Object, ByVal eventArgs As System.Timers.ElapsedEventArgs) Handles mTmrTimeout.Elapsed
        mTmrTimeout.Stop()

        ' The connect did not complete: the pending client is dropped (its late completion then
        ' raises nothing) and the channel stays Disconnected, so Connect can try again.
        mState = Landador.DriverIO.ConnectionStates.Disconnected
        If mTCPClient IsNot Nothing Then
            mTCPClient.Close()
            mTCPClient = Nothing
        End If
        MyBase.OnTimeout()
    End Sub
    Public Overrides Function Send(ByVal Data As Byte()) As Boolean
        ' Send works only in Connected. While a reply is being received, or before connecting, it
        ' returns False without raising anything.
        If mState <> Landador.DriverIO.ConnectionStates.Connected Then
            Return False
        End If

        Try
            If Not IsSocketAlive() Then
                If mTxRxError = String.Empty Then
                    MyBase.OnError("Errore connesione")
                Else
                    MyBase.OnError("Errore connesione: " & mTxRxError)
                End If
                Return False
            End If

            ' The bytes go to OnLog before the write, so a write that then fails has still been
            ' logged.
            MyBase.OnLog(Data, True)
            mTCPStream.Write(Data, 0, Data.Length)
            mTCPStream.Flush()
        Catch MyException As IOException
            If MyException.InnerException Is Nothing Then
                MyBase.OnError(MyException.Message)
            Else
                MyBase.OnError(MyException.InnerException.Message)
            End If
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Invia la stringa (la converte per la link nell'array di caratteri standard)
    ''' </summary>
    ''' <param name="Data">Stringa da inviare</param>
    Public Sub SendAndReceiveText(ByVal Data As String)
        ' ASCII encoding sends each character above 127 as '?', and Receive runs only when Send
        ' succeeded.
        If Send(System.Text.Encoding.ASCII.GetBytes(Data)) Then
            Receive()
        End If
    End Sub

    Public Overrides Sub SendAndReceive(ByVal Data As Byte())
        If Send(Data) Then
            Receive()
        End If
    End Sub

    Public Overrides Sub Receive()
        ' Receive does nothing unless mState is Connected, so a second call while a reply is
        ' pending is ignored rather than queued.
        If mState = Landador.DriverIO.ConnectionStates.Connected Then
            mState = Landador.DriverIO.ConnectionStates.Receiving
            m_SendEvent.Set()
        End If
    End Sub


    '------------------------------------------------------
    '   Connette il canale
    '------------------------------------------------------
    Public Overrides Sub Connect()
        ' Connect acts only from Disconnected. A failed or timed-out attempt leaves mState there,
        ' so Connect can simply be called again.
        If mState <> Landador.DriverIO.ConnectionStates.Disconnected Then
            Exit Sub
        End If

        Try
            mClosing = False
            mTCPClient = New TcpClient

            '------------------------------------------
            '   Imposta il time out (prima della connessione, che può completarsi subito e fermarlo)
            '------------------------------------------
            mTmrTimeout.AutoReset = False
            mTmrTimeout.Start()

            ' BeginConnect returns at once, and TCPOpenCallback receives the outcome on another
            ' thread. A SocketException thrown here stops the timer and is reported.
            mTCPClient.BeginConnect(mTCPParameters.Hostname, mTCPParameters.Port, New AsyncCallback(AddressOf TCPOpenCallback), Nothing)

        Catch MySocketException As SocketException
            mTmrTimeout.Stop()
            ' errore nell'apertura della porta
            MyBase.OnError("Errore connessione: " & MySocketException.ErrorCode & " " & MySocketException.Message)
        End Try
    End Sub

    Private Sub TCPOpenCallback(ByVal asyncResult As IAsyncResult)
        System.Threading.Thread.CurrentThread.CurrentUICulture = UICulture
        System.Threading.Thread.CurrentThread.CurrentCulture = Culture

        ' mTCPClient is Nothing when Disconnect has already run.
        If mTCPClient Is Nothing Then Exit Sub

        ' Stopping the timer first keeps a completed connect from being treated as a timeout.
        mTmrTimeout.Stop()
        Try
            ' EndConnect rethrows the connect error. On failure the closed client stays in
            ' mTCPClient, mState stays Disconnected and no thread is started.
            mTCPClient.EndConnect(asyncResult)
        Catch MySocketException As SocketException
            ' errore nell'apertura della porta: il client fallito viene chiuso
            mTCPClient.Close()
            MyBase.OnError("Errore connessione: " & MySocketException.ErrorCode & " " & MySocketException.Message)
            Exit Sub
        Catch MyEx As Exception
            mTCPClient.Close()
            MyBase.OnError(MyEx.Message)
            Exit Sub
        End Try
        Try
            With mTCPClient
                ' NoDelay turns off Nagle's algorithm, so short requests are sent without being
                ' held back for coalescing.
                .NoDelay = True
            End With
        Catch ex As Exception
            MyBase.OnError(ex.Message)
        End Try
        Try
            mTCPStream = mTCPClient.GetStream
        Catch ex As Exception
            MyBase.OnError(ex.Message)
        End Try


        mState = Landador.DriverIO.ConnectionStates.Connected

        ' One receive thread is started per successful connect. As a background thread it does not
        ' keep the process alive, and it exits once mClosing is set.
        mReceiveThread = New Thread(New ThreadStart(AddressOf receiveFunction))
        With mReceiveThread
            .CurrentUICulture = Threading.Thread.CurrentThread.CurrentUICulture
            .IsBackground = True
            .Start()
        End With

        ' OnConnected is raised after the receive thread has started, so a handler may call Send
        ' and Receive at once.
        MyBase.OnConnected()
    End Sub

    ''' <summary>
    ''' Disconnette il canale
    ''' </summary>
    Public Overrides Sub Disconnect()
        ' mClosing is set before the event is signaled, so the woken thread sees it and exits
        ' instead of starting a read; every wait loop in receiveFunction checks it too.
        mClosing = True
        m_SendEvent.Set()

        mTmrTimeout.Stop()

        mState = Landador.DriverIO.ConnectionStates.Disconnected


        ' Closing the stream and client under a running read makes that read throw, and the catch
        ' in receiveFunction stays silent because mClosing is already True.
        If mTCPStream IsNot Nothing Then
            mTCPStream.Close()
            mTCPStream = Nothing
        End If

        If mTCPClient IsNot Nothing Then
            mTCPClient.Close()
            mTCPClient = Nothing
        End If
    End Sub

    ''' <summary>
    ''' One value sets both the wait for a response and the connect timer. Timer.Interval rejects
    ''' values of zero or less, so those keep the connect timer as it is.
    ''' </summary>
    Public Overrides Sub SetTimeout(ByVal Timeout As Integer)
        mReadTimeout = Timeout
        If Timeout > 0 Then mTmrTimeout.Interval = Timeout
    End Sub

    Private mReadStart As Long
    Private mReadDuration As Long


    Private Sub SetReadTimeout(ByVal aTimeout As Integer)
        mReadStart = Now.Ticks
        ' One tick is 100 ns, so milliseconds times 10000 gives ticks; for example, 1000 ms
        ' becomes 10,000,000 ticks.
        mReadDuration = aTimeout * 10000L
    End Sub

    Private Function CheckReadTimeout() As Boolean
        ' Returns True once the wall-clock time reaches the deadline set by SetReadTimeout.
        Return Now.Ticks >= mReadDuration + mReadStart
    End Function


    Private Sub InternalReadData(ByVal aLen As Int32)
        ' Appends aLen bytes at the end. With 5 bytes buffered and aLen 3, the array grows to 8
        ' and the new bytes land at index 5.
        Dim ReadLen As Integer = mInternalDataBuffer.Length

        ReDim Preserve mInternalDataBuffer(ReadLen + aLen - 1)
        Dim T_Buf(aLen - 1) As Byte

        mTCPStream.Read(T_Buf, 0, aLen)

        Array.Copy(T_Buf, 0, mInternalDataBuffer, ReadLen, aLen)
    End Sub


    ''' <summary>
    ''' Gestione ricezione
    ''' Quando entra in questa funzione lo stato è
    ''' CONNESSO
    ''' </summary>
    Private Sub receiveFunction()
        Dim ActualRead As Int32

        Do
            System.Threading.Thread.CurrentThread.CurrentUICulture = UICulture
            System.Threading.Thread.CurrentThread.CurrentCulture = Culture

            ' Blocks until Receive or Disconnect signals; each reply then starts from an empty
            ' buffer.
            m_SendEvent.WaitOne()
            If mClosing Then
                Exit Sub
            End If

            ReDim mInternalDataBuffer(-1)

            Try
                SetReadTimeout(mReadTimeout)
                ActualRead = 0
                ' First phase: polls every 3 ms, for up to mReadTimeout ms, until any byte is
                ' available.
                Do While Not CheckReadTimeout()
                    If mClosing Then
                        Exit Sub
                    End If
                    System.Threading.Thread.Sleep(3)

                    ActualRead = mTCPClient.Available
                    If ActualRead > 0 Then
                        Exit Do
                    End If
                Loop

                ' If no byte arrives in time, mState returns to Connected, OnTimeout is raised and
                ' the thread goes back to waiting for the next Receive.
                If ActualRead = 0 Then
                    mState = Landador.DriverIO.ConnectionStates.Connected
                    OnTimeout()

                    Continue Do
                End If

                InternalReadData(ActualRead)

                Dim MyResult As Int32
                Dim bReceived As Boolean = False
                Dim MaxLen As Int32
                Dim ReadUntilQuiet As Boolean = False

                If mReadCharCount = Int32.MinValue Then
                    If mReadCheckFunctionCallback Is Nothing Then
                        '------------------------------------------------------
                        '   Non è impostata nemmeno la funzione di callback
                        '------------------------------------------------------
                        ReadUntilQuiet = True
                    Else
                        ' The frame checker gets the whole buffer so far. It answers -2 for a
                        ' complete reply, -1 to read until quiet, -3 to wait for more bytes, or
                        ' any other value as the total length to wait for; only -3 makes the loop
                        ' ask it again.
                        Do
                            MyResult = mReadCheckFunctionCallback(mInternalDataBuffer)
                            Select Case MyResult
                                Case -2
                                    bReceived = True

                                Case -1
                                    ReadUntilQuiet = True

                                Case -3
                                    ' Waits up to a fresh mReadTimeout for new bytes, sleeping
                                    ' mReadDataTimeout between polls. New bytes send the buffer
                                    ' back to the checker; if the timer runs out instead,
                                    ' bReceived is set and the partial reply is delivered as is.
                                    SetReadTimeout(mReadTimeout)
                                    Do
                                        If mClosing Then
                                            Exit Sub
                                        End If
                                        Thread.Sleep(mReadDataTimeout)

                                        ActualRead = mTCPClient.Available
                                        '------------------------------------------
                                        '   Legge ciò che è disponibile
                                        '------------------------------------------
                                        If ActualRead > 0 Then
                                            InternalReadData(ActualRead)
                                        End If

                                        If ActualRead > 0 Then
                                            Exit Do
                                        End If
                                        bReceived = CheckReadTimeout()
                                        If bReceived Then
                                            Exit Do
                                        End If
                                    Loop
                                Case Else
                                    ' Example: a checker answering 12 after 4 bytes sends control
                                    ' to the fixed-length loop below, which then waits for 8 more.
                                    MaxLen = MyResult
                            End Select
                        Loop While MyResult = -3 AndAlso Not bReceived
                    End If
                Else
                    '------------------------------------------------------
                    '   Sono ricevuti un numero fisso di caratteri
                    '------------------------------------------------------
                    MaxLen = mReadCharCount
                    ' The first chunk may already hold the whole reply, and then no further wait
                    ' is needed.
                    If mInternalDataBuffer.Length = MaxLen Then
                        bReceived = True
                    End If
                End If

                If Not bReceived Then
                    If ReadUntilQuiet Then
                        '------------------------------------------------------
                        '   Non sono ricevuti un numero fisso di caratteri 
                        '   nè è impostata una funzione di callback.
                        '   Sono ricevuti fino allo scadere del timeout
                        '------------------------------------------------------
                        Do
                            If mClosing Then
                                Exit Sub
                            End If
                            ' Read-until-quiet has no overall limit. It ends at the first poll
                            ' that finds no new byte, mReadDataTimeout ms after the previous poll.
                            Thread.Sleep(mReadDataTimeout)

                            ActualRead = mTCPClient.Available
                            If ActualRead = 0 Then
                                Exit Do
                            End If
                            InternalReadData(ActualRead)
                        Loop
                    Else
                        '------------------------------------------------------
                        '   Sono ricevuti un numero fisso di caratteri
                        '------------------------------------------------------
                        SetReadTimeout(mReadTimeout)
                        Do While Not CheckReadTimeout()
                            If mClosing Then
                                Exit Sub
                            End If
                            Thread.Sleep(mReadDataTimeout)

                            ActualRead = mTCPClient.Available
                            '------------------------------------------
                            '   Legge ciò che è disponibile
                            '------------------------------------------
                            If ActualRead > 0 Then
                                InternalReadData(ActualRead)
                            End If

                            ' Only an exact length match ends the loop early; otherwise it runs
                            ' for mReadTimeout ms, and whatever arrived is delivered.
                            If mInternalDataBuffer.Length = MaxLen Then
                                Exit Do
                            End If
                        Loop
                    End If
                End If

                ' Delivery needs mState to still be Receiving. mState goes back to Connected
                ' before OnData, so a handler that calls Receive leaves m_SendEvent signaled and
                ' the next loop pass starts at once.
                If mState = Landador.DriverIO.ConnectionStates.Receiving Then
                    mState = Landador.DriverIO.ConnectionStates.Connected

                    If mRemoveParity Then
                        '------------------------------------------------------
                        '   Sono considerati i parlanti eliminando il bit
                        '   più significativo (MSB)
                        '------------------------------------------------------

                        RS232.ParityRemove(mInternalDataBuffer)
                    End If

                    '------------------------------------------------------
                    '   Invia i dati all'utente
                    '------------------------------------------------------
                    OnData(mInternalDataBuffer)
                End If
            Catch MyEx As IOTimeoutException
                ' A timeout exception returns mState to Connected and is reported like a missing
                ' reply.
                mState = Landador.DriverIO.ConnectionStates.Connected
                MyBase.OnTimeout()

            Catch MyEx As Exception
                ' When the channel is not closing, mState returns to Connected and the inner
                ' exception's message is preferred; the loop then waits for the next Receive.
                If Not mClosing Then
                    mState = Landador.DriverIO.ConnectionStates.Connected
                    If MyEx.InnerException Is Nothing Then
                        MyBase.OnError(MyEx.Message)
                    Else
                        MyBase.OnError(MyEx.InnerException.Message)
                    End If
                End If
            End Try
        Loop
    End Sub


End Class
