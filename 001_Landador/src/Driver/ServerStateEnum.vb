Namespace Driver
    ''' <summary>
    ''' Stato del server (OPCSERVERSTATE di OPC DA).
    ''' </summary>
    Public Enum ServerStateEnum As Integer
        RUNNING = 1
        FAILED = 2
        NOCONFIG = 3
        SUSPENDED = 4
        TEST = 5
    End Enum
End Namespace
