Namespace My.Resources

    '''<summary>
    '''  Testi del gestore del servizio (Testi.resx in italiano, Testi.en.resx in inglese), letti
    '''  nella lingua dell'interfaccia corrente.
    '''</summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Friend Class Testi

        Private Shared _resourceManager As Global.System.Resources.ResourceManager

        Private Shared _resourceCulture As Global.System.Globalization.CultureInfo

        Friend Sub New()
            MyBase.New()
        End Sub

        '''<summary>
        '''  Il ResourceManager di questa classe (risorsa Landador.Testi).
        '''</summary>
        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(_resourceManager, Nothing) Then
                    Global.System.Threading.Interlocked.CompareExchange(_resourceManager, New Global.System.Resources.ResourceManager("Landador.Testi", GetType(Testi).Assembly), Nothing)
                End If
                Return _resourceManager
            End Get
        End Property

        '''<summary>
        '''  Cultura usata per i testi; Nothing segue la lingua dell'interfaccia del thread.
        '''</summary>
        Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return _resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                _resourceCulture = value
            End Set
        End Property

        '''<summary>
        '''  Testo "Avviata".
        '''</summary>
        Friend Shared ReadOnly Property ApplicationStarted() As String
            Get
                Return ResourceManager.GetString("ApplicationStarted", _resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Testo "Ferma".
        '''</summary>
        Friend Shared ReadOnly Property ApplicationStopped() As String
            Get
                Return ResourceManager.GetString("ApplicationStopped", _resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Testo "File non trovato: {0}" con il valore al posto di {0}.
        '''</summary>
        Friend Shared Function FileNotFoundFormat(ByVal arg0 As Object) As String
            Return String.Format(_resourceCulture, ResourceManager.GetString("FileNotFoundFormat", _resourceCulture), arg0)
        End Function

        '''<summary>
        '''  Testo "Connesso al servizio su {0}" con il valore al posto di {0}.
        '''</summary>
        Friend Shared Function InitConnectionOKFormat(ByVal arg0 As Object) As String
            Return String.Format(_resourceCulture, ResourceManager.GetString("InitConnectionOKFormat", _resourceCulture), arg0)
        End Function

        '''<summary>
        '''  Testo "Registrazione del server OPC eliminata".
        '''</summary>
        Friend Shared ReadOnly Property OPC_Deregister_OK() As String
            Get
                Return ResourceManager.GetString("OPC_Deregister_OK", _resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Testo "Server OPC registrato".
        '''</summary>
        Friend Shared ReadOnly Property OPC_Register_OK() As String
            Get
                Return ResourceManager.GetString("OPC_Register_OK", _resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Testo "Installato".
        '''</summary>
        Friend Shared ReadOnly Property ServiceInstalled() As String
            Get
                Return ResourceManager.GetString("ServiceInstalled", _resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Testo "Non installato".
        '''</summary>
        Friend Shared ReadOnly Property ServiceNotInstalled() As String
            Get
                Return ResourceManager.GetString("ServiceNotInstalled", _resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Testo "In pausa".
        '''</summary>
        Friend Shared ReadOnly Property SrvStatePaused() As String
            Get
                Return ResourceManager.GetString("SrvStatePaused", _resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Testo "In esecuzione".
        '''</summary>
        Friend Shared ReadOnly Property SrvStateRunning() As String
            Get
                Return ResourceManager.GetString("SrvStateRunning", _resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Testo "In avvio".
        '''</summary>
        Friend Shared ReadOnly Property SrvStateStartPending() As String
            Get
                Return ResourceManager.GetString("SrvStateStartPending", _resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Testo "In arresto".
        '''</summary>
        Friend Shared ReadOnly Property SrvStateStopPending() As String
            Get
                Return ResourceManager.GetString("SrvStateStopPending", _resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Testo "Fermo".
        '''</summary>
        Friend Shared ReadOnly Property SrvStateStopped() As String
            Get
                Return ResourceManager.GetString("SrvStateStopped", _resourceCulture)
            End Get
        End Property

    End Class

End Namespace
