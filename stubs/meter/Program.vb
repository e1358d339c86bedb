' Stand-in for a real meter: the console start.
'     mono MeterStandIn.exe <port> <datafile>
' listens on 127.0.0.1:<port> (0 = a free port, printed at start) and runs until Enter or SIGTERM.

Imports System.Globalization
Imports System.Threading

Module Program
    Private ReadOnly StopRequested As New ManualResetEvent(False)

    Sub Main(args As String())
        If args.Length < 2 Then
            Console.Error.WriteLine("usage: mono MeterStandIn.exe <port> <datafile>")
            Environment.ExitCode = 2
            Return
        End If
        Dim port As Integer
        If Not Integer.TryParse(args(0), NumberStyles.Integer, CultureInfo.InvariantCulture, port) OrElse port < 0 OrElse port > 65535 Then
            Console.Error.WriteLine("port not valid: " & args(0))
            Environment.ExitCode = 2
            Return
        End If
        Meter.LogToConsole = True
        Dim m As Meter
        Try
            m = New Meter(args(1))
            m.Start(port)
        Catch ex As Exception
            Console.Error.WriteLine(ex.Message)
            Environment.ExitCode = 1
            Return
        End Try
        Console.WriteLine("meter stand-in on 127.0.0.1:" & m.Port.ToString(CultureInfo.InvariantCulture) & ", Enter or SIGTERM stops it")
        WatchSignals()
        ' Enter on the console stops the meter too (not when standard input is closed or redirected from nothing).
        Dim reader As New Thread(Sub()
                                     Try
                                         If Console.ReadLine() IsNot Nothing Then StopRequested.Set()
                                     Catch ex As Exception
                                     End Try
                                 End Sub) With {.IsBackground = True}
        reader.Start()
        StopRequested.WaitOne()
        m.Stop()
    End Sub

    ''' <summary>SIGTERM and SIGINT through Mono.Posix when it is there (Mono); otherwise Ctrl+C only.</summary>
    Private Sub WatchSignals()
        AddHandler Console.CancelKeyPress, Sub(sender, e)
                                               e.Cancel = True
                                               StopRequested.Set()
                                           End Sub
        AddHandler AppDomain.CurrentDomain.ProcessExit, Sub(sender, e) StopRequested.Set()
        Try
            Dim posix As Reflection.Assembly = Reflection.Assembly.Load("Mono.Posix, Version=4.0.0.0, Culture=neutral, PublicKeyToken=0738eb9f132ed756")
            Dim signalType As Type = posix.GetType("Mono.Unix.UnixSignal")
            Dim signumType As Type = posix.GetType("Mono.Unix.Native.Signum")
            Dim signals As Array = Array.CreateInstance(signalType, 2)
            signals.SetValue(Activator.CreateInstance(signalType, [Enum].Parse(signumType, "SIGTERM")), 0)
            signals.SetValue(Activator.CreateInstance(signalType, [Enum].Parse(signumType, "SIGINT")), 1)
            Dim waitAny As Reflection.MethodInfo = signalType.GetMethod("WaitAny", New Type() {signals.GetType})
            Dim t As New Thread(Sub()
                                    waitAny.Invoke(Nothing, New Object() {signals})
                                    StopRequested.Set()
                                End Sub) With {.IsBackground = True}
            t.Start()
        Catch ex As Exception
            ' Not on Mono: Ctrl+C and process exit are enough.
        End Try
    End Sub
End Module
