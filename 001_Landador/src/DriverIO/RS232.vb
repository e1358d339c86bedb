Imports System.IO
Imports System.IO.Ports
Imports System.Threading
Imports Landador.Driver

Namespace DriverIO

    ''' <summary>
    ''' Canale seriale (System.IO.Ports). Riceve come TcpChannel: un thread attende Receive, poi
    ''' legge secondo la funzione di controllo o il silenzio della linea. Mono
    ''' non solleva SerialPort.DataReceived, percio' la porta e' interrogata a intervalli.
    ''' </summary>
    Public NotInheritable Class RS232
        Inherits ChannelPh

        Private mPort As SerialPort
        Private mPortName As String
        Private mParameters As SerialParameters

        Private mSendEvent As New AutoResetEvent(False)
        Private mReceiveThread As Thread
        Private mClosing As Boolean

        Private mReadTimeout As Integer = 1000
        ' Pausa fra due letture dopo i primi byte; in modalita' "fino al silenzio" chiude la risposta.
        Private mReadDataTimeout As Integer = 30
        Private mReadCheckFunctionCallback As CheckIncomingData
        Private mRemoveParity As Boolean
        Private mBuffer As New List(Of Byte)

        ''' <param name="portName">Nome della porta (COM1, /dev/ttyS0, ...).</param>
        ''' <param name="parameters">Velocita', bit di dati, parita' e bit di stop iniziali.</param>
        Public Sub New(ByVal portName As String, ByVal parameters As SerialParameters)
            mPortName = portName
            mParameters = parameters
        End Sub

#Region "Proprietà"
        Public Sub SetFrameChecker(ByVal value As CheckIncomingData)
            mReadCheckFunctionCallback = value
        End Sub

        Public Sub SetRemoveParity(ByVal value As Boolean)
            mRemoveParity = value
        End Sub
#End Region

        ''' <summary>
        ''' Azzera il bit 7 di ogni byte, sul posto: i caratteri ricevuti a 7 bit con parita' (7E1) da
        ''' un convertitore a 8 bit.
        ''' </summary>
        Public Shared Sub ParityRemove(ByVal data As Byte())
            For i As Integer = 0 To data.Length - 1
                data(i) = CByte(data(i) And &H7F)
            Next
        End Sub

        ''' <summary>
        ''' I parametri IEC 62056-21 di partenza: 7 bit, parita' pari, un bit di stop.
        ''' </summary>
        Public Shared Function Iec7E1(ByVal baudRate As Integer) As SerialParameters
            Dim p As New SerialParameters
            p.BaudRate = baudRate
            p.DataBits = 7
            p.Parity = ParityEnum.Even
            p.StopBits = StopBitEnum.One
            Return p
        End Function

        ''' <summary>
        ''' La velocita' indicata dal carattere Z dell'identificazione IEC 62056-21 (modo C/E):
        ''' '0' = 300 ... '6' = 19200. Restituisce 0 per un carattere sconosciuto.
        ''' </summary>
        Public Shared Function IecBaudRate(ByVal z As Char) As Integer
            Select Case z
                Case "0"c : Return 300
                Case "1"c : Return 600
                Case "2"c : Return 1200
                Case "3"c : Return 2400
                Case "4"c : Return 4800
                Case "5"c : Return 9600
                Case "6"c : Return 19200
                Case Else : Return 0
            End Select
        End Function

        ''' <summary>
        ''' Applica nuovi parametri di linea, anche a porta aperta (es. 7E1 a 300 Bd prima della
        ''' richiesta IEC).
        ''' </summary>
        Public Sub SetLineSettings(ByVal parameters As SerialParameters)
            mParameters = parameters
            If mPort IsNot Nothing AndAlso mPort.IsOpen Then ApplyParameters()
        End Sub

        ''' <summary>
        ''' Cambia velocita' dopo l'option select IEC: attende che l'ACK sia uscito alla velocita'
        ''' vecchia, poi passa alla nuova (62056-21: entro 200 ms).
        ''' </summary>
        Public Sub ChangeBaudRate(ByVal baudRate As Integer)
            ' I parametri del dispositivo restano quelli di partenza: cambia solo la porta aperta.
            If mPort Is Nothing OrElse Not mPort.IsOpen Then Return
            Dim limit As DateTime = Now.AddMilliseconds(500)
            Do While mPort.BytesToWrite > 0 AndAlso Now < limit
                Thread.Sleep(5)
            Loop
            ' L'ultimo carattere lascia il registro di trasmissione dopo il buffer.
            Thread.Sleep(CInt(Math.Ceiling(11000.0 / Math.Max(mPort.BaudRate, 1))) + 10)
            mPort.BaudRate = baudRate
        End Sub

        Private Sub ApplyParameters()
            With mPort
                .BaudRate = mParameters.BaudRate
                .DataBits = mParameters.DataBits
                .Parity = CType(CInt(mParameters.Parity), Parity)
                .StopBits = CType(CInt(mParameters.StopBits), StopBits)
            End With
        End Sub

        Public Overrides Sub Connect()
            If mState <> ConnectionStates.Disconnected Then Exit Sub
            Try
                mClosing = False
                mPort = New SerialPort(mPortName)
                ApplyParameters()
                mPort.Handshake = Handshake.None
                mPort.Open()
                ' DTR/RTS alimentano le teste ottiche.
                mPort.DtrEnable = True
                mPort.RtsEnable = True
            Catch ex As Exception
                mPort = Nothing
                OnError(ex.Message)
                Exit Sub
            End Try

            mState = ConnectionStates.Connected
            mReceiveThread = New Thread(New ThreadStart(AddressOf ReceiveFunction))
            mReceiveThread.IsBackground = True
            mReceiveThread.Start()
            OnConnected()
        End Sub

        Public Overrides Sub Disconnect()
            mClosing = True
            mSendEvent.Set()
            mState = ConnectionStates.Disconnected
            If mPort IsNot Nothing Then
                Try
                    mPort.Close()
                Catch ex As IOException
                End Try
                mPort = Nothing
            End If
        End Sub

        Public Overrides Sub SetTimeout(ByVal Timeout As Integer)
            mReadTimeout = Timeout
        End Sub

        Public Overrides Function Send(ByVal Data As Byte()) As Boolean
            If mState <> ConnectionStates.Connected Then Return False
            Try
                OnLog(Data, True)
                mPort.DiscardInBuffer()
                mPort.Write(Data, 0, Data.Length)
            Catch ex As Exception
                If TypeOf ex Is IOException OrElse TypeOf ex Is InvalidOperationException OrElse TypeOf ex Is TimeoutException Then
                    OnError(ex.Message)
                    Return False
                End If
                Throw
            End Try
            Return True
        End Function

        Public Overrides Sub SendAndReceive(ByVal Data As Byte())
            If Send(Data) Then Receive()
        End Sub

        Public Overrides Sub Receive()
            If mState = ConnectionStates.Connected Then
                mState = ConnectionStates.Receiving
                mSendEvent.Set()
            End If
        End Sub

        Private Function ReadAvailable() As Integer
            Dim n As Integer = mPort.BytesToRead
            If n > 0 Then
                Dim chunk(n - 1) As Byte
                n = mPort.Read(chunk, 0, n)
                For i As Integer = 0 To n - 1
                    mBuffer.Add(chunk(i))
                Next
            End If
            Return n
        End Function

        ''' <summary>
        ''' Attende che ReadAvailable porti nuovi byte; False se passa il timeout (o il canale si chiude).
        ''' </summary>
        Private Function WaitBytes(ByVal timeout As Integer, ByVal pause As Integer) As Boolean
            Dim limit As DateTime = Now.AddMilliseconds(timeout)
            Do
                If mClosing Then Return False
                Thread.Sleep(pause)
                If ReadAvailable() > 0 Then Return True
            Loop While Now < limit
            Return False
        End Function

        Private Sub ReceiveFunction()
            Thread.CurrentThread.CurrentUICulture = UICulture
            Thread.CurrentThread.CurrentCulture = Culture
            Do
                mSendEvent.WaitOne()
                If mClosing Then Exit Sub
                If mState <> ConnectionStates.Receiving Then Continue Do
                mBuffer.Clear()
                Try
                    If Not WaitBytes(mReadTimeout, 3) Then
                        If mClosing Then Exit Sub
                        Throw New IOTimeoutException(mPortName)
                    End If

                    If mReadCheckFunctionCallback Is Nothing Then
                        ' Fino al silenzio della linea.
                        Do While WaitBytes(mReadDataTimeout, mReadDataTimeout)
                        Loop
                    Else
                        Do
                            Dim result As Integer = mReadCheckFunctionCallback(mBuffer.ToArray)
                            If result = -2 Then Exit Do
                            If result = -1 Then
                                Do While WaitBytes(mReadDataTimeout, mReadDataTimeout)
                                Loop
                                Exit Do
                            End If
                            If result >= 0 AndAlso mBuffer.Count >= result Then Exit Do
                            ' Servono altri byte: ogni arrivo fa ripartire il timeout; allo scadere
                            ' la parte ricevuta e' consegnata come risposta.
                            If Not WaitBytes(mReadTimeout, mReadDataTimeout) Then Exit Do
                        Loop
                    End If
                    If mClosing Then Exit Sub

                    If mState = ConnectionStates.Receiving Then
                        mState = ConnectionStates.Connected
                        Dim data As Byte() = mBuffer.ToArray
                        If mRemoveParity Then ParityRemove(data)
                        OnData(data)
                    End If
                Catch ex As IOTimeoutException
                    mState = ConnectionStates.Connected
                    OnTimeout()
                Catch ex As Exception
                    If Not mClosing Then
                        mState = ConnectionStates.Connected
                        OnError(ex.Message)
                    End If
                End Try
            Loop
        End Sub
    End Class

End Namespace
