' Holds the tags a driver exposes: Variabile is one device variable with its type, address,
' scaling, value, quality and pending write; Variabili is the per-device list that registers and
' unregisters each tag with Connessione; VarInternal is a simpler tag whose ID and writes go
' through an IParentObject. Incoming data enters through Value, where SetValore decodes it (IEC
' text dates or COSEM octet strings) and passes it through the Scaling object. Status or
' SetLastReadTime then publish the quality and notify the owning Dispositivo. Writes go the other
' way: WriteValue converts and checks the value and then either applies it at once in simulation
' or sets the Scrivi flag, which InScrittura and a non-connected Status clear. WriteValue needs
' the variable attached to a Dispositivo, and setting TipoDati replaces the current value with
' that type's default.
Imports Landador.Testi
Imports Landador.Driver.Cosem

Namespace Driver

    ''' <summary>
    ''' One device variable. Its ItemID, Indirizzo and Index depend on the Dispositivo set through
    ''' Parent, so most behaviour changes once the variable is attached to a device.
    ''' </summary>
    Public Class Variabile
        Implements IVariable
        Public Const RefreshTimeMin As Integer = 15
        ''' <summary>
        ''' 7 * 24 * 60 evaluates to 10080.
        ''' </summary>
        Public Const RefreshTimeMax As Integer = 7 * 24 * 60
        Private mNome As String
        Private mDescrizione As String
        Private mHandle As Integer
        Private mAttivo As Boolean
        Private mHasTimestamp As Boolean

        Private mDispositivo As Dispositivo
        Private mIndirizzo As String
        Private mTipoDati As Integer
        Private mValue As Object

        ''' <summary>
        ''' True while a validated write waits in ValueToSet. WriteValue sets it, while InScrittura
        ''' and any Status other than Connesso clear it.
        ''' </summary>
        Private mScrivi As Boolean
        Private mInScrittura As Boolean

        ''' <summary>
        ''' Converted value from the last successful WriteValue conversion. It is cleared only when
        ''' InScrittura is set to False.
        ''' </summary>
        Private ValueToSet As Object
        Protected mSottoscritta As Boolean

        Private mLastReadTime As DateTime
        Private mStatus As StatoEnum
        ''' <summary>
        ''' Starts True, so a new variable counts as needing an update until Status becomes
        ''' Connesso.
        ''' </summary>
        Private mToUpdate As Boolean = True

        ''' <summary>
        ''' Passing Me gives the scaling object its back-reference. ScalingXML re-sets Parent when a
        ''' deserialized Scaling replaces it.
        ''' </summary>
        Private mScalingParams As New Scaling(Me)

        ''' <summary>
        ''' Holds the COSEM descriptor. SetValore uses its DataType to decode non-IEC data, and
        ''' Indirizzo uses its LogicalName.
        ''' </summary>
        Private mElement As CosemIC.ObjectListElement = New CosemIC.ObjectListElement

        ''' <summary>
        ''' Not serialized, so DeepClone and XML loading always start from the default status.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnore()> _
        Public Property Status() As StatoEnum
            Get
                Return mStatus
            End Get
            Set(ByVal value As StatoEnum)
                Try
                    ' Connesso stamps the read time and clears ToUpdate. Every other state clears
                    ' the read time, so SecTrascorsi then reports its 3600 cap and ToUpdate is
                    ' True.
                    If value = StatoEnum.Connesso Then
                        mLastReadTime = DateTime.Now
                        mToUpdate = False
                    Else
                        mLastReadTime = Nothing
                        mToUpdate = True
                    End If
                    ' Maps the state to a quality before mStatus is stored. If UpdateTag throws,
                    ' the catch logs the error and the previous status stays in place.
                    Select Case value
                        Case StatoEnum.Connesso
                            Connessione.UpdateTag(Me, Quality.Good)
                        Case StatoEnum.Disconnesso
                            Connessione.UpdateTag(Me, Quality.NotConnected)
                        Case StatoEnum.Errore
                            Connessione.UpdateTag(Me, Quality.Bad)
                        Case StatoEnum.Indefinito
                            Connessione.UpdateTag(Me, Quality.Uncertain)
                        Case StatoEnum.LastKnowValue
                            Connessione.UpdateTag(Me, Quality.LastKnownValue)
                    End Select
                    mStatus = value

                    'Notifica lo stato della variabile al dispositivo che si aggiorna
                    If Not mDispositivo Is Nothing Then mDispositivo.RaiseVarChanged()

                    ' Losing the connection drops any pending or in-progress write, so a stale
                    ' value is not sent after a reconnect.
                    If value <> StatoEnum.Connesso Then
                        mScrivi = False
                        mInScrittura = False
                    End If
                Catch ex As Exception
                    Application2.Log().WriteException(ex.ToString)
                End Try

            End Set
        End Property

        ''' <summary>
        ''' Used for values that carry their own timestamp. It publishes Good quality with that time
        ''' and sets mStatus directly, so none of the Status setter's side effects run: ToUpdate
        ''' ends up True and pending writes are kept.
        ''' </summary>
        Public Sub SetLastReadTime(ByVal timestamp As DateTime)
            Try
                mLastReadTime = timestamp
                mToUpdate = True
                Connessione.UpdateTagWithTimestamp(Me, Quality.Good, mLastReadTime)
                mStatus = StatoEnum.Connesso
                'Notifica lo stato della variabile al dispositivo che si aggiorna
                If mDispositivo IsNot Nothing Then
                    mDispositivo.RaiseVarChanged()
                End If
            Catch ex As Exception
                Application2.Log().WriteException(ex.ToString)
            End Try
        End Sub

        ''' <summary>
        ''' Forces a re-read: ToUpdate becomes True and SecTrascorsi falls back to its 3600 cap.
        ''' </summary>
        Public Sub Refresh()
            mLastReadTime = Nothing
            mToUpdate = True
        End Sub

        Public ReadOnly Property ToUpdate() As Boolean
            Get
                Return mToUpdate
            End Get
        End Property

        ''' <summary>
        ''' Copies through an XML round trip, so only public read/write properties without XmlIgnore
        ''' survive. Status, Value, Parent and the write state are lost, and the clone has no
        ''' Dispositivo. Deserializing runs the Name setter, which registers the clone with
        ''' Connessione, and the TipoDati setter, which resets its value to the type default.
        ''' </summary>
        Public Function DeepClone() As Variabile
            Dim formatter As System.Xml.Serialization.XmlSerializer
            Dim stream As New System.IO.MemoryStream()
            formatter = New System.Xml.Serialization.XmlSerializer(Me.GetType())
            formatter.Serialize(stream, Me)
            ' The stream must be rewound to the start before Deserialize can read back what
            ' Serialize wrote.
            stream.Position = 0
            Return DirectCast(formatter.Deserialize(stream), Variabile)
        End Function

        ''' <summary>
        ''' Connection, device and variable names joined by "$". For example, connection C1, device
        ''' D1 and name V1 give "C1$D1$V1". The result is empty until a device with a connection is
        ''' attached.
        ''' </summary>
        Friend ReadOnly Property ItemID() As String Implements IVariable.ItemID
            Get
                If Dispositivo Is Nothing Then Return String.Empty
                If Dispositivo.Connessione Is Nothing Then Return String.Empty

                Return Dispositivo.Connessione.Name & "$" & Dispositivo.Name & "$" & Name
            End Get
        End Property

        Public ReadOnly Property Scaling() As Scaling
            Get
                Return mScalingParams
            End Get
        End Property

        ''' <summary>
        ''' Exposes Scaling to XML only when it is enabled. A disabled scaling returns Nothing, so
        ''' no Scaling element is written for it.
        ''' </summary>
        <System.Xml.Serialization.XmlElement(ElementName:="Scaling")> _
        Public Property ScalingXML() As Scaling
            Get
                If mScalingParams.Enabled Then Return mScalingParams
                Return Nothing
            End Get
            Set(ByVal value As Scaling)
                ' A missing element on load restores a fresh default Scaling owned by this
                ' variable, so mScalingParams is never Nothing.
                If value Is Nothing Then
                    mScalingParams = New Scaling(Me)
                Else
                    mScalingParams = value
                    mScalingParams.Parent = Me
                End If
            End Set
        End Property

        Public ReadOnly Property IsScaling() As Boolean
            Get
                Return mScalingParams.Enabled
            End Get
        End Property

        ''' <summary>
        ''' False for boolean, date-time, visible-string, COSEM date and bit-string types. Every
        ''' other ProtocolDataType value counts as plain.
        ''' </summary>
        Friend Function IsPlainType() As Boolean
            Select Case mTipoDati
                Case ProtocolDataType.TypeBoolean, ProtocolDataType.TypeDateTime, ProtocolDataType.TypeVisibleString, ProtocolDataType.CosemDateFormat, ProtocolDataType.BitString
                    Return False
                Case Else
                    Return True
            End Select
        End Function

        Public Property Element() As CosemIC.ObjectListElement
            Get
                Return mElement
            End Get
            Set(ByVal Value As CosemIC.ObjectListElement)
                mElement = Value
            End Set
        End Property

        ''' <summary>
        ''' Reading returns the decoded and scaled value. Writing goes through SetValore, not
        ''' straight to mValue.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnore()> _
        Public Property Value() As Object Implements IVariable.Value
            Set(ByVal value As Object)
                SetValore(value)
            End Set
            Get
                Return mValue
            End Get
        End Property

        ''' <summary>
        ''' mValue must not be Nothing, because every branch calls GetType or ToString on it. Date
        ''' and time values that SetValore could not parse stay as bytes or text and are shown as
        ''' such.
        ''' </summary>
        Public ReadOnly Property ValoreToString() As String
            Get
                Dim i As Integer

                Select Case Me.mTipoDati
                    Case ProtocolDataType.OctetString
                        ' Octet strings that are still raw bytes are formatted by TextFormatter,
                        ' and anything already decoded falls back to ToString.
                        If mValue.GetType Is GetType(Byte()) Then
                            Return TextFormatter.Bytes_to_String(DirectCast(mValue, Byte()))
                        End If
                        Return mValue.ToString
                    Case ProtocolDataType.CosemDateFormat, ProtocolDataType.ObisCode, ProtocolDataType.CosemTimeFormat, ProtocolDataType.CosemDateTimeFormat, ProtocolDataType.ScalerUnit, ProtocolDataType.CaptureObjects, ProtocolDataType.SortObject, ProtocolDataType.StatusMask
                        Return TextFormatter.ToText(mValue)
                    Case ProtocolDataType.BitString
                        If mValue.GetType Is GetType(Boolean()) Then
                            Dim valore As Boolean() = CType(mValue, Boolean())
                            Dim risultato As String = "("

                            If valore.Length = 0 Then
                                Return "0"
                            Else
                                For i = 0 To valore.Length - 1
                                    ' In VB, CInt(True) is -1, so Math.Abs turns each bit into 1
                                    ' or 0.
                                    risultato &= Math.Abs(CInt(valore(i))).ToString & " - "
                                Next
                                risultato = risultato.Substring(0, risultato.Length - 1) & ")"
                                Return risultato
                            End If
                        End If
                        Return mValue.ToString
                    Case ProtocolDataType.TypeDateTime
                        ' Uses the current culture's short date and long time patterns, then
                        ' appends milliseconds padded to three digits.
                        If mValue.GetType Is GetType(DateTime) Then
                            With CType(mValue, DateTime)
                                Return .ToShortDateString & " " & .ToLongTimeString & "." & .Millisecond.ToString("000")
                            End With
                        End If
                        If mValue.GetType Is GetType(Byte()) Then
                            Return TextFormatter.Bytes_to_String(DirectCast(mValue, Byte()))
                        End If
                        Return mValue.ToString
                    Case ProtocolDataType.TypeDate
                        If mValue.GetType Is GetType(DateTime) Then
                            With CType(mValue, DateTime)
                                Return .ToShortDateString
                            End With
                        End If
                        If mValue.GetType Is GetType(Byte()) Then
                            Return TextFormatter.Bytes_to_String(DirectCast(mValue, Byte()))
                        End If
                        Return mValue.ToString
                    Case ProtocolDataType.TypeTime
                        If mValue.GetType Is GetType(DateTime) Then
                            With CType(mValue, DateTime)
                                Return .ToLongTimeString & "." & .Millisecond.ToString("000")
                            End With
                        End If
                        If mValue.GetType Is GetType(Byte()) Then
                            Return TextFormatter.Bytes_to_String(DirectCast(mValue, Byte()))
                        End If
                        Return mValue.ToString
                    Case Else
                        Return mValue.ToString
                End Select

            End Get
        End Property

        ''' <summary>
        ''' Decodes an incoming raw value into mValue. IEC devices parse date, time and date-time
        ''' text with the device's formats. COSEM devices decode by Element.DataType and, for octet
        ''' strings, by TipoDati. Any case that does not exit early, and any variable without a
        ''' device, ends in the Scaling conversion at the bottom.
        ''' </summary>
        Private Sub SetValore(ByVal braw As Object)
            Dim v As Object = braw

            'Controllo tipo dati
            If Not mDispositivo Is Nothing Then
                If mDispositivo.IsProtocolIEC Then
                    ' Date 2000-01-01 stored when the device sends an all-zero placeholder instead
                    ' of a real date or time.
                    Dim defaultTime As New DateTime(2000, 1, 1)

                    Select Case mTipoDati
                        Case ProtocolDataType.TypeTime
                            Dim parsedValue As DateTime
                            ' Tries the full format first and then the short one. A Nothing
                            ' provider means TryParseExact uses the current culture.
                            If DateTime.TryParseExact(braw.ToString, mDispositivo.TimeFormat, Nothing, Globalization.DateTimeStyles.None, parsedValue) Then
                                mValue = parsedValue
                                Exit Sub
                            End If
                            If DateTime.TryParseExact(braw.ToString, mDispositivo.TimeFormatShort, Nothing, Globalization.DateTimeStyles.None, parsedValue) Then
                                mValue = parsedValue
                                Exit Sub
                            End If
                            ' Builds the all-zero placeholder by replacing each pattern letter
                            ' with 0. A raw value equal to it maps to defaultTime.
                            Dim strdefault As String = mDispositivo.TimeFormat.Replace("H"c, "0"c).Replace("m"c, "0"c).Replace("s"c, "0"c)
                            If braw.ToString = strdefault Then
                                mValue = defaultTime
                                Exit Sub
                            End If
                            strdefault = mDispositivo.TimeFormatShort.Replace("H"c, "0"c).Replace("m"c, "0"c).Replace("s"c, "0"c)
                            If braw.ToString = strdefault Then
                                mValue = defaultTime
                                Exit Sub
                            End If
                            ' Text that neither parses nor matches the placeholder is kept as
                            ' received, unscaled, and ValoreToString later shows it through
                            ' ToString.
                            mValue = braw
                            Exit Sub
                        Case ProtocolDataType.TypeDate
                            Dim parsedValue As DateTime
                            If DateTime.TryParseExact(braw.ToString, mDispositivo.DateFormat, Nothing, Globalization.DateTimeStyles.None, parsedValue) Then
                                mValue = parsedValue
                                Exit Sub
                            End If
                            ' For a DateFormat of yy-MM-dd the placeholder is 00-00-00. That fails
                            ' TryParseExact because month 0 does not exist, so this comparison is
                            ' what maps it to 2000-01-01.
                            Dim strdefault As String = mDispositivo.DateFormat.Replace("y"c, "0"c).Replace("M"c, "0"c).Replace("d"c, "0"c)
                            If braw.ToString = strdefault Then
                                mValue = defaultTime
                                Exit Sub
                            End If
                            mValue = braw
                            Exit Sub
                        Case ProtocolDataType.TypeDateTime
                            Dim parsedValue As DateTime
                            If DateTime.TryParseExact(braw.ToString, mDispositivo.DateTimeFormat, Nothing, Globalization.DateTimeStyles.None, parsedValue) Then
                                mValue = parsedValue
                                Exit Sub
                            End If
                            If DateTime.TryParseExact(braw.ToString, mDispositivo.DateTimeFormatShort, Nothing, Globalization.DateTimeStyles.None, parsedValue) Then
                                mValue = parsedValue
                                Exit Sub
                            End If
                            Dim strdefault As String = mDispositivo.DateTimeFormat.Replace("y"c, "0"c).Replace("M"c, "0"c).Replace("d"c, "0"c).Replace("H"c, "0"c).Replace("m"c, "0"c).Replace("s"c, "0"c)
                            If braw.ToString = strdefault Then
                                mValue = defaultTime
                                Exit Sub
                            End If
                            strdefault = mDispositivo.DateTimeFormatShort.Replace("y"c, "0"c).Replace("M"c, "0"c).Replace("d"c, "0"c).Replace("H"c, "0"c).Replace("m"c, "0"c).Replace("s"c, "0"c)
                            If braw.ToString = strdefault Then
                                mValue = defaultTime
                                Exit Sub
                            End If
                            mValue = braw
                            Exit Sub
                        ' Other IEC types fall out of the Select to the scaling step at the end.
                        Case Else
                    End Select
                Else
                    ' COSEM path. Enum, bit-string and structure values skip scaling. A value that
                    ' CByte or the List(Of Boolean) cast cannot convert throws to the caller of
                    ' Value, because no handler surrounds these lines.
                    If Element.DataType = Cosem.Data.DataType.TypeEnum Then
                        mValue = CByte(v)
                        Exit Sub
                    ElseIf Element.DataType = Cosem.Data.DataType.BitString Then
                        ' Bit strings arrive as List(Of Boolean) and are stored as Boolean(), the
                        ' form ValoreToString checks for.
                        Dim br As List(Of Boolean) = CType(v, List(Of Boolean))
                        mValue = br.ToArray
                        Exit Sub
                    ElseIf Element.DataType = Cosem.Data.DataType.SequenceStructure Then
                        mValue = v
                        Exit Sub
                    ElseIf Element.DataType = Cosem.Data.DataType.OctetString Then
                        ' Only raw byte arrays are reinterpreted according to TipoDati. Each
                        ' numeric or date type needs a minimum length (4 for 32-bit integers and
                        ' time, 5 for date, 12 for date-time). Shorter data, or a TipoDati with no
                        ' case here, leaves the Select and is scaled as received.
                        If v.GetType Is GetType(Byte()) Then
                            Dim bytesString As New List(Of Byte)
                            bytesString.AddRange(CType(v, Byte()))
                            Try
                                Select Case mTipoDati
                                    Case ProtocolDataType.TypeUnsigned32
                                        If bytesString.Count >= 4 Then
                                            Dim uintValue As New TypeUnsigned32(bytesString)
                                            mValue = uintValue.Value
                                            Exit Sub
                                        End If
                                    Case ProtocolDataType.TypeInteger32
                                        If bytesString.Count >= 4 Then
                                            Dim intValue As New TypeInteger32(bytesString)
                                            mValue = intValue.Value
                                            Exit Sub
                                        End If
                                    Case ProtocolDataType.TypeDateTime
                                        If bytesString.Count >= 12 Then
                                            Dim dateTimeValue As New TypeDateTime(bytesString)
                                            mValue = dateTimeValue.Value
                                            Exit Sub
                                        End If
                                    Case ProtocolDataType.TypeDate
                                        If bytesString.Count >= 5 Then
                                            Dim dateValue As New TypeDate(bytesString)
                                            mValue = dateValue.Value
                                            Exit Sub
                                        End If
                                    Case ProtocolDataType.TypeTime
                                        If bytesString.Count >= 4 Then
                                            Dim timeValue As New TypeTime(bytesString)
                                            mValue = timeValue.Value
                                            Exit Sub
                                        End If
                                    ' Visible strings have no length check, so an empty byte array
                                    ' is still converted.
                                    Case ProtocolDataType.TypeVisibleString
                                        Dim strVal As New VisibleString()
                                        strVal.Value = bytesString.ToArray
                                        mValue = strVal.ValueString
                                        Exit Sub
                                End Select
                            Catch ex As Exception
                                ' When a decoder throws, the original bytes are scaled and stored
                                ' instead, so a malformed frame does not stop the update.
                                mValue = mScalingParams.GetScaledValue(v)
                                Exit Sub
                            End Try
                        End If
                    End If

                End If
            End If

            ' Shared fallback for every case above that did not exit early.
            mValue = mScalingParams.GetScaledValue(v)

        End Sub

        <System.Xml.Serialization.XmlIgnore()> _
        Public ReadOnly Property Scrivi() As Boolean
            Get
                Return mScrivi
            End Get
        End Property
        ''' <summary>
        ''' Setting this always clears Scrivi. True keeps ValueToWrite so it can still be sent,
        ''' while False also discards it.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnore()>
        Public Overridable Property InScrittura() As Boolean
            Get
                Return mInScrittura
            End Get
            Set(ByVal value As Boolean)
                mInScrittura = value
                mScrivi = False
                If Not value Then
                    ValueToSet = Nothing
                End If
            End Set
        End Property

        Public ReadOnly Property ValueToWrite() As Object
            Get
                Return ValueToSet
            End Get
        End Property

        ''' <summary>
        ''' Validates a requested write and queues it. The value goes through Scaling.GetRowValue,
        ''' is converted to the .NET type of TipoDati, and is range-checked for one special address.
        ''' The method then either applies the value at once in simulation or sets Scrivi. It
        ''' returns False and logs a message built from value.ToString on any error. The variable
        ''' must have a Dispositivo with a Connessione, because both are dereferenced.
        ''' </summary>
        Public Function WriteValue(ByRef value As Object) As Boolean Implements IVariable.WriteValue
            Dim msgerrore As String = String.Empty

            'Eseguo lo scaling del valore ricevuto, prima dell'accodamento
            Dim factored As Object = Nothing
            Try
                ' A scaling failure sets msgerrore, so the type conversion below is skipped and
                ' the error is only logged.
                factored = mScalingParams.GetRowValue(value)
            Catch ex As Exception
                'Errore di cast del valore
                msgerrore = ex.Message
            End Try

            If String.IsNullOrEmpty(msgerrore) Then
                Try
                    ' UTypeInteger and TypeInteger32 both become Integer. A conversion overflow,
                    ' such as 70000 into TypeInteger16, lands in the catch below as OPC_E_RANGE.
                    Select Case TipoDati
                        Case ProtocolDataType.TypeBoolean
                            ValueToSet = CBool(factored)
                        Case ProtocolDataType.TypeInteger16
                            ValueToSet = CShort(factored)
                        Case ProtocolDataType.TypeUnsigned16
                            ValueToSet = CUShort(factored)
                        Case ProtocolDataType.UTypeInteger
                            ValueToSet = CInt(factored)
                        Case ProtocolDataType.TypeInteger32
                            ValueToSet = CInt(factored)
                        Case ProtocolDataType.TypeUnsigned32
                            ValueToSet = CUInt(factored)
                        Case ProtocolDataType.TypeFloat32
                            ValueToSet = CSng(factored)
                        Case ProtocolDataType.TypeFloat64
                            ValueToSet = CDbl(factored)
                        Case ProtocolDataType.TypeVisibleString
                            ValueToSet = factored.ToString
                        ' Types with no case here, including the date types, cannot be written and
                        ' are rejected with OPC_E_BADTYPE.
                        Case Else
                            msgerrore = OPCError.OPC_E_BADTYPE
                    End Select
                Catch ex As Exception
                    'Errore di type mismatch
                    msgerrore = OPCError.OPC_E_RANGE
                End Try
            End If

            ' The one address IsWritable accepts also demands exactly six characters, each A or B
            ' in either case. For example, "aabbab" passes, while "AAB" or "AABBAC" give
            ' OPC_E_RANGE. When this check fails, ValueToSet keeps the converted value, but Scrivi
            ' stays False.
            If mIndirizzo = "0000600A" AndAlso String.IsNullOrEmpty(msgerrore) Then
                Dim c As Char
                Dim s As String = ValueToSet.ToString.ToUpper

                If s.Length = 6 Then
                    For Each c In s
                        If c <> "A"c AndAlso c <> "B"c Then
                            msgerrore = OPCError.OPC_E_RANGE
                            Exit For
                        End If
                    Next
                Else
                    msgerrore = OPCError.OPC_E_RANGE
                End If
            End If


            ' In simulation the value goes straight through Value and Status, so it is scaled by
            ' SetValore and published as Good without a device round trip.
            If String.IsNullOrEmpty(msgerrore) Then
                'se il driver è in simulazione scrivo e termino la routine restituendo true
                If mDispositivo.Connessione.IsSimulation Then
                    Me.Value = ValueToSet
                    Status = StatoEnum.Connesso
                    Return True
                End If
                'Accodo la variabile nella lista delle richieste
                mScrivi = True
                ' Scrivi True marks the variable as holding a write in ValueToWrite.
                Return True
            Else
                'Gestisco gli errori 
                mScrivi = False
                Application2.Log().WriteError(mDispositivo.FormatMessage(mNome & " - Value: [" & value.ToString() & "] " & msgerrore))
            End If
            Return False
        End Function

        <System.Xml.Serialization.XmlIgnore()>
        Public Property Subscribed() As Boolean Implements IVariable.Subscribed
            Get
                Return mSottoscritta
            End Get
            Set(value As Boolean)
                mSottoscritta = value
            End Set
        End Property

        ''' <summary>
        ''' The setter also resets the value to the new type's default, so set TipoDati before
        ''' loading a real value.
        ''' </summary>
        Public Property TipoDati() As Integer
            Get
                Return mTipoDati
            End Get
            Set(ByVal value As Integer)
                mTipoDati = value
                AllineaTipoDatiScaling()
            End Set
        End Property

        ''' <summary>
        ''' IEC devices, and variables with no device, return the stored address. COSEM devices
        ''' return the OBIS notation of Element.LogicalName instead, so the getter can differ from
        ''' what was set. Key, NameFromAddress and IsWritable always use the stored string.
        ''' </summary>
        Public Property Indirizzo() As String
            Get
                If (mDispositivo Is Nothing) OrElse mDispositivo.IsProtocolIEC Then
                    Return mIndirizzo
                Else
                    Return mElement.LogicalName.ObisNotation()
                End If
            End Get
            Set(ByVal value As String)
                mIndirizzo = value
            End Set
        End Property

        Public ReadOnly Property Dispositivo() As Dispositivo
            Get
                Return mDispositivo
            End Get
        End Property

        ''' <summary>
        ''' Accepts only Nothing or a Dispositivo, and throws for anything else. It is excluded from
        ''' XML, so attaching a device is up to the code that owns the variable, such as Variabili.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnore()> _
        Public Property Parent() As Object
            Get
                Return mDispositivo
            End Get
            Set(ByVal value As Object)
                If value Is Nothing Then
                    mDispositivo = Nothing
                ElseIf TypeOf value Is Dispositivo Then
                    mDispositivo = DirectCast(value, Dispositivo)
                Else
                    Throw New Exception("Tipo parent non ammesso")
                End If
            End Set
        End Property

        Public Property Attivo() As Boolean
            Get
                Return mAttivo
            End Get
            Set(ByVal value As Boolean)
                mAttivo = value
            End Set
        End Property

        Public Property HasTimestamp() As Boolean
            Get
                Return mHasTimestamp
            End Get
            Set(ByVal value As Boolean)
                mHasTimestamp = value
            End Set
        End Property

        Public Property Name() As String
            Get
                Return mNome
            End Get
            Set(ByVal value As String)
                ' The tag leaves the server under the old ItemID and comes back under the new one.
                Connessione.RemoveTag(Me, Quality.Good)
                mNome = value
                Connessione.AddTag(Me, Quality.NotConnected)
            End Set
        End Property

        Public ReadOnly Property NameFromAddress() As String
            Get
                ' Dots become underscores, so an address of 1.0.1 gives 1_0_1.
                Return mIndirizzo.Replace("."c, "_"c)
            End Get
        End Property


        Public Property Description() As String
            Get
                Return mDescrizione
            End Get
            Set(ByVal value As String)
                mDescrizione = value
            End Set
        End Property

        Friend Property Handle() As Integer Implements IVariable.Handle
            Get
                Return mHandle
            End Get
            Set(ByVal value As Integer)
                mHandle = value
            End Set
        End Property

        Public ReadOnly Property Key() As String
            Get
                Return mIndirizzo
            End Get
        End Property

        ''' <summary>
        ''' Whole seconds since the last read, capped at 3600. 36000000000 ticks is 3600 seconds at
        ''' 10,000,000 ticks per second, so a read 90 seconds ago gives 900000000 \ 10000000 = 90. A
        ''' cleared read time (DateTime.MinValue) always hits the cap.
        ''' </summary>
        Public ReadOnly Property SecTrascorsi() As Integer
            Get
                Dim a As TimeSpan = DateTime.Now.Subtract(mLastReadTime)
                ' A read time in the future, for example after the clock moved back, is cleared,
                ' so the result becomes the 3600 cap.
                If a.Ticks < 0 Then
                    mLastReadTime = Nothing
                    a = DateTime.Now.Subtract(mLastReadTime)
                End If
                If a.Ticks > 36000000000 Then Return 3600
                Return CInt(a.Ticks \ 10000000)
            End Get
        End Property

        Public ReadOnly Property LastReadTime() As String
            Get
                ' A cleared read time equals Nothing (DateTime.MinValue) and shows as "Mai".
                ' Otherwise the time is formatted with a fixed pattern plus milliseconds.
                If mLastReadTime = Nothing Then Return "Mai"
                Return mLastReadTime.ToString("dd/MM/yyyy HH:mm:ss") & "." & Format(mLastReadTime.Millisecond, "000")
            End Get
        End Property

        Public ReadOnly Property Index() As Integer
            Get
                If Dispositivo Is Nothing Then Return -1
                ' Position in the owning device's Variabili list, or -1 when no device is
                ' attached.
                Return Dispositivo.Variabili.IndexOf(Me)
            End Get
        End Property

        ''' <summary>
        ''' Only the address compared here can be written, and WriteValue applies its extra
        ''' six-character check to the same address.
        ''' </summary>
        Public ReadOnly Property IsWritable() As Boolean Implements IVariable.IsWritable
            Get
                Return mIndirizzo = "0000600A"
            End Get
        End Property

        Public ReadOnly Property TipoDatiToString() As String
            Get
                ' Looks up the TipoDati code in the OBIS configuration's role table and returns
                ' that entry's description.
                Return Application2.ObisConfig().ObisDS.GetRoleTable().FindByCode(mTipoDati).GetDescription()
            End Get
        End Property

        ''' <summary>
        ''' Gives mValue a value of the .NET type that matches TipoDati and passes it through the
        ''' same Scaling conversion used for read data. Array and string types get single-element
        ''' zero arrays.
        ''' </summary>
        Private Sub AllineaTipoDatiScaling()
            Dim defaultValue As Object
            Select Case CType(mTipoDati, ProtocolDataType)
                Case ProtocolDataType.TypeBoolean
                    defaultValue = False
                Case ProtocolDataType.TypeInteger8
                    defaultValue = CSByte(0)
                Case ProtocolDataType.TypeInteger16
                    defaultValue = CShort(0)
                Case ProtocolDataType.TypeInteger32
                    defaultValue = CInt(0)
                Case ProtocolDataType.TypeInteger64
                    defaultValue = CLng(0)
                Case ProtocolDataType.TypeUnsigned8
                    defaultValue = CByte(0)
                Case ProtocolDataType.TypeUnsigned16 ' UINT
                    defaultValue = Convert.ToUInt16(0)
                Case ProtocolDataType.TypeUnsigned32 ' UINT
                    defaultValue = CUInt(0)
                Case ProtocolDataType.TypeUnsigned64
                    defaultValue = CULng(0)
                Case ProtocolDataType.TypeFloat32
                    defaultValue = CSng(0)
                Case ProtocolDataType.TypeFloat64
                    defaultValue = CDbl(0)
                Case ProtocolDataType.TypeDateTime
                    defaultValue = New DateTime()
                Case ProtocolDataType.OctetString
                    Dim btsv(0) As Byte
                    btsv(0) = 0
                    defaultValue = btsv
                Case ProtocolDataType.BitString
                    Dim boolv(0) As Boolean
                    boolv(0) = False
                    defaultValue = boolv
                Case ProtocolDataType.ArrayUnsigned8
                    Dim btsv(0) As Byte
                    btsv(0) = 0
                    defaultValue = btsv
                Case ProtocolDataType.ArrayUnsigned16
                    Dim btsv(0) As UInt16
                    btsv(0) = 0
                    defaultValue = btsv
                Case ProtocolDataType.ArrayUnsigned32
                    Dim btsv(0) As UInt32
                    btsv(0) = 0
                    defaultValue = btsv
                Case ProtocolDataType.ArrayUnsigned64
                    Dim btsv(0) As UInt64
                    btsv(0) = 0
                    defaultValue = btsv
                Case ProtocolDataType.ArrayInteger8
                    Dim btsv(0) As SByte
                    btsv(0) = 0
                    defaultValue = btsv
                Case ProtocolDataType.ArrayInteger16
                    Dim btsv(0) As Int16
                    btsv(0) = 0
                    defaultValue = btsv
                Case ProtocolDataType.ArrayInteger32
                    Dim btsv(0) As Int32
                    btsv(0) = 0
                    defaultValue = btsv
                Case ProtocolDataType.ArrayInteger64
                    Dim btsv(0) As Int64
                    btsv(0) = 0
                    defaultValue = btsv
                ' Types without a case here, TypeDate and TypeTime included, start as
                ' String.Empty.
                Case Else
                    defaultValue = String.Empty
            End Select
            mValue = mScalingParams.GetScaledValue(defaultValue)
        End Sub

        ''' <summary>
        ''' Gives connection.device.name, using dots, while ItemID uses "$". It is declared
        ''' Overloads, not Overrides, so only calls made on a Variabile-typed reference reach it.
        ''' </summary>
        Public Overloads Function ToString() As String
            Dim ret As String = mNome
            If Not Dispositivo Is Nothing Then
                ret = Dispositivo.Name & "." & ret
                If Not Dispositivo.Connessione Is Nothing Then ret = Dispositivo.Connessione.Name & "." & ret
            End If
            Return ret
        End Function


    End Class

    ''' <summary>
    ''' Device variable list. Its Add, Insert and Remove keep each item's Parent and the Connessione
    ''' tag registration in step with membership. These are Overloads, so only calls made through a
    ''' Variabili reference run them, and calls through a List(Of Variabile) reference go to the
    ''' base methods.
    ''' </summary>
    Public Class Variabili
        Inherits List(Of Variabile)
        Private mParent As Object
        Public Sub New(ByVal parent As Object)
            mParent = parent
        End Sub

        Public Overloads Sub Add(ByVal item As Variabile)
            MyBase.Add(item)
            ' The parent is set before AddTag because ItemID is empty until a device with a
            ' connection is attached, so the tag is registered under its full ID.
            item.Parent = mParent
            Connessione.AddTag(item, Quality.NotConnected)
        End Sub

        Public Overloads Sub Insert(ByVal index As Integer, ByVal item As Variabile)
            MyBase.Insert(index, item)
            item.Parent = mParent
            Connessione.AddTag(item, Quality.NotConnected)
        End Sub

        Public Overloads Sub Remove(ByVal item As Variabile)
            If Contains(item) Then
                ' The tag is removed while the parent is still set, so RemoveTag sees the same
                ' ItemID that was registered. Items not in the list are ignored.
                Connessione.RemoveTag(item, Quality.Good)
                item.Parent = Nothing
                MyBase.Remove(item)
            End If
        End Sub

    End Class

    ''' <summary>
    ''' Tag not tied to a device address. Its ItemID hangs under an IParentObject's ItemID, or is
    ''' its own name for a root, and writes are handed to that parent.
    ''' </summary>
    Public Class VarInternal
        Implements IVariable
        Private mName As String
        Private mDescription As String
        Private mHandle As Integer
        Private mValue As Object
        Private mIsWritable As Boolean
        Private mSubscribed As Boolean
        Private mParent As IParentObject = Nothing
        Private mIsRoot As Boolean

        ''' <summary>
        ''' Creates a non-root tag.
        ''' </summary>
        Public Sub New(ByVal name As String, ByVal description As String, ByVal isWritable As Boolean, ByVal initialValue As Object, ByVal parent As IParentObject)
            Me.New(name, description, isWritable, initialValue, parent, False)
        End Sub

        Public Sub New(ByVal name As String, ByVal description As String, ByVal isWritable As Boolean, ByVal initialValue As Object, ByVal parent As IParentObject, ByVal isRoot As Boolean)
            mName = name
            mDescription = description
            mValue = initialValue
            mIsWritable = isWritable
            mParent = parent
            mIsRoot = isRoot
        End Sub

        Public Overloads Function ToString() As String
            Return ItemID
        End Function

        Public ReadOnly Property Name() As String
            Get
                Return mName
            End Get
        End Property

        Public Property Description() As String
            Get
                Return mDescription
            End Get
            Set(ByVal value As String)
                mDescription = value
            End Set
        End Property

        Friend Property Handle() As Integer Implements IVariable.Handle
            Get
                Return mHandle
            End Get
            Set(ByVal value As Integer)
                mHandle = value
            End Set
        End Property

        Public Property Value() As Object Implements IVariable.Value
            Get
                Return mValue
            End Get
            Set(ByVal Value As Object)
                mValue = Value
                ' Updates are published only once a Handle above zero has been assigned, so
                ' setting a value earlier just stores it.
                If Me.Handle > 0 Then Connessione.UpdateTag(Me, Quality.Good)
            End Set
        End Property

        Public ReadOnly Property IsWritable() As Boolean Implements IVariable.IsWritable
            Get
                Return mIsWritable
            End Get
        End Property

        ''' <summary>
        ''' A root returns its own name. Otherwise the name is appended to the parent's ItemID with
        ''' a dot, for example P and X give "P.X". A missing parent, or one with an empty ItemID,
        ''' gives String.Empty.
        ''' </summary>
        Friend ReadOnly Property ItemID() As String Implements IVariable.ItemID
            Get
                If mIsRoot Then Return mName
                If mParent Is Nothing Then Return String.Empty
                If String.IsNullOrEmpty(mParent.ItemID) Then Return String.Empty
                Return mParent.ItemID & "." & mName
            End Get
        End Property

        <System.Xml.Serialization.XmlIgnore()>
        Public Property Subscribed() As Boolean Implements IVariable.Subscribed
            Get
                Return mSubscribed
            End Get
            Set(ByVal Value As Boolean)
                mSubscribed = Value
            End Set
        End Property

        ''' <summary>
        ''' Returns False without a parent. Otherwise the parent's WriteVarInternal decides and
        ''' applies the write.
        ''' </summary>
        Friend Function WriteValue(ByRef Value As Object) As Boolean Implements IVariable.WriteValue
            If mParent Is Nothing Then Return False
            Return mParent.WriteVarInternal(Me, Value)
        End Function
    End Class
End Namespace
