Imports Landador.DriverIO
Imports Landador.Driver.Hdlc

''' <summary>
''' Livello di collegamento HDLC (IEC 62056-46) fra AssociationClient e il canale fisico: apre il
''' collegamento (SNRM/UA, modo NRM), trasporta le APDU in trame I con l'intestazione LLC,
''' segmenta quelle lunghe e ricompone quelle segmentate (con RR), chiude con DISC.
''' </summary>
''' <remarks>
''' Trama: 7E, formato A0|S|lunghezza su 11 bit, indirizzo di destinazione, indirizzo sorgente,
''' controllo, HCS (solo se c'e' il campo informazione), informazione, FCS, 7E. HCS e FCS sono il
''' CRC-16/X.25, byte basso per primo. La lunghezza, non il flag, delimita la trama: un 7E puo'
''' comparire nei byte di controllo.
''' </remarks>
Friend NotInheritable Class TransportLayer

    Friend Const FrameFlag As Byte = &H7E
    Friend Const ControlSnrm As Byte = &H93
    Friend Const ControlUa As Byte = &H73
    Friend Const ControlDisc As Byte = &H53
    Friend Const ControlDm As Byte = &H1F
    Friend Const ControlFrmr As Byte = &H97
    ''' <summary>Dimensione predefinita del campo informazione (62056-46), senza negoziazione.</summary>
    Friend Const DefaultMaxInfoLength As Integer = 128

    Private Shared ReadOnly LlcRequest As Byte() = {&HE6, &HE6, &H0}

    Private WithEvents mChannel As ChannelPh
    Private ReadOnly mServerAddress As Byte()
    Private ReadOnly mClientAddress As Byte
    Private ReadOnly mOptions As LinkOptions

    Private mState As HDLCProtocolState = HDLCProtocolState.NDM
    ' Il comando (SNRM o DISC) che attende UA/DM; 0 se nessuno.
    Private mPendingCommand As Byte
    Private mSendSequence As Integer
    Private mReceiveSequence As Integer
    Private mMaxInfoTransmit As Integer = DefaultMaxInfoLength
    ' Segmenti di una APDU in uscita non ancora trasmessi: ciascuno parte al RR del precedente.
    Private ReadOnly mOutgoing As New Queue(Of Byte())
    ' Campi informazione di una APDU in arrivo segmentata.
    Private ReadOnly mIncoming As New List(Of Byte)
    Private mDataHandler As DataEventHandler
    Private ReadOnly mLock As New Object

    ''' <summary>UA ricevuto dopo SNRM: il collegamento e' in NRM.</summary>
    Public Event Connected As EventHandler
    ''' <summary>UA o DM dopo DISC (o DM inatteso, o nessuna risposta al DISC): collegamento chiuso.</summary>
    Public Event Disconnected As EventHandler
    ''' <summary>Trama scartata (HCS/FCS errati, fuori sequenza, FRMR, ...) o comando rifiutato.</summary>
    Public Event LinkError(ByVal sender As Object, ByVal message As String)

    ''' <summary>
    ''' Collegamento verso il dispositivo: indirizzo del server da HdlcLogicalAddress (superiore),
    ''' HdlcPhysicalAddress (inferiore) e HdlcAddressSize (1, 2 o 4 byte); indirizzo del client da
    ''' HdlcClientAddress.
    ''' </summary>
    ''' <param name="options">Valori proposti con lo SNRM; Nothing o tutti zero: SNRM senza parametri.</param>
    Public Sub New(ByVal channel As ChannelPh, ByVal device As Landador.Driver.Dispositivo, ByVal options As LinkOptions)
        Me.New(channel, device.HdlcLogicalAddress, device.HdlcPhysicalAddress, device.HdlcAddressSize, device.HdlcClientAddress, options)
    End Sub

    Friend Sub New(ByVal channel As ChannelPh, ByVal upperAddress As Integer, ByVal lowerAddress As Integer, ByVal addressSize As Integer, ByVal clientAddress As Integer, ByVal options As LinkOptions)
        mChannel = channel
        mServerAddress = EncodeServerAddress(upperAddress, lowerAddress, addressSize)
        mClientAddress = CByte(((clientAddress And &H7F) << 1) Or 1)
        mOptions = options
        ' Le risposte sono trame HDLC, binarie a 8 bit: il canale le chiude con la lunghezza del
        ' campo formato e non azzera il bit 7.
        If TypeOf channel Is TcpChannel Then
            CType(channel, TcpChannel).SetFrameChecker(AddressOf CheckFrame)
            CType(channel, TcpChannel).SetRemoveParity(False)
        ElseIf TypeOf channel Is RS232 Then
            CType(channel, RS232).SetFrameChecker(AddressOf CheckFrame)
            CType(channel, RS232).SetRemoveParity(False)
        End If
    End Sub

#Region "Indirizzi, CRC e trame"
    ''' <summary>
    ''' 1 byte: solo l'indirizzo superiore; 2 byte: superiore e inferiore di 7 bit ciascuno;
    ''' 4 byte: superiore e inferiore di 14 bit, 7 bit per byte. L'ultimo byte ha il bit 0 a 1.
    ''' </summary>
    Private Shared Function EncodeServerAddress(ByVal upper As Integer, ByVal lower As Integer, ByVal size As Integer) As Byte()
        Select Case size
            Case 2
                Return New Byte() {CByte((upper And &H7F) << 1), CByte(((lower And &H7F) << 1) Or 1)}
            Case 4
                Return New Byte() {CByte(((upper >> 7) And &H7F) << 1), CByte((upper And &H7F) << 1),
                                   CByte(((lower >> 7) And &H7F) << 1), CByte(((lower And &H7F) << 1) Or 1)}
            Case Else
                Return New Byte() {CByte(((upper And &H7F) << 1) Or 1)}
        End Select
    End Function

    ''' <summary>
    ''' CRC-16/X.25 (polinomio riflesso 8408, iniziale FFFF, complementato) di count byte da start.
    ''' </summary>
    Friend Shared Function Crc16(ByVal data As IList(Of Byte), ByVal start As Integer, ByVal count As Integer) As UShort
        Dim crc As Integer = &HFFFF
        For i As Integer = start To start + count - 1
            crc = crc Xor data(i)
            For bit As Integer = 1 To 8
                If (crc And 1) <> 0 Then
                    crc = (crc >> 1) Xor &H8408
                Else
                    crc >>= 1
                End If
            Next
        Next
        Return CUShort(crc Xor &HFFFF)
    End Function

    ''' <summary>
    ''' Trama dal client al server. Con informazione (anche vuota) porta l'HCS; segmented imposta il
    ''' bit S del formato (altri segmenti seguono).
    ''' </summary>
    Friend Function BuildFrame(ByVal control As Byte, ByVal information As IList(Of Byte), ByVal segmented As Boolean) As Byte()
        Dim body As New List(Of Byte)
        body.Add(0)
        body.Add(0)
        body.AddRange(mServerAddress)
        body.Add(mClientAddress)
        body.Add(control)
        If information IsNot Nothing Then
            ' L'HCS copre formato, indirizzi e controllo: la lunghezza va scritta prima.
            Dim length As Integer = body.Count + 2 + information.Count + 2
            SetFormat(body, length, segmented)
            AddCrc(body, Crc16(body, 0, body.Count))
            body.AddRange(information)
        Else
            SetFormat(body, body.Count + 2, segmented)
        End If
        AddCrc(body, Crc16(body, 0, body.Count))
        body.Insert(0, FrameFlag)
        body.Add(FrameFlag)
        Return body.ToArray
    End Function

    Private Shared Sub SetFormat(ByVal body As List(Of Byte), ByVal length As Integer, ByVal segmented As Boolean)
        body(0) = CByte(&HA0 Or If(segmented, &H8, 0) Or ((length >> 8) And &H7))
        body(1) = CByte(length And &HFF)
    End Sub

    Private Shared Sub AddCrc(ByVal body As List(Of Byte), ByVal crc As UShort)
        body.Add(CByte(crc And &HFF))
        body.Add(CByte(crc >> 8))
    End Sub

    ''' <summary>
    ''' Indice del campo formato: dopo il flag (o i flag consecutivi) iniziale; 0 per una trama
    ''' senza flag che comincia con il formato; -1 se non c'e' una trama.
    ''' </summary>
    Friend Shared Function FrameStart(ByVal buffer As IList(Of Byte)) As Integer
        If buffer.Count = 0 Then Return -1
        Dim s As Integer = 0
        If buffer(0) <> FrameFlag Then
            If (buffer(0) >> 4) = &HA Then Return 0
            ' Byte estranei prima della trama.
            s = buffer.IndexOf(FrameFlag)
            If s < 0 Then Return -1
        End If
        Do While s < buffer.Count AndAlso buffer(s) = FrameFlag
            s += 1
        Loop
        If s >= buffer.Count Then Return -1
        Return s
    End Function

    ''' <summary>
    ''' Controllo di fine risposta per il canale (CheckIncomingData): -2 quando il buffer contiene la
    ''' trama intera secondo la lunghezza del campo formato, -3 finche' mancano byte.
    ''' </summary>
    Public Shared Function CheckFrame(ByVal buffer As Byte()) As Integer
        Dim s As Integer = FrameStart(buffer)
        If s < 0 OrElse buffer.Length < s + 2 Then Return -3
        Dim length As Integer = ((buffer(s) And &H7) << 8) Or buffer(s + 1)
        ' La trama finisce con il flag dopo length byte.
        If buffer.Length >= s + length + 1 Then Return -2
        Return -3
    End Function

    ''' <summary>
    ''' Legge un parametro della negoziazione HDLC (identificativo, lunghezza, valore) alla posizione
    ''' index del campo informazione di SNRM/UA, ne restituisce il valore e porta index oltre.
    ''' </summary>
    Public Shared Function ReadParameter(ByVal information As List(Of Byte), ByRef index As Integer) As Long
        Dim length As Integer = information(index + 1)
        Dim value As Long = 0
        For k As Integer = 0 To length - 1
            value = (value << 8) Or information(index + 2 + k)
        Next
        index += 2 + length
        Return value
    End Function
