Namespace McLog

    ''' <summary>
    ''' Impostazioni di un <see cref="Log"/>: quali tipologie vengono scritte, quante righe restano a
    ''' video e se le righe vanno anche su file. Classe semplice (costruttore senza parametri e
    ''' proprietà pubbliche in lettura/scrittura), così la serializzano sia XmlSerializer (file delle
    ''' impostazioni) sia DataContractSerializer (canale WCF fra servizio e gestore).
    ''' </summary>
    Public Class ImpostazioniLog

#Region "Variabili Private"
        Private mScriviInfo As Boolean = True
        Private mScriviErrori As Boolean = True
        Private mScriviTrace As Boolean = True
        Private mScriviEccezioni As Boolean = True
        Private mMaxRighe As Integer = 1000
        Private mScriviSuFile As Boolean = False
#End Region

#Region "Proprietà"
        ''' <summary>Scrive le righe di tipo Info.</summary>
        Public Property ScriviInfo() As Boolean
            Get
                Return mScriviInfo
            End Get
            Set(ByVal value As Boolean)
                mScriviInfo = value
            End Set
        End Property

        ''' <summary>Scrive le righe di tipo Error.</summary>
        Public Property ScriviErrori() As Boolean
            Get
                Return mScriviErrori
            End Get
            Set(ByVal value As Boolean)
                mScriviErrori = value
            End Set
        End Property

        ''' <summary>Scrive le righe di tipo Trace.</summary>
        Public Property ScriviTrace() As Boolean
            Get
                Return mScriviTrace
            End Get
            Set(ByVal value As Boolean)
                mScriviTrace = value
            End Set
        End Property

        ''' <summary>Scrive le righe di tipo Exception.</summary>
        Public Property ScriviEccezioni() As Boolean
            Get
                Return mScriviEccezioni
            End Get
            Set(ByVal value As Boolean)
                mScriviEccezioni = value
            End Set
        End Property

        ''' <summary>
        ''' Numero massimo di righe mantenute nella lista; le più vecchie vengono tolte.
        ''' Zero o meno: nessun limite.
        ''' </summary>
        Public Property MaxRighe() As Integer
            Get
                Return mMaxRighe
            End Get
            Set(ByVal value As Integer)
                mMaxRighe = value
            End Set
        End Property

        ''' <summary>Accoda le righe scritte anche al file del log (<see cref="Log.FilePath"/>).</summary>
        Public Property ScriviSuFile() As Boolean
            Get
                Return mScriviSuFile
            End Get
            Set(ByVal value As Boolean)
                mScriviSuFile = value
            End Set
        End Property
#End Region

#Region "Metodi"
        ''' <summary>
        ''' Indica se le righe della tipologia indicata vanno scritte.
        ''' </summary>
        Friend Function IsAbilitato(ByVal tipo As TipoLog) As Boolean
            Select Case tipo
                Case TipoLog.Info : Return mScriviInfo
                Case TipoLog.Error : Return mScriviErrori
                Case TipoLog.Trace : Return mScriviTrace
                Case TipoLog.Exception : Return mScriviEccezioni
            End Select
            Return True
        End Function

        ''' <summary>
        ''' Copia indipendente, che la finestra delle impostazioni modifica senza toccare l'originale.
        ''' </summary>
        Friend Function Clone() As ImpostazioniLog
            Return CType(Me.MemberwiseClone(), ImpostazioniLog)
        End Function
#End Region

    End Class

End Namespace
