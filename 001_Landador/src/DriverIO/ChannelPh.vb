Imports System.Globalization
Imports System.Threading

Namespace DriverIO

    ''' <summary>
    ''' Stato di un canale fisico.
    ''' </summary>
    Public Enum ConnectionStates
        Disconnected
        Connected
        ''' <summary>Una risposta e' attesa: il thread di ricezione sta leggendo.</summary>
        Receiving
    End Enum

    ''' <summary>
    ''' Decide dove finisce una risposta. Riceve i byte letti finora e restituisce: -2 risposta
    ''' completa, -1 leggere finche' la linea tace, -3 servono altri byte, altrimenti la lunghezza
    ''' totale attesa.
    ''' </summary>
    Public Delegate Function CheckIncomingData(ByVal buffer As Byte()) As Integer

    ''' <summary>
    ''' Canale fisico verso il contatore (TCP o seriale). Le classi derivate inviano e ricevono; gli
    ''' eventi arrivano dal thread di ricezione o da un timer, non dal thread che ha creato il canale.
    ''' </summary>
    Public MustInherit Class ChannelPh

        Protected mState As ConnectionStates = ConnectionStates.Disconnected

        ' La cultura di chi crea il canale, riportata sui thread che sollevano gli eventi.
        Private ReadOnly mUICulture As CultureInfo = Thread.CurrentThread.CurrentUICulture
        Private ReadOnly mCulture As CultureInfo = Thread.CurrentThread.CurrentCulture

        ''' <summary>Il canale e' aperto e pronto a trasmettere.</summary>
        Public Event Connected As EventHandler
        ''' <summary>Errore di apertura, trasmissione o ricezione, con il suo testo.</summary>
        Public Event [Error](ByVal sender As Object, ByVal message As String)
        ''' <summary>Nessuna risposta (o nessuna connessione) entro il timeout.</summary>
        Public Event Timeout As EventHandler
        ''' <summary>Una risposta completa.</summary>
        Public Event DataReceived(ByVal sender As Object, ByVal bytes As Byte())
        ''' <summary>Byte trasmessi (outgoing = True) o ricevuti, per il log di comunicazione.</summary>
        Public Event Log(ByVal sender As Object, ByVal bytes As Byte(), ByVal outgoing As Boolean)

        Public ReadOnly Property State() As ConnectionStates
            Get
                Return mState
            End Get
        End Property

        Protected ReadOnly Property UICulture() As CultureInfo
            Get
                Return mUICulture
            End Get
        End Property

        Protected ReadOnly Property Culture() As CultureInfo
            Get
                Return mCulture
            End Get
        End Property

        Public MustOverride Function Send(ByVal Data As Byte()) As Boolean
        Public MustOverride Sub SendAndReceive(ByVal Data As Byte())
        Public MustOverride Sub Receive()
        Public MustOverride Sub Connect()
        Public MustOverride Sub Disconnect()
        Public MustOverride Sub SetTimeout(ByVal Timeout As Integer)

        Protected Sub OnConnected()
            RaiseEvent Connected(Me, EventArgs.Empty)
        End Sub

        Protected Sub OnError(ByVal message As String)
            RaiseEvent [Error](Me, message)
        End Sub

        Protected Sub OnTimeout()
            RaiseEvent Timeout(Me, EventArgs.Empty)
        End Sub

        ''' <summary>
        ''' The received bytes are logged first, then handed to the DataReceived handlers.
        ''' </summary>
        Protected Sub OnData(ByVal bytes As Byte())
            OnLog(bytes, False)
            RaiseEvent DataReceived(Me, bytes)
        End Sub

        Protected Sub OnLog(ByVal bytes As Byte(), ByVal outgoing As Boolean)
            RaiseEvent Log(Me, bytes, outgoing)
        End Sub
    End Class

    ''' <summary>
    ''' Indirizzo e porta TCP del contatore o del convertitore.
    ''' </summary>
    Public Class TCPParameters
        Private mHostname As String
        Private mPort As Integer

        Public Sub New(ByVal hostname As String, ByVal port As Integer)
            mHostname = hostname
            mPort = port
        End Sub

        Public Property Hostname() As String
            Get
                Return mHostname
            End Get
            Set(ByVal value As String)
                mHostname = value
            End Set
        End Property

        Public Property Port() As Integer
            Get
                Return mPort
            End Get
            Set(ByVal value As Integer)
                mPort = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Parita' della porta seriale, nello stesso ordine (e valori) di System.IO.Ports.Parity: la
    ''' lista delle parita' nelle finestre ne usa la posizione.
    ''' </summary>
    Public Enum ParityEnum
        None = 0
        Odd = 1
        Even = 2
        Mark = 3
        Space = 4
    End Enum

    ''' <summary>
    ''' Bit di stop, con i valori di System.IO.Ports.StopBits.
    ''' </summary>
    Public Enum StopBitEnum
        One = 1
        Two = 2
    End Enum

    ''' <summary>
    ''' Nessuna risposta entro il tempo atteso.
    ''' </summary>
    Public Class IOTimeoutException
        Inherits System.Exception

        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub
    End Class

End Namespace