#End Region

    ''' <summary>
    ''' I parametri proposti con lo SNRM (81 80 lunghezza, poi id/lunghezza/valore): le quattro voci
    ''' di LinkOptions, nell'ordine, sono 05 lunghezza massima del campo informazione in
    ''' trasmissione, 06 in ricezione, 07 finestra in trasmissione, 08 finestra in ricezione. Una
    ''' voce a zero non e' proposta (vale il predefinito).
    ''' </summary>
    Private Function SnrmParameters() As List(Of Byte)
        If mOptions Is Nothing Then Return Nothing
        Dim values As Long() = {mOptions.MaxInfoTransmit, mOptions.MaxInfoReceive, mOptions.WindowTransmit, mOptions.WindowReceive}
        Dim items As New List(Of Byte)
        For i As Integer = 0 To 3
            If values(i) <= 0 Then Continue For
            items.Add(CByte(5 + i))
            ' Le lunghezze su 1 byte se possibile, altrimenti 2; le finestre sempre su 4.
            Dim size As Integer = If(i >= 2, 4, If(values(i) > &HFF, 2, 1))
            items.Add(CByte(size))
            For k As Integer = size - 1 To 0 Step -1
                items.Add(CByte((values(i) >> (8 * k)) And &HFF))
            Next
        Next
        If items.Count = 0 Then Return Nothing
        items.InsertRange(0, New Byte() {&H81, &H80, CByte(items.Count)})
        Return items
    End Function

    ''' <summary>
    ''' Registra chi riceve le APDU in arrivo (senza trama e intestazione LLC).
    ''' </summary>
    Public Sub SetDataHandler(ByVal handler As DataEventHandler)
        mDataHandler = handler
    End Sub

    ''' <summary>Modo corrente del collegamento.</summary>
    Public Function GetState() As HDLCProtocolState
        Return mState
    End Function

    ''' <summary>
    ''' Invia SNRM; Connected arriva con l'UA. Il canale deve essere gia' connesso.
    ''' </summary>
    Public Sub Connect()
        Dim frame As Byte()
        SyncLock mLock
            mState = HDLCProtocolState.NDM
            mSendSequence = 0
            mReceiveSequence = 0
            mOutgoing.Clear()
            mIncoming.Clear()
            mPendingCommand = ControlSnrm
            frame = BuildFrame(ControlSnrm, SnrmParameters(), False)
        End SyncLock
        If mChannel.State <> ConnectionStates.Connected Then
            mPendingCommand = 0
            RaiseEvent LinkError(Me, "SNRM: canale non connesso")
            Return
        End If
        mChannel.SendAndReceive(frame)
    End Sub

    ''' <summary>
    ''' Invia DISC; Disconnected arriva con UA o DM. Senza canale il collegamento e' chiuso subito.
    ''' </summary>
    Public Sub Disconnect()
        If mChannel.State <> ConnectionStates.Connected Then
            mPendingCommand = 0
            mState = HDLCProtocolState.NDM
            RaiseEvent Disconnected(Me, EventArgs.Empty)
            Return
        End If
        mPendingCommand = ControlDisc
        mChannel.SendAndReceive(BuildFrame(ControlDisc, Nothing, False))
    End Sub

    ''' <summary>
    ''' Invia una APDU in trame I con l'intestazione LLC E6 E6 00, in segmenti non piu' lunghi del
    ''' campo informazione negoziato; ogni segmento dopo il primo parte al RR del server.
    ''' </summary>
    Public Sub SendApdu(ByVal apdu As Byte())
        If mState <> HDLCProtocolState.NRM Then
            RaiseEvent LinkError(Me, "APDU non inviata: collegamento non in NRM")
            Return
        End If
        Dim info As New List(Of Byte)(LlcRequest)
        info.AddRange(apdu)
        SyncLock mLock
            mOutgoing.Clear()
            For start As Integer = 0 To info.Count - 1 Step mMaxInfoTransmit
                mOutgoing.Enqueue(info.GetRange(start, Math.Min(mMaxInfoTransmit, info.Count - start)).ToArray)
            Next
        End SyncLock
        SendNextSegment()
    End Sub

    Private Sub SendNextSegment()
        Dim frame As Byte()
        SyncLock mLock
            If mOutgoing.Count = 0 Then Return
            Dim segment As Byte() = mOutgoing.Dequeue()
            frame = BuildFrame(CByte((mReceiveSequence << 5) Or &H10 Or (mSendSequence << 1)), segment, mOutgoing.Count > 0)
            mSendSequence = (mSendSequence + 1) And 7
        End SyncLock
        mChannel.SendAndReceive(frame)
    End Sub

    Private Sub SendReceiveReady()
        mChannel.SendAndReceive(BuildFrame(CByte((mReceiveSequence << 5) Or &H11), Nothing, False))
    End Sub

    Private Sub mChannel_DataReceived(ByVal sender As Object, ByVal bytes As Byte()) Handles mChannel.DataReceived
        Dim frame As DecodedPdu
        Try
            frame = New DecodedPdu(bytes)
        Catch ex As Exception
            RaiseEvent LinkError(Me, ex.Message)
            Return
        End Try
        If Not frame.IsValid Then
            RaiseEvent LinkError(Me, "Trama scartata: HCS o FCS errato")
            Return
        End If
        If frame.DestinationAddress.Length <> 1 OrElse frame.DestinationAddress(0) <> mClientAddress Then
            RaiseEvent LinkError(Me, "Trama scartata: destinata a un altro client")
            Return
        End If

        Select Case frame.Kind
            Case DecodedPdu.FrameKind.Information
                OnInformation(frame)
            Case DecodedPdu.FrameKind.ReceiveReady
                ' Il server ha ricevuto un segmento: parte il successivo.
                SendNextSegment()
            Case DecodedPdu.FrameKind.UnnumberedAcknowledge
                If mPendingCommand = ControlSnrm Then
                    mPendingCommand = 0
                    ApplyUaParameters(frame.InformationField)
                    mState = HDLCProtocolState.NRM
                    RaiseEvent Connected(Me, EventArgs.Empty)
                ElseIf mPendingCommand = ControlDisc Then
                    mPendingCommand = 0
                    mState = HDLCProtocolState.NDM
                    RaiseEvent Disconnected(Me, EventArgs.Empty)
                End If
            Case DecodedPdu.FrameKind.DisconnectedMode
                Dim refused As Boolean = (mPendingCommand = ControlSnrm)
                mPendingCommand = 0
                mState = HDLCProtocolState.NDM
                If refused Then
                    RaiseEvent LinkError(Me, "SNRM rifiutato (DM)")
                Else
                    RaiseEvent Disconnected(Me, EventArgs.Empty)
                End If
            Case Else
                RaiseEvent LinkError(Me, "Trama inattesa: " & frame.Kind.ToString)
        End Select
    End Sub

    Private Sub OnInformation(ByVal frame As DecodedPdu)
        If frame.SendSequence <> mReceiveSequence Then
            ' Fuori sequenza: scartata; il RR chiede di nuovo quella attesa.
            RaiseEvent LinkError(Me, "Trama I fuori sequenza")
            SendReceiveReady()
            Return
        End If
        mReceiveSequence = (mReceiveSequence + 1) And 7
        If frame.InformationField IsNot Nothing Then mIncoming.AddRange(frame.InformationField)
        If frame.Segmented Then
            ' Altri segmenti seguono: il RR li chiede.
            SendReceiveReady()
            Return
        End If

        Dim apdu As New List(Of Byte)(mIncoming)
        mIncoming.Clear()
        If apdu.Count >= 3 AndAlso apdu(0) = &HE6 AndAlso (apdu(1) = &HE7 OrElse apdu(1) = &HE6) AndAlso apdu(2) = 0 Then
            apdu.RemoveRange(0, 3)
        End If
        If mDataHandler IsNot Nothing Then mDataHandler.Invoke(Me, New DataEventArgs(apdu.ToArray))
    End Sub

    ''' <summary>
    ''' Dal campo informazione dell'UA prende la lunghezza massima che il server riceve (06): e' il
    ''' limite dei segmenti trasmessi, e quella proposta nello SNRM (se c'e') non viene superata.
    ''' </summary>
    Private Sub ApplyUaParameters(ByVal information As List(Of Byte))
        mMaxInfoTransmit = DefaultMaxInfoLength
        If mOptions IsNot Nothing AndAlso mOptions.MaxInfoTransmit > 0 Then mMaxInfoTransmit = mOptions.MaxInfoTransmit
        If information Is Nothing OrElse information.Count < 3 OrElse information(0) <> &H81 OrElse information(1) <> &H80 Then Return
        Dim i As Integer = 3
        Do While i + 1 < information.Count
            Dim id As Byte = information(i)
            Dim value As Long = ReadParameter(information, i)
            If id = 6 AndAlso value > 0 AndAlso value < mMaxInfoTransmit Then mMaxInfoTransmit = CInt(value)
        Loop
    End Sub

    Private Sub mChannel_Timeout(ByVal sender As Object, ByVal e As EventArgs) Handles mChannel.Timeout
        If mPendingCommand = ControlDisc Then
            ' Nessuna risposta al DISC: il collegamento si considera chiuso.
            mPendingCommand = 0
            mState = HDLCProtocolState.NDM
            RaiseEvent Disconnected(Me, EventArgs.Empty)
        ElseIf mPendingCommand = ControlSnrm Then
            mPendingCommand = 0
        End If
    End Sub
End Class
