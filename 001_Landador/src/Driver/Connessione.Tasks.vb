Imports System.Globalization
Imports System.Text
Imports System.Threading
Imports Landador.Driver.Cosem
Imports Landador.Driver.CosemIC
Imports Landador.DriverIO

Namespace Driver

    ''' <summary>
    ''' Runtime of the connection: Connetti opens the physical channel on a worker thread and runs
    ''' the task in Task (polling, readout, object list, SAP list, generic profile) for the
    ''' connection's devices; Disconnetti stops it. IEC 62056-21 mode C, or DLMS over HDLC
    ''' (IEC 62056-46/-53) through TransportLayer and AssociationClient.
    ''' </summary>
    Partial Public Class Connessione

#Region " Costanti IEC 62056-21 "
        Private Const SOH As Byte = &H1
        Private Const STX As Byte = &H2
        Private Const ETX As Byte = &H3
        Private Const EOT As Byte = &H4
        Private Const ACK As Byte = &H6
        Private Const NAK As Byte = &H15
        Private Const LF As Byte = &HA

        ''' <summary>Wait added to the device timeout before a missing reply counts as lost.</summary>
        Private Const MarginMs As Integer = 2000
        ''' <summary>Pause of the polling loop between two passes over the devices.</summary>
        Private Const PollingPauseMs As Integer = 200
        ''' <summary>Association LN (class 15), whose attribute 2 is the object list.</summary>
        Private Const AssociationLNClassId As UShort = 15
#End Region

#Region " Stato del lavoro "
        Private mWorker As Thread
        Private ReadOnly mStopEvent As New ManualResetEvent(False)
        Private mStopRequested As Boolean

        ' Canale fisico e livello DLMS della sessione corrente (solo il thread di lavoro li usa).
        Private mChannel As ChannelPh
        Private mTransport As TransportLayer
        Private mClient As AssociationClient

        ' Risposta attesa dal thread di lavoro; la riempiono i gestori degli eventi.
        Private ReadOnly mReplyEvent As New AutoResetEvent(False)
        Private ReadOnly mReplyLock As New Object
        Private mIecMode As Boolean
        Private mChannelConnected As Boolean
        Private mReplyBytes As Byte()
        Private mReplyError As String
        Private mDlmsResults As List(Of GetDataResultPdu)
        Private mDlmsAssociated As Boolean
        Private mDlmsRawReply As Byte()
#End Region

#Region " Connetti / Disconnetti "

        ''' <summary>
        ''' Starts the task in Task on a background thread and returns at once. A call while the
        ''' task runs does nothing, and an inactive connection does not poll.
        ''' </summary>
        Public Sub Connetti()
            If Task = TaskType.Polling AndAlso Not Attivo Then Exit Sub
            SyncLock mReplyLock
                If mWorker IsNot Nothing AndAlso mWorker.IsAlive Then Exit Sub
                mStopRequested = False
                mStopEvent.Reset()
                mWorker = New Thread(AddressOf RunTask)
                mWorker.IsBackground = True
                mWorker.Name = "Connessione " & Name
                mWorker.CurrentCulture = Thread.CurrentThread.CurrentCulture
                mWorker.CurrentUICulture = Thread.CurrentThread.CurrentUICulture
                mWorker.Start()
            End SyncLock
        End Sub

        ''' <summary>
        ''' Stops the task: the exchange in progress ends (bounded by the device timeout), the
        ''' session is closed (IEC B0, DLMS release and DISC), the channel is closed and the
        ''' connection, its devices and their variables become Disconnesso.
        ''' </summary>
        Public Sub Disconnetti()
            Dim w As Thread
            SyncLock mReplyLock
                mStopRequested = True
                mStopEvent.Set()
                w = mWorker
            End SyncLock
            If w IsNot Nothing AndAlso w IsNot Thread.CurrentThread Then
                If Not w.Join(MaxDeviceTimeout() * 3 + MarginMs) Then
                    ' The worker is stuck in an exchange: closing the channel ends it.
                    CloseSession()
                    w.Join(MarginMs)
                End If
            End If
            CloseSession()
            SyncLock mReplyLock
                If mWorker Is w Then mWorker = Nothing
            End SyncLock
            For Each d As Dispositivo In Dispositivi.ToArray()
                d.StopWaiting()
                d.Online = True
                d.Status = StatoEnum.Disconnesso
            Next
            Status = StatoEnum.Disconnesso
        End Sub

        Private ReadOnly Property StopRequested() As Boolean
            Get
                Return mStopRequested
            End Get
        End Property

        ''' <summary>
        ''' Hook of Reset: the connection leaves the project, its task and channel stop.
        ''' </summary>
        Private Sub OnReset()
            Disconnetti()
        End Sub

        ''' <summary>
        ''' Hook of ChiudiConnessione: the task ends and the link is closed for good.
        ''' </summary>
        Private Sub OnChiudiConnessione()
            Disconnetti()
        End Sub

        Private Function MaxDeviceTimeout() As Integer
            Dim t As Integer = 1000
            For Each d As Dispositivo In Dispositivi.ToArray()
                If d.Timeout > t Then t = d.Timeout
            Next
            Return t
        End Function

#End Region

