' Stand-in for a real meter: a meter on loopback TCP for runs and tests. It
' listens on 127.0.0.1 only, answers IEC 62056-21 and DLMS/COSEM over HDLC from its data file and
' keeps in memory what the driver writes.

Imports System.Globalization
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

''' <summary>
''' The meter: one listener on 127.0.0.1, one thread per connection. A connection starts in IEC
''' 62056-21 mode, or in HDLC mode when its first byte is the HDLC flag 7E; after the option select
''' ACK 2 Z 2 it goes on in HDLC.
''' </summary>
Public Class Meter
    Friend ReadOnly Data As MeterData
    Friend ReadOnly Sync As New Object
    ''' <summary>Set by the console program: protocol events are written to the console.</summary>
    Friend Shared LogToConsole As Boolean

    Private mListener As TcpListener
    Private mAcceptThread As Thread
    Private ReadOnly mClients As New List(Of Socket)
    Private mRunning As Boolean
    Private mPort As Integer

    ''' <summary>Loads the data file; the meter answers once Start is called.</summary>
    Public Sub New(dataFile As String)
        Data = MeterData.Load(dataFile)
    End Sub

    ''' <summary>The TCP port the meter listens on (the free port chosen when Start was given 0).</summary>
    Public ReadOnly Property Port As Integer
        Get
            Return mPort
        End Get
    End Property

    ''' <summary>Starts listening on 127.0.0.1:port; port 0 takes a free port (see Port).</summary>
    Public Sub Start(port As Integer)
        If mRunning Then Return
        mListener = New TcpListener(IPAddress.Loopback, port)
        mListener.Start()
        mPort = CType(mListener.LocalEndpoint, IPEndPoint).Port
        mRunning = True
        mAcceptThread = New Thread(AddressOf AcceptLoop) With {.IsBackground = True, .Name = "MeterStandIn accept"}
        mAcceptThread.Start()
        Log("listening on 127.0.0.1:" & mPort.ToString(CultureInfo.InvariantCulture))
    End Sub

    ''' <summary>Stops listening and closes every open connection.</summary>
    Public Sub [Stop]()
        If Not mRunning Then Return
        mRunning = False
        Try
            mListener.Stop()
        Catch ex As SocketException
        End Try
        SyncLock mClients
            For Each s As Socket In mClients
                Try
                    s.Close()
                Catch ex As Exception
                End Try
            Next
            mClients.Clear()
        End SyncLock
        If mAcceptThread IsNot Nothing Then mAcceptThread.Join(1000)
        Log("stopped")
    End Sub

    ''' <summary>
    ''' Current value of an IEC address (e.g. "1.8.0", the value without unit) or of a COSEM object's
    ''' value attribute (attribute 2) given by its OBIS code ("1.0.1.8.0.255" or "1-0:1.8.0.255");
    ''' "OBIS/n" names attribute n. Values written by the driver are included. Nothing when unknown.
    ''' </summary>
    Public Function ValueOf(key As String) As String
        If key Is Nothing Then Return Nothing
        SyncLock Sync
            Dim r As IecRegister = Data.FindRegister(key.Trim)
            If r IsNot Nothing Then Return r.Value
            Dim attribute As Integer = 2
            Dim obis As String = key.Trim
            Dim slash As Integer = obis.IndexOf("/"c)
            If slash > 0 Then
                If Not Integer.TryParse(obis.Substring(slash + 1), NumberStyles.Integer, CultureInfo.InvariantCulture, attribute) Then Return Nothing
                obis = obis.Substring(0, slash)
            End If
            Dim ln As Byte()
            Try
                ln = CosemValue.ParseObis(obis)
            Catch ex As FormatException
                Return Nothing
            End Try
            Dim o As CosemObject = Data.FindObject(-1, ln)
            If o Is Nothing Then Return Nothing
            Dim v As CosemValue = o.GetAttribute(attribute)
            Return If(v Is Nothing, Nothing, v.ToText)
        End SyncLock
    End Function

#Region "IEC"
    Friend Function ReadIec(address As String) As String
        SyncLock Sync
            Dim r As IecRegister = Data.FindRegister(address)
            Log("IEC: R1 " & address & " -> " & If(r Is Nothing, "unknown", r.Value))
            Return If(r Is Nothing, Nothing, r.Value)
        End SyncLock
    End Function

    Friend Function WriteIec(address As String, value As String) As Boolean
        SyncLock Sync
            Dim r As IecRegister = Data.FindRegister(address)
            Log("IEC: W1 " & address & "(" & value & ")" & If(r Is Nothing, " unknown address", ""))
            If r Is Nothing Then Return False
            ' A unit sent with the value (value*unit) stays the register's own.
            Dim star As Integer = value.IndexOf("*"c)
            r.Value = If(star >= 0, value.Substring(0, star), value)
            Return True
        End SyncLock
    End Function

    Friend Function ReadoutLines() As List(Of String)
        SyncLock Sync
            Dim lines As New List(Of String)
            For Each r As IecRegister In Data.IecRegisters
                If r.InReadout Then lines.Add(r.ReadoutLine)
            Next
            Log("IEC: data readout, " & lines.Count.ToString & " lines")
            Return lines
        End SyncLock
    End Function
#End Region

    Friend Sub Log(text As String)
        If LogToConsole Then Console.WriteLine(DateTime.Now.ToString("HH:mm:ss.fff", CultureInfo.InvariantCulture) & " " & text)
    End Sub

    Private Sub AcceptLoop()
        While mRunning
            Dim s As Socket
            Try
                ' Polled, so Stop ends this thread at once (a blocked accept is not woken by Stop on Mono).
                If Not mListener.Pending() Then
                    Thread.Sleep(50)
                    Continue While
                End If
                s = mListener.AcceptSocket()
            Catch ex As Exception
                Exit While
            End Try
            SyncLock mClients
                mClients.Add(s)
            End SyncLock
            Dim t As New Thread(Sub() Serve(s)) With {.IsBackground = True, .Name = "MeterStandIn connection"}
            t.Start()
        End While
    End Sub

    ''' <summary>One connection: reads what the client sends and answers each complete message.</summary>
    Private Sub Serve(s As Socket)
        Log("connection from " & s.RemoteEndPoint.ToString)
        Dim buffer As New List(Of Byte)
        Dim iec As New IecProtocol(Me)
        Dim hdlc As HdlcLink = Nothing
        Dim chunk(4095) As Byte
        Try
            While mRunning
                If s.Poll(100000, SelectMode.SelectRead) Then
                    Dim n As Integer = s.Receive(chunk)
                    If n = 0 Then Exit While
                    For i As Integer = 0 To n - 1
                        buffer.Add(chunk(i))
                    Next
                Else
                    Dim late As Byte() = iec.OnTick()
                    If late IsNot Nothing Then s.Send(late)
                    Continue While
                End If
                Do While buffer.Count > 0
                    If hdlc Is Nothing AndAlso buffer(0) = HdlcLink.Flag Then hdlc = New HdlcLink(Me)
                    If hdlc IsNot Nothing AndAlso (buffer(0) And &H7F) = Asc("/"c) Then hdlc = Nothing ' back to IEC sign-on
                    If hdlc IsNot Nothing Then
                        Dim answers As New List(Of Byte())
                        If Not hdlc.TryProcess(buffer, answers) Then Exit Do
                        For Each a As Byte() In answers
                            s.Send(a)
                        Next
                    Else
                        Dim answer As Byte() = Nothing
                        If Not iec.TryProcess(buffer, answer) Then Exit Do
                        If answer IsNot Nothing Then s.Send(answer)
                        If iec.SwitchToHdlc Then
                            iec.SwitchToHdlc = False
                            hdlc = New HdlcLink(Me)
                        End If
                    End If
                Loop
            End While
        Catch ex As Exception When TypeOf ex Is SocketException OrElse TypeOf ex Is ObjectDisposedException
        Finally
            SyncLock mClients
                mClients.Remove(s)
            End SyncLock
            Try
                s.Close()
            Catch ex As Exception
            End Try
            Log("connection closed")
        End Try
    End Sub
End Class
