Namespace My.Resources

    ''' <summary>
    ''' Testi che il codice legge e che il designer non dichiara. Le chiavi sono i nomi delle
    ''' proprietà; i testi stanno in TestiCommon.resx.
    ''' </summary>
    Partial Friend Class TestiCommon

        ''' <summary>
        ''' Nome della tag interna che attiva o disattiva il dispositivo.
        ''' </summary>
        Friend Shared ReadOnly Property Attivo() As String
            Get
                Return ResourceManager.GetString("Attivo", _resourceCulture)
            End Get
        End Property

        ''' <summary>
        ''' Nome della tag interna della presenza del dispositivo.
        ''' </summary>
        Friend Shared ReadOnly Property PassWStato() As String
            Get
                Return ResourceManager.GetString("PassWStato", _resourceCulture)
            End Get
        End Property

        ''' <summary>
        ''' Nome della tag interna della richiesta di esportazione del profilo.
        ''' </summary>
        Friend Shared ReadOnly Property PassWStatoValore() As String
            Get
                Return ResourceManager.GetString("PassWStatoValore", _resourceCulture)
            End Get
        End Property

        ''' <summary>
        ''' Nome della tag interna del profilo generico da esportare.
        ''' </summary>
        Friend Shared ReadOnly Property RefreshTime() As String
            Get
                Return ResourceManager.GetString("RefreshTime", _resourceCulture)
            End Get
        End Property

        ''' <summary>
        ''' Valore iniziale della tag RefreshTime (senza i millesimi).
        ''' </summary>
        Friend Shared ReadOnly Property DefRefreshTime() As String
            Get
                Return ResourceManager.GetString("DefRefreshTime", _resourceCulture)
            End Get
        End Property

        ''' <summary>
        ''' Nome della tag interna dell'inizio dell'intervallo di esportazione.
        ''' </summary>
        Friend Shared ReadOnly Property DateFrom() As String
            Get
                Return ResourceManager.GetString("DateFrom", _resourceCulture)
            End Get
        End Property

        ''' <summary>
        ''' Nome della tag interna della fine dell'intervallo di esportazione.
        ''' </summary>
        Friend Shared ReadOnly Property DateTo() As String
            Get
                Return ResourceManager.GetString("DateTo", _resourceCulture)
            End Get
        End Property

        ''' <summary>
        ''' Nome della proprietà Name del dispositivo, segnalato con PropertyChanged.
        ''' </summary>
        Friend Shared ReadOnly Property Name() As String
            Get
                Return ResourceManager.GetString("Name", _resourceCulture)
            End Get
        End Property

        ''' <summary>
        ''' Formato di default delle ore.
        ''' </summary>
        Friend Shared ReadOnly Property DefTimeFormat() As String
            Get
                Return ResourceManager.GetString("DefTimeFormat", _resourceCulture)
            End Get
        End Property

        ''' <summary>
        ''' Formato di default delle date.
        ''' </summary>
        Friend Shared ReadOnly Property DefDateFormat() As String
            Get
                Return ResourceManager.GetString("DefDateFormat", _resourceCulture)
            End Get
        End Property

        ''' <summary>
        ''' Formato di default di data e ora.
        ''' </summary>
        Friend Shared ReadOnly Property DefDateTimeFormat() As String
            Get
                Return ResourceManager.GetString("DefDateTimeFormat", _resourceCulture)
            End Get
        End Property

        ''' <summary>
        ''' Password di default dell'autenticazione.
        ''' </summary>
        Friend Shared ReadOnly Property DefPassword() As String
            Get
                Return ResourceManager.GetString("DefPassword", _resourceCulture)
            End Get
        End Property

        ''' <summary>
        ''' Testo della riga di log scritta quando cambia l'uscita senza client.
        ''' </summary>
        Friend Shared ReadOnly Property TestoPiePaginaPausa() As String
            Get
                Return ResourceManager.GetString("TestoPiePaginaPausa", _resourceCulture)
            End Get
        End Property

        ''' <summary>
        ''' Testo delle etichette della licenza quando non c'è una licenza valida.
        ''' </summary>
        Friend Shared ReadOnly Property LicenzaNonConfigurata() As String
            Get
                Return ResourceManager.GetString("LicenzaNonConfigurata", _resourceCulture)
            End Get
        End Property

    End Class

End Namespace