#Region " Esecuzione dei task "

        Private Sub RunTask()
            Try
                If Task = TaskType.Polling Then
                    RunPolling()
                Else
                    RunSingleDeviceTask()
                End If
            Catch ex As Exception
                Application2.Log().WriteError(My.Resources.TestiCommon.ConnessioneLogFormat(Name, ex.Message))
            Finally
                CloseSession()
            End Try
        End Sub

        ''' <summary>
        ''' Polling: every active device that is online and not waiting for its refresh time gets
        ''' one session; the loop runs until Disconnetti.
        ''' </summary>
        Private Sub RunPolling()
            Application2.Log().WriteInfo(My.Resources.TestiCommon.InitPollingFormat(Name))
            Do While Not StopRequested
                For Each d As Dispositivo In Dispositivi.ToArray()
                    If StopRequested Then Exit For
                    If Not d.Attivo OrElse Not d.Online OrElse d.IsWaiting Then Continue For
                    If IsSimulation Then
                        ' In simulation no I/O takes place: the values stay as written locally.
                        d.Status = StatoEnum.Connesso
                        d.IsWaiting = True
                        Continue For
                    End If
                    RunDeviceSession(d, TaskType.Polling)
                Next
                mStopEvent.WaitOne(PollingPauseMs)
            Loop
        End Sub

        ''' <summary>
        ''' Readout, object list, SAP list and generic profile work on Dispositivi(SelectedDeviceIndex)
        ''' once and end with PerformAction.
        ''' </summary>
        Private Sub RunSingleDeviceTask()
            Dim task As TaskType = Me.Task
            Dim d As Dispositivo = Nothing
            If SelectedDeviceIndex >= 0 AndAlso SelectedDeviceIndex < Dispositivi.Count Then
                d = Dispositivi(SelectedDeviceIndex)
                If task = TaskType.Readout Then ReadoutObjectList.Clear()
                RunDeviceSession(d, task)
            End If
            RaisePerformAction(d)
        End Sub

        ''' <summary>
        ''' One session with one device: channel, protocol session, statuses. Errors leave the
        ''' device in Errore and offline for WatchTime seconds.
        ''' </summary>
        Private Sub RunDeviceSession(ByVal d As Dispositivo, ByVal task As TaskType)
            Try
                OpenChannel(d)
                Application2.Log().WriteTrace(My.Resources.TestiCommon.ConnessioneDispositivoFormat(Name, d.Name, task.ToString))
                Status = StatoEnum.Connesso
                If d.IsProtocolIEC Then
                    IecSession(d, task)
                Else
                    DlmsSession(d, task)
                End If
                d.CurrentRetry = 0
                If task = TaskType.Polling Then
                    d.Status = StatoEnum.Connesso
                    d.IsWaiting = True
                End If
            Catch ex As Exception
                If StopRequested Then Exit Try
                ' A timeout's text (TimeoutText) already names the connection and the device.
                Application2.Log().WriteError(If(TypeOf ex Is TimeoutException, ex.Message, FormatDeviceMessage(d, ex.Message)))
                d.Status = StatoEnum.Errore
                If task = TaskType.Polling Then d.Online = False
                Status = StatoEnum.Errore
            Finally
                CloseSession()
            End Try
        End Sub

        ''' <summary>
        ''' Writes queued by Variabile.WriteValue, one after the other: write sends the value and
        ''' returns Nothing when the device took it, otherwise the text of the refusal.
        ''' </summary>
        Private Sub WriteQueued(ByVal d As Dispositivo, ByVal write As Func(Of Dispositivo, Variabile, Object, String))
            For n As Integer = 1 To d.Variabili.Count
                If StopRequested Then Exit Sub
                Dim v As Variabile = d.GetVarToWrite()
                If v Is Nothing Then Exit Sub
                Dim newValue As Object = v.ValueToWrite
                v.InScrittura = True
                Application2.Log().WriteInfo(FormatDeviceMessage(d, My.Resources.TestiCommon.ScritturaVariabileFormat(v.Name, Convert.ToString(newValue, CultureInfo.InvariantCulture))))
                Dim refusal As String = write(d, v, newValue)
                If refusal Is Nothing Then
                    v.Value = newValue
                    v.Status = StatoEnum.Connesso
                Else
                    VariableError(d, v, refusal)
                End If
                v.InScrittura = False
            Next
        End Sub

        ''' <summary>
        ''' Logs the error of one variable and puts it in Errore.
        ''' </summary>
        Private Sub VariableError(ByVal d As Dispositivo, ByVal v As Variabile, ByVal detail As String)
            Application2.Log().WriteError(FormatDeviceMessage(d, v.Name & " " & detail))
            v.Status = StatoEnum.Errore
        End Sub

#End Region

#Region " Canale fisico "

        ''' <summary>
        ''' Opens the channel of the connection's type and waits until it is connected.
        ''' </summary>
        Private Sub OpenChannel(ByVal d As Dispositivo)
            CloseSession()
            Dim ch As ChannelPh = CreateChannel(d)
            AddHandler ch.Connected, AddressOf Channel_Connected
            AddHandler ch.DataReceived, AddressOf Channel_Data
            AddHandler ch.Error, AddressOf Channel_Error
            AddHandler ch.Timeout, AddressOf Channel_Timeout
            AddHandler ch.Log, AddressOf Channel_Log
            SyncLock mReplyLock
                mChannel = ch
                mIecMode = True
                mChannelConnected = False
                ClearReply()
            End SyncLock
            ch.SetTimeout(Math.Max(d.Timeout, 1))
            ch.Connect()
            WaitReply(d)
            SyncLock mReplyLock
                If Not mChannelConnected Then
                    Throw New ApplicationException(My.Resources.TestiCommon.strTCPerror & " " & If(mReplyError, TimeoutText(d)))
                End If
            End SyncLock
        End Sub

        ''' <summary>
        ''' TCP to host:port, or the serial port with the device's line settings.
        ''' </summary>
        Private Function CreateChannel(ByVal d As Dispositivo) As ChannelPh
            If TipoConnessione = TipiConnessione.Seriale Then
                Dim sp As SerialParameters = If(d.IsProtocolIEC OrElse d.StartWithIEC, d.IecSerialParameters, d.DlmsSerialParameters)
                ' The IEC sign-on at 300 Bd 7E1; the option select then moves to the rate Z.
                If d.StartAt300 AndAlso (d.IsProtocolIEC OrElse d.StartWithIEC) Then sp = RS232.Iec7E1(300)
                Dim rs As New RS232(PortaCOM, sp)
                rs.SetFrameChecker(AddressOf IecFrameChecker)
                rs.SetRemoveParity(True)
                Return rs
            End If
            Dim tcp As New TcpChannel(New TCPParameters(HostRemoto, PortaRemota))
            tcp.SetFrameChecker(AddressOf IecFrameChecker)
            ' 7E1 meters behind a transparent gateway: the parity bit is cleared on IEC replies.
            tcp.SetRemoveParity(True)
            Return tcp
        End Function

        ''' <summary>
        ''' Ends the DLMS layers and closes the channel; safe to call more than once.
        ''' </summary>
        Private Sub CloseSession()
            Dim ch As ChannelPh
            SyncLock mReplyLock
                ch = mChannel
                mChannel = Nothing
                mTransport = Nothing
                mClient = Nothing
                mChannelConnected = False
            End SyncLock
            If ch Is Nothing Then Exit Sub
            RemoveHandler ch.Connected, AddressOf Channel_Connected
            RemoveHandler ch.DataReceived, AddressOf Channel_Data
            RemoveHandler ch.Error, AddressOf Channel_Error
            RemoveHandler ch.Timeout, AddressOf Channel_Timeout
            RemoveHandler ch.Log, AddressOf Channel_Log
            Try
                ch.Disconnect()
            Catch ex As Exception
                Application2.Log().WriteTrace(My.Resources.TestiCommon.ConnessioneLogFormat(Name, ex.Message))
            End Try
        End Sub

        Private Sub Channel_Connected(ByVal sender As Object, ByVal e As EventArgs)
            SyncLock mReplyLock
                If sender IsNot mChannel Then Exit Sub
                mChannelConnected = True
            End SyncLock
            mReplyEvent.Set()
        End Sub

        Private Sub Channel_Data(ByVal sender As Object, ByVal bytes As Byte())
            SyncLock mReplyLock
                If sender IsNot mChannel OrElse Not mIecMode Then Exit Sub
                mReplyBytes = bytes
            End SyncLock
            mReplyEvent.Set()
        End Sub

        Private Sub Channel_Error(ByVal sender As Object, ByVal message As String)
            SyncLock mReplyLock
                If sender IsNot mChannel Then Exit Sub
                mReplyError = message
            End SyncLock
            mReplyEvent.Set()
        End Sub

        ''' <summary>
        ''' Ends the wait; the waiting task words the timeout with its device (TimeoutText).
        ''' </summary>
        Private Sub Channel_Timeout(ByVal sender As Object, ByVal e As EventArgs)
            SyncLock mReplyLock
                If sender IsNot mChannel Then Exit Sub
            End SyncLock
            mReplyEvent.Set()
        End Sub

        Private Function TimeoutText(ByVal d As Dispositivo) As String
            Return My.Resources.TestiCommon.ConnessioneTimeOutFormat(Name, d.Name, Math.Max(d.Timeout, 1))
        End Function

        ''' <summary>
        ''' Communication log: IEC frames as text with the control characters named, HDLC frames
        ''' in hexadecimal.
        ''' </summary>
        Private Sub Channel_Log(ByVal sender As Object, ByVal bytes As Byte(), ByVal outgoing As Boolean)
            If bytes Is Nothing Then Exit Sub
            Dim text As String
            If mIecMode Then
                text = ControlCharsToText(Encoding.ASCII.GetString(bytes))
            Else
                text = BitConverter.ToString(bytes)
            End If
            Application2.Log().WriteTrace(My.Resources.TestiCommon.ConnessioneLogFormat(Name, If(outgoing, ">> ", "<< ") & text))
        End Sub

        ''' <summary>
        ''' Forgets the last reply and its error before a new request; called under mReplyLock.
        ''' </summary>
        Private Sub ClearReply()
            mReplyBytes = Nothing
            mDlmsResults = Nothing
            mDlmsRawReply = Nothing
            mReplyError = Nothing
            mReplyEvent.Reset()
        End Sub

        ''' <summary>
        ''' Waits for the event set by a handler; Disconnetti interrupts the wait.
        ''' </summary>
        Private Sub WaitReply(ByVal d As Dispositivo)
            Dim waits As WaitHandle() = {mReplyEvent, mStopEvent}
            Dim i As Integer = WaitHandle.WaitAny(waits, Math.Max(d.Timeout, 1) + MarginMs)
            If i = 1 Then Throw New OperationCanceledException()
            If i = WaitHandle.WaitTimeout Then
                SyncLock mReplyLock
                    If mReplyError Is Nothing Then mReplyError = TimeoutText(d)
                End SyncLock
            End If
        End Sub

#End Region

#Region " IEC 62056-21 "

        ''' <summary>
        ''' Frame end for the IEC replies: a single ACK/NAK, a line ending in CR LF (identification),
        ''' or ETX/EOT followed by the BCC.
        ''' </summary>
        Private Shared Function IecFrameChecker(ByVal buffer As Byte()) As Integer
            If buffer Is Nothing OrElse buffer.Length = 0 Then Return -3
            Dim first As Byte = CByte(buffer(0) And &H7F)
            If buffer.Length = 1 AndAlso (first = ACK OrElse first = NAK) Then Return -2
            If first = SOH OrElse first = STX Then
                For i As Integer = 1 To buffer.Length - 2
                    Dim b As Byte = CByte(buffer(i) And &H7F)
                    If b = ETX OrElse b = EOT Then Return -2
                Next
                Return -3
            End If
            If buffer.Length >= 2 AndAlso (buffer(buffer.Length - 1) And &H7F) = LF Then Return -2
            Return -3
        End Function

        ''' <summary>
        ''' One request, one reply. Nothing is returned for requests without a reply (B0).
        ''' </summary>
        Private Function IecExchange(ByVal d As Dispositivo, ByVal request As Byte(), ByVal expectReply As Boolean) As Byte()
            If d.DelayBetweenMessages > 0 Then Thread.Sleep(d.DelayBetweenMessages)
            Dim ch As ChannelPh
            SyncLock mReplyLock
                ch = mChannel
                ClearReply()
            End SyncLock
            If ch Is Nothing Then Throw New OperationCanceledException()
            If Not expectReply Then
                If Not ch.Send(request) Then Throw New ApplicationException(My.Resources.TestiCommon.SocketDisconnected)
                Return Nothing
            End If
            ch.SendAndReceive(request)
            WaitReply(d)
            SyncLock mReplyLock
                If mReplyBytes Is Nothing OrElse mReplyBytes.Length = 0 Then
                    Throw New TimeoutException(If(mReplyError, TimeoutText(d)))
                End If
                Return mReplyBytes
            End SyncLock
        End Function

        ''' <summary>
        ''' Receives without sending (mode A: the data block follows the identification).
        ''' </summary>
        Private Function IecReceive(ByVal d As Dispositivo) As Byte()
            SyncLock mReplyLock
                ClearReply()
            End SyncLock
            mChannel.Receive()
            WaitReply(d)
            SyncLock mReplyLock
                If mReplyBytes Is Nothing Then Throw New TimeoutException(If(mReplyError, TimeoutText(d)))
                Return mReplyBytes
            End SyncLock
        End Function

        ''' <summary>
        ''' SOH cmd [STX data] ETX BCC, the BCC being the XOR from after SOH up to ETX.
        ''' </summary>
        Private Shared Function IecCommand(ByVal command As String, ByVal data As String) As Byte()
            Dim body As String = command
            If data IsNot Nothing Then body &= ChrW(STX) & data
            body &= ChrW(ETX)
            Dim b As Byte() = Encoding.ASCII.GetBytes(body)
            Dim frame As New List(Of Byte)
            frame.Add(SOH)
            frame.AddRange(b)
            frame.Add(ByteUtils.ComputeChecksum(b))
            Return frame.ToArray()
        End Function

        ''' <summary>
        ''' True when the frame starts with SOH/STX and its last byte is the BCC of the bytes after
        ''' the first one up to ETX/EOT.
        ''' </summary>
        Private Shared Function IecBccOk(ByVal frame As Byte()) As Boolean
            If frame Is Nothing OrElse frame.Length < 3 Then Return False
            Dim body(frame.Length - 3) As Byte
            Array.Copy(frame, 1, body, 0, body.Length)
            Return ByteUtils.ComputeChecksum(body) = frame(frame.Length - 1)
        End Function

        Private Shared Function IecText(ByVal b As Byte()) As String
            Return Encoding.ASCII.GetString(b)
        End Function

        ''' <summary>
        ''' Sign-on and identification; returns the baud-rate character Z.
        ''' </summary>
        Private Function IecSignOn(ByVal d As Dispositivo) As Char
            d.SetPhase(ProtocolStage.Start)
            Dim reply As String = IecText(IecExchange(d, Encoding.ASCII.GetBytes("/?" & d.IndirizzoIEC & "!" & vbCrLf), True))
            If reply.Length < 5 OrElse reply(0) <> "/"c Then
                Throw New ApplicationException(My.Resources.TestiDlms.BadMessage & " " & ControlCharsToText(reply))
            End If
            Return reply(4)
        End Function

        ''' <summary>ACK V Z Y CR LF (option select).</summary>
        Private Shared Function IecOptionSelect(ByVal protocol As Char, ByVal z As Char, ByVal mode As Char) As Byte()
            Return Encoding.ASCII.GetBytes(ChrW(ACK) & protocol & z & mode & vbCrLf)
        End Function

        ''' <summary>
        ''' Option select: on a serial line (not mode A) the request goes out at the sign-on rate and
        ''' the reply comes at the rate of Z (IEC 62056-21 mode C/E).
        ''' </summary>
        Private Function IecOptionSelectExchange(ByVal d As Dispositivo, ByVal request As Byte(), ByVal z As Char, ByVal expectReply As Boolean) As Byte()
            Dim rs As RS232 = TryCast(mChannel, RS232)
            Dim baud As Integer = RS232.IecBaudRate(z)
            If rs Is Nothing OrElse d.ModeA OrElse baud = 0 Then Return IecExchange(d, request, expectReply)
            IecExchange(d, request, False)
            rs.ChangeBaudRate(baud)
            If Not expectReply Then Return Nothing
            Return IecReceive(d)
        End Function

        Private Sub IecSession(ByVal d As Dispositivo, ByVal task As TaskType)
            Dim z As Char = IecSignOn(d)
            If task = TaskType.Readout Then
                IecReadout(d, z)
                Exit Sub
            End If
            If task <> TaskType.Polling Then
                Throw New ApplicationException(My.Resources.TestiDlms.BadCommand)
            End If

            ' Programming mode with the password.
            Dim reply As Byte() = IecOptionSelectExchange(d, IecOptionSelect("0"c, z, "1"c), z, True)
            If reply(0) <> SOH OrElse Not IecBccOk(reply) Then
                Throw New ApplicationException(My.Resources.TestiDlms.ModeControlError & " " & ControlCharsToText(IecText(reply)))
            End If
            If Not String.IsNullOrEmpty(d.PasswordLogin) Then
                reply = IecExchange(d, IecCommand("P1", "(" & d.PasswordLogin & ")"), True)
                If reply(0) <> ACK Then
                    Throw New ApplicationException(My.Resources.TestiDlms.ProtocolControlError & " " & ControlCharsToText(IecText(reply)))
                End If
            End If

            Try
                For Each v As Variabile In d.Variabili.ToArray()
                    If StopRequested Then Exit For
                    If v.Attivo Then IecReadVariable(d, v)
                Next
                WriteQueued(d, AddressOf IecWrite)
            Finally
                ' Break: ends the programming mode; the meter gives no reply.
                If mChannel IsNot Nothing Then
                    Try
                        IecExchange(d, IecCommand("B0", Nothing), False)
                    Catch ex As Exception
                        Application2.Log().WriteTrace(FormatDeviceMessage(d, ex.Message))
                    End Try
                End If
            End Try
        End Sub

        ''' <summary>
        ''' R1 of one address; a reply with a wrong BCC, or a NAK, is asked again up to
        ''' RetryOnLRCError times.
        ''' </summary>
        Private Sub IecReadVariable(ByVal d As Dispositivo, ByVal v As Variabile)
            Dim request As Byte() = IecCommand("R1", v.Indirizzo & "()")
            d.CurrentRetry = 0
            Do
                Dim reply As Byte() = IecExchange(d, request, True)
                If reply(0) = STX AndAlso IecBccOk(reply) Then
                    Dim value As String = Nothing
                    If IecParseValue(IecText(reply), value) Then
                        v.Value = value
                        v.Status = StatoEnum.Connesso
                    Else
                        VariableError(d, v, My.Resources.TestiDlms.CaratteriNonRiconosciuti & " " & ControlCharsToText(IecText(reply)))
                    End If
                    Exit Sub
                End If
                d.CurrentRetry += 1
                Application2.Log().WriteError(FormatDeviceMessage(d, v.Name & " " & My.Resources.TestiDlms.LRC_Error & " " & ControlCharsToText(IecText(reply))))
                If d.CurrentRetry > d.RetryOnLRCError Then
                    v.Status = StatoEnum.Errore
                    Exit Sub
                End If
                Application2.Log().WriteTrace(FormatDeviceMessage(d, My.Resources.TestiCommon.Retries & " " & d.CurrentRetry.ToString))
            Loop
        End Sub

        ''' <summary>
        ''' STX addr(value[*unit]) ETX BCC: gives the value without its unit. False for an
        ''' (ERROR) reply or a reply without brackets.
        ''' </summary>
        Private Shared Function IecParseValue(ByVal reply As String, ByRef value As String) As Boolean
            Dim open As Integer = reply.IndexOf("("c)
            If open < 0 Then Return False
            Dim close As Integer = reply.IndexOf(")"c, open + 1)
            If close < 0 Then Return False
            Dim content As String = reply.Substring(open + 1, close - open - 1)
            If content.StartsWith("ERROR", StringComparison.OrdinalIgnoreCase) Then Return False
            Dim star As Integer = content.IndexOf("*"c)
            If star >= 0 Then content = content.Substring(0, star)
            value = content
            Return True
        End Function

        ''' <summary>
        ''' One write queued by Variabile.WriteValue: W1 addr(value), ACK expected.
        ''' </summary>
        Private Function IecWrite(ByVal d As Dispositivo, ByVal v As Variabile, ByVal newValue As Object) As String
            Dim text As String = Convert.ToString(newValue, CultureInfo.InvariantCulture)
            Dim reply As Byte() = IecExchange(d, IecCommand("W1", v.Indirizzo & "(" & text & ")"), True)
            If reply(0) = ACK Then Return Nothing
            Return My.Resources.TestiDlms.BadCommand & " " & ControlCharsToText(IecText(reply))
        End Function

        ''' <summary>
        ''' Data readout (ACK 0 Z 0, or nothing in mode A): every data line of the block through
        ''' DataItem.Parse into ReadoutObjectList.
        ''' </summary>
        Private Sub IecReadout(ByVal d As Dispositivo, ByVal z As Char)
            Dim reply As Byte()
            If d.ModeA Then
                reply = IecReceive(d)
            Else
                reply = IecOptionSelectExchange(d, IecOptionSelect("0"c, z, "0"c), z, True)
            End If
            If reply(0) <> STX OrElse Not IecBccOk(reply) Then
                Throw New ApplicationException(My.Resources.TestiDlms.LRC_Error & " " & ControlCharsToText(IecText(reply)))
            End If
            Dim text As String = Encoding.ASCII.GetString(reply, 1, reply.Length - 3)
            For Each line As String In text.Split(New String() {vbCrLf}, StringSplitOptions.RemoveEmptyEntries)
                If line = "!" Then Exit For
                Dim item As DataItem = DataItem.Parse(line)
                If item IsNot Nothing Then ReadoutObjectList.Add(item)
            Next
            d.Status = StatoEnum.Connesso
        End Sub

#End Region

#Region " DLMS "

        Private Sub DlmsSession(ByVal d As Dispositivo, ByVal task As TaskType)
            If d.StartWithIEC Then
                ' Mode E: IEC sign-on, then ACK 2 Z 2 switches the meter to HDLC.
                Dim z As Char = IecSignOn(d)
                Dim request As Byte() = IecOptionSelect("2"c, z, "2"c)
                If d.ResponseOnSetMode Then
                    Dim reply As Byte() = IecOptionSelectExchange(d, request, z, True)
                    If reply(0) <> ACK Then Throw New ApplicationException(My.Resources.TestiDlms.ModeControlError & " " & ControlCharsToText(IecText(reply)))
                Else
                    IecOptionSelectExchange(d, request, z, False)
                End If
                ' HDLC goes on with the device's DLMS line settings (8N1).
                Dim rs As RS232 = TryCast(mChannel, RS232)
                If rs IsNot Nothing Then rs.SetLineSettings(d.DlmsSerialParameters)
            End If

            ' HDLC link (SNRM/UA) through TransportLayer, then the association.
            Dim ch As ChannelPh = mChannel
            Dim tl As TransportLayer
            SyncLock mReplyLock
                mIecMode = False
                ' TransportLayer puts the channel on HDLC frames, parity bit kept.
                tl = New TransportLayer(ch, d, New LinkOptions)
                mTransport = tl
            End SyncLock
            d.SetPhase(ProtocolStage.Start)
            tl.Connect()
            WaitLinkState(d, tl, Hdlc.HDLCProtocolState.NRM)

            Dim cl As New AssociationClient(tl, New LinkOptions)
            cl.SetConnectedHandler(AddressOf Client_Connected)
            cl.SetDataHandler(AddressOf Client_Data)
            cl.SetMessageHandler(AddressOf Client_Message)
            cl.AddLogHandler(AddressOf Client_Log)
            SyncLock mReplyLock
                mClient = cl
                mDlmsAssociated = False
                ClearReply()
            End SyncLock
            cl.Associate(d.Referencing, d.Conformance, d.Authentication, d.AuthenticationValue)
            WaitReply(d)
            SyncLock mReplyLock
                If Not mDlmsAssociated Then Throw New ApplicationException(My.Resources.TestiDlms.BadMessage & " " & If(mReplyError, TimeoutText(d)))
            End SyncLock

            Try
                Select Case task
                    Case TaskType.Polling
                        DlmsPolling(d)
                    Case TaskType.ReadObjectList
                        DlmsReadObjectList(d)
                    Case TaskType.ReadSapAssignmentList
                        DlmsReadSapAssignmentList(d)
                    Case TaskType.ReadGenericProfile
                        DlmsReadGenericProfile(d)
                    Case Else
                        Throw New ApplicationException(My.Resources.TestiDlms.BadCommand)
                End Select
            Finally
                DlmsRelease(d, cl, tl)
            End Try
        End Sub

        Private Sub WaitLinkState(ByVal d As Dispositivo, ByVal tl As TransportLayer, ByVal state As Hdlc.HDLCProtocolState)
            Dim limit As DateTime = DateTime.Now.AddMilliseconds(Math.Max(d.Timeout, 1) + MarginMs)
            Do While tl.GetState() <> state
                If DateTime.Now > limit Then Throw New TimeoutException(TimeoutText(d))
                If mStopEvent.WaitOne(10) Then Throw New OperationCanceledException()
            Loop
        End Sub

        ''' <summary>
        ''' RLRQ (the RLRE is awaited for at most the device timeout), then DISC.
        ''' </summary>
        Private Sub DlmsRelease(ByVal d As Dispositivo, ByVal cl As AssociationClient, ByVal tl As TransportLayer)
            Try
                mReplyEvent.Reset()
                If cl.GetState() = ClientState.AssociationOpened AndAlso tl.GetState() = Hdlc.HDLCProtocolState.NRM Then
                    cl.Release(True)
                    mReplyEvent.WaitOne(Math.Max(d.Timeout, 1))
                End If
                If tl.GetState() = Hdlc.HDLCProtocolState.NRM Then
                    tl.Disconnect()
                    Dim limit As DateTime = DateTime.Now.AddMilliseconds(Math.Max(d.Timeout, 1))
                    Do While tl.GetState() <> Hdlc.HDLCProtocolState.NDM AndAlso DateTime.Now < limit
                        Thread.Sleep(10)
                    Loop
                End If
            Catch ex As Exception
                Application2.Log().WriteTrace(FormatDeviceMessage(d, ex.Message))
            End Try
        End Sub

        Private Sub Client_Connected(ByVal sender As Object, ByVal e As EventArgs)
            SyncLock mReplyLock
                If sender IsNot mClient Then Exit Sub
                mDlmsAssociated = True
            End SyncLock
            mReplyEvent.Set()
        End Sub

        Private Sub Client_Data(ByVal sender As Object, ByVal e As DataReceivedArgs)
            SyncLock mReplyLock
                If sender IsNot mClient Then Exit Sub
                ' The client reuses its list: keep a copy.
                mDlmsResults = New List(Of GetDataResultPdu)(e.Values)
            End SyncLock
            mReplyEvent.Set()
        End Sub

        ''' <summary>
        ''' Rejections, exception responses and replies the client does not expect (the SET and
        ''' WRITE responses among them) arrive here, the raw frame between "&gt;&gt;" and "&lt;&lt;".
        ''' </summary>
        Private Sub Client_Message(ByVal sender As Object, ByVal e As MsgEventArgs)
            SyncLock mReplyLock
                If sender IsNot mClient Then Exit Sub
                mReplyError = e.Message
                mDlmsRawReply = RawFrameOf(e.Message)
            End SyncLock
            Application2.Log().WriteTrace(My.Resources.TestiCommon.ConnessioneLogFormat(Name, e.Message))
            mReplyEvent.Set()
        End Sub

        Private Sub Client_Log(ByVal sender As Object, ByVal e As LogMsgEventArgs)
            If Not e.OutGoing Then
                ' The client logs the RLRE before it handles it: its arrival ends the wait of the release.
                Dim cl As AssociationClient = mClient
                If sender Is cl AndAlso cl.GetState() = ClientState.AssociationClosing Then mReplyEvent.Set()
            End If
            Application2.Log().WriteTrace(My.Resources.TestiCommon.ConnessioneLogFormat(Name, e.Message))
        End Sub

        Private Shared Function RawFrameOf(ByVal message As String) As Byte()
            Dim s As Integer = message.LastIndexOf(">>", StringComparison.Ordinal)
            Dim t As Integer = message.LastIndexOf("<<", StringComparison.Ordinal)
            If s < 0 OrElse t < s + 2 Then Return Nothing
            Dim hex As String = message.Substring(s + 2, t - s - 2)
            If hex.Length = 0 Then Return New Byte() {}
            Dim parts As String() = hex.Split("-"c)
            Dim b(parts.Length - 1) As Byte
            For i As Integer = 0 To parts.Length - 1
                If Not Byte.TryParse(parts(i), NumberStyles.HexNumber, CultureInfo.InvariantCulture, b(i)) Then Return Nothing
            Next
            Return b
        End Function

        ''' <summary>
        ''' READ (SN) and waits for the results.
        ''' </summary>
        Private Function DlmsRead(ByVal d As Dispositivo, ByVal requests As List(Of AccessRequest)) As List(Of GetDataResultPdu)
            Return DlmsRequest(d, Sub() mClient.GetAttributes(requests))
        End Function

        ''' <summary>
        ''' GET (LN) and waits for the results.
        ''' </summary>
        Private Function DlmsGet(ByVal d As Dispositivo, ByVal descriptors As List(Of AttributeDescriptor)) As List(Of GetDataResultPdu)
            Return DlmsRequest(d, Sub() mClient.GetAttributes(descriptors))
        End Function

        Private Function DlmsRequest(ByVal d As Dispositivo, ByVal send As Action) As List(Of GetDataResultPdu)
            DlmsExchange(d, send)
            SyncLock mReplyLock
                If mDlmsResults Is Nothing Then
                    Throw New ApplicationException(If(mReplyError, TimeoutText(d)))
                End If
                Return mDlmsResults
            End SyncLock
        End Function

        ''' <summary>
        ''' One DLMS request: the pause between messages, send, then the wait for the handlers
        ''' (results, message, timeout or Disconnetti). Without a session the request is cancelled.
        ''' </summary>
        Private Sub DlmsExchange(ByVal d As Dispositivo, ByVal send As Action)
            If d.DelayBetweenMessages > 0 Then Thread.Sleep(d.DelayBetweenMessages)
            SyncLock mReplyLock
                If mClient Is Nothing Then Throw New OperationCanceledException()
                ClearReply()
            End SyncLock
            send()
            WaitReply(d)
        End Sub

        ''' <summary>
        ''' The attribute results of one object, handed to ApplyValues.
        ''' </summary>
        Private Sub DlmsReadElement(ByVal d As Dispositivo, ByVal el As ObjectListElement)
            el.ApplyValues(DlmsReadAttributes(d, el.ClassInstance))
        End Sub

        ''' <summary>
        ''' The attributes of one interface class object: GET of its descriptors (LN) or READ of
        ''' its sub-PDUs (SN).
        ''' </summary>
        Private Function DlmsReadAttributes(ByVal d As Dispositivo, ByVal ic As BaseIC) As List(Of GetDataResultPdu)
            If d.IsReferencingLN Then Return DlmsGet(d, ic.GetAttributeDescriptors())
            Return DlmsRead(d, ic.GetSubPDUs())
        End Function

        Private Sub DlmsPolling(ByVal d As Dispositivo)
            For Each v As Variabile In d.Variabili.ToArray()
                If StopRequested Then Exit Sub
                If Not v.Attivo Then Continue For
                Try
                    If v.Element Is Nothing OrElse v.Element.ClassInstance Is Nothing Then
                        Throw New ApplicationException(My.Resources.TestiDlms.NoObject)
                    End If
                    DlmsReadElement(d, v.Element)
                    If v.Element.ClassInstance.ErrorResult = DataAccessResult.DataAccessResultValues.Success Then
                        ' An attribute the element decodes no value for (a profile buffer) shows its text.
                        v.Value = If(v.Element.Value, v.Element.ValueString)
                        v.Status = StatoEnum.Connesso
                    Else
                        VariableError(d, v, v.Element.ClassInstance.ErrorResult.ToString)
                    End If
                Catch ex As OperationCanceledException
                    Throw
                Catch ex As Exception
                    VariableError(d, v, ex.Message)
                End Try
            Next
            WriteQueued(d, AddressOf DlmsWrite)

            ' Profile export requested through the device's tags.
            Dim export As Object = d.GetExportRequest().Value
            If export IsNot Nothing AndAlso TypeOf export Is Boolean AndAlso CBool(export) Then
                Try
                    DlmsReadGenericProfile(d)
                Catch ex As OperationCanceledException
                    Throw
                Catch ex As Exception
                    ' A failed export does not put the device in error; the request is dropped.
                    Application2.Log().WriteError(FormatDeviceMessage(d, My.Resources.TestiDlms.GenericProfileNotCreated & ex.Message))
                    d.GetExportRequest().Value = False
                End Try
            End If
        End Sub

        ''' <summary>
        ''' One write queued by Variabile.WriteValue: SET (LN) or WRITE (SN) of the element's
        ''' attribute. A value that cannot be sent is refused here with its error.
        ''' </summary>
        Private Function DlmsWrite(ByVal d As Dispositivo, ByVal v As Variabile, ByVal newValue As Object) As String
            Try
                Dim data As Cosem.Data = DlmsValue(v.TipoDati, newValue)
                Dim apdu As List(Of Byte)
                Dim el As ObjectListElement = v.Element
                If d.IsReferencingLN Then
                    Dim normal As New NormalSetRequest
                    normal.SetInvokeIdAndPriority(New InvokeIdAndPriority(1, True, False))
                    normal.SetAttributeDescriptor(New AttributeDescriptor(el.LogicalName, CType(el.ClassID, CosemIC.ClassID), CSByte(el.AttributeID)))
                    normal.SetData(data)
                    Dim setReq As New SetRequestPdu
                    setReq.SetSetType(SetTypeEnum.Normal)
                    setReq.SetSubPdu(normal)
                    apdu = setReq.ToBytes()
                Else
                    ' write-request: tag 6, one variable-access-specification, one data.
                    apdu = New List(Of Byte)
                    apdu.Add(CByte(Pdu.PduType.WriteRequest))
                    apdu.AddRange(TextFormatter.EncodeLength(1))
                    apdu.AddRange(New AccessRequest(el.ClassInstance(el.AttributeID)).ToBytes())
                    apdu.AddRange(TextFormatter.EncodeLength(1))
                    apdu.AddRange(data.Bytes)
                End If
                If DlmsSendForResult(d, apdu.ToArray()) Then Return Nothing
                Return My.Resources.TestiDlms.BadCommand & " " & If(mReplyError, String.Empty)
            Catch ex As OperationCanceledException
                Throw
            Catch ex As Exception
                Return If(ex.Message, String.Empty)
            End Try
        End Function

        ''' <summary>
        ''' Sends a SET or WRITE request and checks its response: set-response-normal
        ''' (C5 01 invoke result) or write-response (0D count CHOICE), 0 meaning success.
        ''' </summary>
        Private Function DlmsSendForResult(ByVal d As Dispositivo, ByVal apdu As Byte()) As Boolean
            DlmsExchange(d, Sub() mTransport.SendApdu(apdu))
            Dim raw As Byte()
            SyncLock mReplyLock
                raw = mDlmsRawReply
            End SyncLock
            If raw Is Nothing OrElse raw.Length < 3 Then Return False
            Select Case raw(0)
                Case Pdu.PduType.SetResponse
                    Return raw.Length >= 4 AndAlso raw(1) = SetTypeEnum.Normal AndAlso raw(3) = 0
                Case Pdu.PduType.WriteResponse
                    Return raw(2) = 0
                Case Else
                    Return False
            End Select
        End Function

        ''' <summary>
        ''' The A-XDR value of a queued write, by the variable's data type.
        ''' </summary>
        Private Shared Function DlmsValue(ByVal tipoDati As Integer, ByVal value As Object) As Cosem.Data
            Dim data As New Cosem.Data
            Select Case CType(tipoDati, Cosem.Data.DataType)
                Case Cosem.Data.DataType.TypeBoolean
                    Dim x As New TypeBoolean : x.Value = CBool(value) : data.Value = x
                Case Cosem.Data.DataType.TypeInteger8
                    Dim x As New TypeInteger8 : x.Value = CSByte(value) : data.Value = x
                Case Cosem.Data.DataType.TypeInteger16
                    Dim x As New TypeInteger16 : x.Value = CShort(value) : data.Value = x
                Case Cosem.Data.DataType.TypeInteger32
                    Dim x As New TypeInteger32 : x.Value = CInt(value) : data.Value = x
                Case Cosem.Data.DataType.TypeInteger64
                    Dim x As New TypeInteger64 : x.Value = CLng(value) : data.Value = x
                Case Cosem.Data.DataType.TypeUnsigned8
                    Dim x As New TypeUnsigned8 : x.Value = CByte(value) : data.Value = x
                Case Cosem.Data.DataType.TypeUnsigned16
                    Dim x As New TypeUnsigned16 : x.Value = CUShort(value) : data.Value = x
                Case Cosem.Data.DataType.TypeUnsigned32
                    Dim x As New TypeUnsigned32 : x.Value = CUInt(value) : data.Value = x
                Case Cosem.Data.DataType.TypeUnsigned64
                    Dim x As New TypeUnsigned64 : x.Value = CULng(value) : data.Value = x
                Case Cosem.Data.DataType.TypeEnum
                    Dim x As New TypeEnum : x.Value = CByte(value) : data.Value = x
                Case Cosem.Data.DataType.TypeFloat32
                    Dim x As New TypeFloat32 : x.Value = CSng(value) : data.Value = x
                Case Cosem.Data.DataType.TypeFloat64
                    Dim x As New TypeFloat64 : x.Value = CDbl(value) : data.Value = x
                Case Cosem.Data.DataType.VisibleString
                    Dim x As New VisibleString : x.Value = Encoding.ASCII.GetBytes(CStr(value)) : data.Value = x
                Case Cosem.Data.DataType.OctetString
                    Dim x As New OctetString
                    If TypeOf value Is Byte() Then x.Value = DirectCast(value, Byte()) Else x.Value = Encoding.ASCII.GetBytes(CStr(value))
                    data.Value = x
                Case Else
                    Throw New ApplicationException(OPCError.OPC_E_BADTYPE)
            End Select
            Return data
        End Function

        ''' <summary>
        ''' The association's object list (SN 0xFA08, LN class 15 0.0.40.0.0.255 attribute 2)
        ''' into Dispositivo.ObjectList, then each element's attributes.
        ''' </summary>
        Private Sub DlmsReadObjectList(ByVal d As Dispositivo)
            Dim results As List(Of GetDataResultPdu)
            If d.IsReferencingLN Then
                Dim ln As New OctetString
                ln.ValueString = "0.0.40.0.0.255"
                results = DlmsGet(d, New List(Of AttributeDescriptor) From {New AttributeDescriptor(ln, CType(AssociationLNClassId, CosemIC.ClassID), 2)})
            Else
                Dim sn As New ObjectName
                sn.Value = &HFA08US
                results = DlmsRead(d, New List(Of AccessRequest) From {New AccessRequest(sn)})
            End If
            If results.Count = 0 OrElse results(0).DataValue Is Nothing Then
                Throw New ApplicationException(My.Resources.TestiDlms.ErroreLetturaListaOggetti)
            End If

            d.ObjectList.Clear()
            Dim list As SequenceArray = TryCast(results(0).DataValue.Value, SequenceArray)
            If list Is Nothing Then Throw New ApplicationException(My.Resources.TestiDlms.ErroreLetturaListaOggetti)
            For Each item As Cosem.Data In list.Elements
                d.ObjectList.Add(ParseObjectListItem(item, d.IsReferencingLN))
            Next

            For i As Integer = 0 To d.ObjectList.Count - 1
                If StopRequested Then Exit Sub
                Dim el As ObjectListElement = d.ObjectList(i)
                If el.ClassInstance IsNot Nothing Then
                    Try
                        DlmsReadElement(d, el)
                    Catch ex As OperationCanceledException
                        Throw
                    Catch ex As Exception
                        Application2.Log().WriteError(FormatDeviceMessage(d, My.Resources.TestiDlms.ErroreLetturaListaOggetti & " " & el.LogicalName.ToString & " " & ex.Message))
                    End Try
                End If
                d.RaiseObjectListReaded(i + 1)
            Next
            d.UpdateGenericProfile()
        End Sub

        ''' <summary>
        ''' One object_list_element: SN {base_name, class_id, version, logical_name};
        ''' LN {class_id, version, logical_name, access_rights}.
        ''' </summary>
        Private Shared Function ParseObjectListItem(ByVal item As Cosem.Data, ByVal isLN As Boolean) As ObjectListElement
            Dim f As List(Of Cosem.Data) = CType(item.Value, SequenceArray).Elements
            Dim el As New ObjectListElement
            Dim k As Integer = 0
            If Not isLN Then
                el.BaseName = CUShort(Convert.ToInt32(f(0).Value.GetValue()) And &HFFFF)
                k = 1
            End If
            Dim classId As UShort = CUShort(Convert.ToInt32(f(k).Value.GetValue()))
            el.Version = CByte(Convert.ToInt32(f(k + 1).Value.GetValue()))
            Dim ln As New OctetString
            ln.Value = CType(f(k + 2).Value, OctetString).Value
            el.LogicalName = ln
            If isLN AndAlso f.Count > 3 Then el.AccessRight = ParseAccessRights(f(3))
            ' ClassID last: its setter builds the class instance from the names set above.
            el.ClassID = classId
            Return el
        End Function

        ''' <summary>
        ''' access_rights: {attribute_access array of {id, mode, selectors}, method_access array of
        ''' {id, mode}}.
        ''' </summary>
        Private Shared Function ParseAccessRights(ByVal item As Cosem.Data) As AccessRight
            Dim ar As New AccessRight
            Dim parts As List(Of Cosem.Data) = CType(item.Value, SequenceArray).Elements
            For Each a As Cosem.Data In CType(parts(0).Value, SequenceArray).Elements
                Dim af As List(Of Cosem.Data) = CType(a.Value, SequenceArray).Elements
                ar.AttributeAccessList.Add(New AttributeAccessItem(CSByte(Convert.ToInt32(af(0).Value.GetValue())), CType(Convert.ToInt32(af(1).Value.GetValue()), AccessMode)))
            Next
            Return ar
        End Function

        ''' <summary>
        ''' SAP assignment list (SN 0xFC08, LN class 17 0.0.41.0.0.255 attribute 2): {SAP,
        ''' logical_device_name} pairs.
        ''' </summary>
        Private Sub DlmsReadSapAssignmentList(ByVal d As Dispositivo)
            Dim results As List(Of GetDataResultPdu) = DlmsReadAttributes(d, New SapAssignment)
            d.SapAssignmentList.Clear()
            If results.Count = 0 OrElse results(0).DataValue Is Nothing Then Exit Sub
            Dim list As SequenceArray = TryCast(results(0).DataValue.Value, SequenceArray)
            If list Is Nothing Then Exit Sub
            For Each item As Cosem.Data In list.Elements
                Dim f As List(Of Cosem.Data) = CType(item.Value, SequenceArray).Elements
                Dim name As Byte() = CType(f(1).Value, OctetString).Value
                d.SapAssignmentList.Add(New AssignmentElement(CUShort(Convert.ToInt32(f(0).Value.GetValue())), Encoding.ASCII.GetString(name)))
            Next
        End Sub

        ''' <summary>
        ''' The profile named by the device's profile tag: its capture objects when not known yet,
        ''' then the buffer (SN: selective access by the tags' date range through
        ''' BuildProfileRequest; LN: the whole buffer), exported to CSV.
        ''' </summary>
        Private Sub DlmsReadGenericProfile(ByVal d As Dispositivo)
            Dim profileName As String = Convert.ToString(d.GetProfileName().Value)
            If d.GenericProfileList.Count = 0 Then d.UpdateGenericProfile()
            Dim pg As ProfileGeneric = Nothing
            For Each g As ProfileGeneric In d.GenericProfileList
                If g.LogicalName.ToString = profileName Then pg = g
            Next
            If pg Is Nothing Then
                d.GetExportRequest().Value = False
                Throw New ApplicationException(My.Resources.TestiDlms.ProfilesGenericNotAvailable & profileName)
            End If
            If pg.CaptureObjects.Count = 0 Then
                For Each el As ObjectListElement In d.ObjectList
                    If el.ClassInstance Is pg Then DlmsReadElement(d, el)
                Next
            End If
            Dim results As List(Of GetDataResultPdu)
            If d.IsReferencingLN Then
                results = DlmsGet(d, New List(Of AttributeDescriptor) From {New AttributeDescriptor(pg.LogicalName, CosemIC.ClassID.ProfileGeneric, ProfileGeneric.AttributeID_Buffer)})
            Else
                results = DlmsRead(d, d.BuildProfileRequest())
            End If
            If results.Count = 0 OrElse results(0).DataValue Is Nothing Then
                Throw New ApplicationException(My.Resources.TestiDlms.GenericProfileNotCreated)
            End If
            d.ExportGenericProfile(results(0).DataValue)
        End Sub

#End Region

    End Class

End Namespace
