Imports Landador.DriverIO
Namespace Driver
''' <summary>
''' Serial line settings. The setters store values without validation.
''' </summary>
Public Class SerialParameters

    ''' <summary>
    ''' Defaults are 9600 baud, 8 data bits, no parity, one stop bit.
    ''' </summary>
    Sub New()
        ' All four backing fields are assigned here, so every getter returns a defined value on a
        ' fresh instance even if no setter is ever called.
        mBaudRate = 9600
        mStopBits = StopBitEnum.One
        mParity = ParityEnum.None
        mDataBits = 8
    End Sub

    Private mBaudRate As Integer
    Public Property BaudRate() As Integer
        Get
            Return mBaudRate
        End Get
        Set(ByVal Value As Integer)
            mBaudRate = Value
        End Set
    End Property

    ''' <summary>
    ''' With the default of 8 data bits, one frame is 1 start + 8 data + 1 stop = 10 bits, so 9600
    ''' baud carries about 960 characters per second.
    ''' </summary>
    Private mDataBits As Integer
    Public Property DataBits() As Integer
        Get
            Return mDataBits

        End Get
        Set(ByVal Value As Integer)
            mDataBits = Value

        End Set
    End Property

    ''' <summary>
    ''' Stop bits are typed by the DriverIO enum; the default One adds a single stop bit to each
    ''' character frame.
    ''' </summary>
    Private mStopBits As StopBitEnum
    Public Property StopBits() As StopBitEnum
        Get
            Return mStopBits
        End Get
        Set(ByVal Value As StopBitEnum)
            mStopBits = Value
        End Set
    End Property

    ''' <summary>
    ''' The default None adds no parity bit, which keeps the frame at 10 bits.
    ''' </summary>
    Private mParity As ParityEnum
    Public Property Parity() As ParityEnum
        Get
            Return mParity
        End Get
        Set(ByVal Value As ParityEnum)
            mParity = Value
        End Set
    End Property
End Class
End Namespace
