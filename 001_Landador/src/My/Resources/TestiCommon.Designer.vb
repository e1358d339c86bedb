Namespace My.Resources

    '''<summary>
    '''  Classe di risorse fortemente tipizzata per la ricerca di stringhe localizzate e così via.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("DMKSoftware.CodeGenerators.Tools.StronglyTypedResourceBuilderEx", "2.7.0.0"), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Friend Class TestiCommon

        Private Shared _resourceManager As Global.System.Resources.ResourceManager

        Private Shared _internalSyncObject As Object

        Private Shared _resourceCulture As Global.System.Globalization.CultureInfo

        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
        Friend Sub New()
            MyBase.New()
        End Sub

        Friend Shared ReadOnly Property InternalSyncObject() As Object
            Get
                If Object.ReferenceEquals(_internalSyncObject, Nothing) Then
                    Global.System.Threading.Interlocked.CompareExchange(_internalSyncObject, New Object(), _
                            Nothing)
                End If
                Return _internalSyncObject
            End Get
        End Property

        '''<summary>
        '''  Restituisce l'istanza di ResourceManager nella cache utilizzata da questa classe.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(_resourceManager, Nothing) Then
                    Global.System.Threading.Monitor.Enter(InternalSyncObject)
                    Try
                        If Object.ReferenceEquals(_resourceManager, Nothing) Then
                            Global.System.Threading.Interlocked.Exchange(_resourceManager, New Global.System.Resources.ResourceManager(Global.StringResolver.ResolveString(-1299188160), GetType(TestiCommon).Assembly))
                        End If
                    Finally
                        Global.System.Threading.Monitor.Exit(InternalSyncObject)
                    End Try
                End If
                Return _resourceManager
            End Get
        End Property

        '''<summary>
        '''  Esegue l'override della proprietà CurrentUICulture del thread corrente per tutte le
        '''  ricerche di risorse eseguite utilizzando questa classe di risorse fortemente tipizzata.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return _resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                _resourceCulture = value
            End Set
        End Property

        Friend Shared ReadOnly Property AggiungiDispositivo1() As String
            Get
                Return ResourceManager.GetString(Global.StringResolver.ResolveString(-1299187799), _resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property BadScaling() As String
            Get
                Return ResourceManager.GetString(Global.StringResolver.ResolveString(-1299187828), _resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property btnAnnulla() As String
            Get
                Return ResourceManager.GetString(Global.StringResolver.ResolveString(-1299202705), _resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property btnApplica() As String
            Get
                Return ResourceManager.GetString(Global.StringResolver.ResolveString(-1299204861), _resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property btnHelp() As String
            Get
                Return ResourceManager.GetString(Global.StringResolver.ResolveString(-1299205526), _resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property btnOK() As String
            Get
                Return ResourceManager.GetString(Global.StringResolver.ResolveString(-1299202629), _resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CmdWriteVar() As String
            Get
                Return ResourceManager.GetString(Global.StringResolver.ResolveString(-1299187715), _resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ComErrorCRC() As String
            Get
                Return ResourceManager.GetString(Global.StringResolver.ResolveString(-1299187729), _resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ComErrorHeader() As String
            Get
                Return ResourceManager.GetString(Global.StringResolver.ResolveString(-1299187751), _resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ComErrorPochiByte() As String
            Get
                Return ResourceManager.GetString(Global.StringResolver.ResolveString(-1299187770), _resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ComErrorTerminator() As String
            Get
                Return ResourceManager.GetString(Global.StringResolver.ResolveString(-1299187922), _resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ConfNuova() As String
            Get
                Return ResourceManager.GetString(Global.StringResolver.ResolveString(-1299187945), _resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ConnessioneClient() As String
            Get
                Return ResourceManager.GetString(Global.StringResolver.ResolveString(-1299187961), _resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ConnessioneDispositivo() As String
            Get
                Return ResourceManager.GetString(Global.StringResolver.ResolveString(-1299187857), _resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ConnessioneLog() As String
            Get
                Return ResourceManager.GetString(Global.StringResolver.ResolveString(-1299187892), _resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ConnessioneModemDisconnected() As String
            Get
                Return ResourceManager.GetString(Global.StringResolver.ResolveString(-1299248967), _resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ConnessioneTimeOut() As String
            Get
                Return ResourceManager.GetString(Global.StringResolver.ResolveString(-1299249004), _resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ConnessioneTimeOut2() As String
            Get
                Return ResourceManager.GetString(Global.StringResolver.ResolveString(-1299248899), _resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ConnessioneWatchTime() As String
            Get
                Return ResourceManager.GetString(Global.StringResolver.ResolveString(-1299248921), _resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Connetti() As String
            Get
                Return ResourceManager.GetString(Global.StringResolver.ResolveString(-1299248950), _resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ControlloLunghezza() As String
            Get
                Return ResourceManager.GetString(Global.StringResolver.ResolveString(-1299249095), _resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CrearePrimaUnaConnessione() As String
            Get
                Return ResourceManager.GetString(Global.StringResolver.ResolveString(-1299249118), _resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property DataError() As String
            Get
                Return ResourceManager.GetString(Global.StringResolver.ResolveString(-1299249150), _resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Di() As String
            Get
                Return ResourceManager.GetString(Global.StringResolver.ResolveString(-1299249038), _resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Disattivo() As String
            Get
                Return ResourceManager.GetString(Global.StringResolver.ResolveString(-1299249045), _resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property DisconnessioneClient() As String
            Get
                Return ResourceManager.GetString(Global.StringResolver.ResolveString(-1299249061), _resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Disconnesso() As String
            Get
                Return ResourceManager.GetString(Global.StringResolver.ResolveString(-1299193747), _resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Dispositivo() As String
            Get
                Return ResourceManager.GetString(Global.StringResolver.ResolveString(-1299193808), _resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property DispositivoLog() As String
            Get
                Return ResourceManager.GetString(Global.StringResolver.ResolveString(-1299248706), _resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property EnableRefreshTime() As String
            Get
                Return ResourceManager.GetString(Global.StringResolver.ResolveString(-1299248725), _resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Error0() As String
            Get
                Return ResourceManager.GetString(Global.StringResolver.ResolveString(-1299248749), _resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Error1() As String
            Get
                Return ResourceManager.GetString(Global.StringResolver.ResolveString(-1299248768), _resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ErrorBCD() As String
            Get
                Return ResourceManager.GetString(Global.StringResolver.ResolveString(-1299248651), _resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ErrorCode() As String
            Get
                Return ResourceManager.GetString(Global.StringResolver.ResolveString(-1299248668), _resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ErroreAWL() As String
            Get
                Return ResourceManager.GetString(Global.StringResolver.ResolveString(-1299248684), _resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ErroreAWLDB() As String
            Get
                Return ResourceManager.GetString(Global.StringResolver.ResolveString(-1299248700), _resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ErroreConnessioneDB() As String
            Get
                Return ResourceManager.GetString(Global.StringResolver.ResolveString(-1299248842), _resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ErroreDelete() As String
            Get
                Return ResourceManager.GetString(Global.StringResolver.ResolveString(-1299248872), _resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ErrorReadFile() As String
            Get
                Return ResourceManager.GetString(Global.StringResolver.ResolveString(-1299248885), _resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ErrorWriteFile() As String
            Get
                Return ResourceManager.GetString(Global.StringResolver.ResolveString(-1299248777), _resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ExistVarNonComp() As String
            Get
                Return ResourceManager.GetString(Global.StringResolver.ResolveString(-1299248804), _resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FileModbusFolderNotExist() As String
            Get
                Return ResourceManager.GetString(Global.StringResolver.ResolveString(-1299248822), _resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FileNonTrovato() As String
            Get
                Return ResourceManager.GetString(Global.StringResolver.ResolveString(-1299248471), _resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FirewallNoPorts() As String
            Get
                Return ResourceManager.GetString(Global.StringResolver.ResolveString(-1299248490), _resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FolderInitPolling() As String
            Get
                Return ResourceManager.GetString(Global.StringResolver.ResolveString(-1299248388), _resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property HostRemoto() As String
            Get
                Return ResourceManager.GetString(Global.StringResolver.ResolveString(-1299193446), _resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ImportAdd() As String
            Get
                Return ResourceManager.GetString(Global.StringResolver.ResolveString(-1299248412), _resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ImportazioneFileOK() As String
            Get
                Return ResourceManager.GetString(Global.StringResolver.ResolveString(-1299248428), _resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ImportErrorActive() As String
            Get
                Return ResourceManager.GetString(Global.StringResolver.ResolveString(-1299248579), _resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ImportErrorCSV() As String
            Get
                Return ResourceManager.GetString(Global.StringResolver.ResolveString(-1299248603), _resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ImportErrorIntValue() As String
            Get
                Return ResourceManager.GetString(Global.StringResolver.ResolveString(-1299248622), _resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ImportErrorNotCompatible() As String
            Get
                Return ResourceManager.GetString(Global.StringResolver.ResolveString(-1299248524), _resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ImportErrorNum() As String
            Get
                Return ResourceManager.GetString(Global.StringResolver.ResolveString(-1299248549), _resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ImportModify() As String
            Get
                Return ResourceManager.GetString(Global.StringResolver.ResolveString(-1299248576), _resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ImportRow() As String
            Get
                Return ResourceManager.GetString(Global.StringResolver.ResolveString(-1299248205), _resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ImportVarsFine() As String
            Get
                Return ResourceManager.GetString(Global.StringResolver.ResolveString(-1299248221), _resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ImportVarsInizio() As String
            Get
                Return ResourceManager.GetString(Global.StringResolver.ResolveString(-1299248248), _resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ImpossibileCollegarsi() As String
            Get
                Return ResourceManager.GetString(Global.StringResolver.ResolveString(-1299248137), _resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property IndirizzoGruppo() As String
            Get
                Return ResourceManager.GetString(Global.StringResolver.ResolveString(-1299248165), _resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property IndirizzoIniziale() As String
            Get
                Return ResourceManager.GetString(Global.StringResolver.ResolveString(-1299248191), _resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property InitPolling() As String
            Get
                Return ResourceManager.GetString(Global.StringResolver.ResolveString(-1299248343), _resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property InitPolling2() As String
            Get
                Return ResourceManager.GetString(Global.StringResolver.ResolveString(-1299248357), _resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property LastReadTime() As String
            Get
                Return ResourceManager.GetString(Global.StringResolver.ResolveString(-1299248378), _resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property LicenzaCorporate() As String
            Get
                Return ResourceManager.GetString(Global.StringResolver.ResolveString(-1299248271), _resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property LicenzaSingola() As String
            Get
                Return ResourceManager.GetString(Global.StringResolver.ResolveString(-1299248296), _resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property LicenzaUSB() As String
            Get
                Return ResourceManager.GetString(Global.StringResolver.ResolveString(-1299248315), _resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Lunghezza() As String
            Get
                Return ResourceManager.GetString(Global.StringResolver.ResolveString(-1299247946), _resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property m_tmrPresenzaVar_Timer() As String
            Get
                Return ResourceManager.GetString(Global.StringResolver.ResolveString(-1299247962), _resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property mnuAddConnection_Click() As String
            Get
                Return ResourceManager.GetString(Global.StringResolver.ResolveString(-1299247989), _resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property mnuAddDispositivo_Click() As String
            Get
                Return ResourceManager.GetString(Global.StringResolver.ResolveString(-1299247896), _resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property mnuAddVariabile_Click() As String
            Get
                Return ResourceManager.GetString(Global.StringResolver.ResolveString(-1299247922), _resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property mnuAddVariabile_Click2() As String
            Get
                Return ResourceManager.GetString(Global.StringResolver.ResolveString(-1299248078), _resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Nessuna() As String
            Get
                Return ResourceManager.GetString(Global.StringResolver.ResolveString(-1299248105), _resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property NonSottoscritto() As String
            Get
                Return ResourceManager.GetString(Global.StringResolver.ResolveString(-1299248123), _resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property NotPossible1() As String
            Get
                Return ResourceManager.GetString(Global.StringResolver.ResolveString(-1299248013), _resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property NotPossible2() As String
            Get
                Return ResourceManager.GetString(Global.StringResolver.ResolveString(-1299248034), _resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property NuovaConnessione() As String
            Get
                Return ResourceManager.GetString(Global.StringResolver.ResolveString(-1299248055), _resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property NuovoValore() As String
            Get
                Return ResourceManager.GetString(Global.StringResolver.ResolveString(-1299247696), _resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property OccupazioneConnessione_Elapsed() As String
            Get
                Return ResourceManager.GetString(Global.StringResolver.ResolveString(-1299247710), _resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property OccupazioneConnessione_Elapsed2() As String
            Get
                Return ResourceManager.GetString(Global.StringResolver.ResolveString(-1299247617), _resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Offline() As String
            Get
                Return ResourceManager.GetString(Global.StringResolver.ResolveString(-1299247659), _resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Online() As String
            Get
                Return ResourceManager.GetString(Global.StringResolver.ResolveString(-1299247669), _resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property OPC_Deregister_OK() As String
            Get
                Return ResourceManager.GetString(Global.StringResolver.ResolveString(-1299247816), _resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property OPC_disconnect() As String
            Get
                Return ResourceManager.GetString(Global.StringResolver.ResolveString(-1299247840), _resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property OPC_Register_OK() As String
            Get
                Return ResourceManager.GetString(Global.StringResolver.ResolveString(-1299247859), _resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property OPC_Removed_Item() As String
            Get
                Return ResourceManager.GetString(Global.StringResolver.ResolveString(-1299247749), _resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property OPC_RequestDisconnect() As String
            Get
                Return ResourceManager.GetString(Global.StringResolver.ResolveString(-1299247774), _resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property OPC_Requested_Item() As String
            Get
                Return ResourceManager.GetString(Global.StringResolver.ResolveString(-1299247802), _resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property PortaCOM() As String
            Get
                Return ResourceManager.GetString(Global.StringResolver.ResolveString(-1299193355), _resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property PortaRemota() As String
            Get
                Return ResourceManager.GetString(Global.StringResolver.ResolveString(-1299193461), _resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property PrimaVariabile() As String
            Get
                Return ResourceManager.GetString(Global.StringResolver.ResolveString(-1299247441), _resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ProjectLoad() As String
            Get
                Return ResourceManager.GetString(Global.StringResolver.ResolveString(-1299247468), _resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property PuntiIllimitati() As String
            Get
                Return ResourceManager.GetString(Global.StringResolver.ResolveString(-1299247482), _resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property RegistrazioneError() As String
            Get
                Return ResourceManager.GetString(Global.StringResolver.ResolveString(-1299247380), _resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property RegistrazioneError3() As String
            Get
                Return ResourceManager.GetString(Global.StringResolver.ResolveString(-1299247403), _resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Retries() As String
            Get
                Return ResourceManager.GetString(Global.StringResolver.ResolveString(-1299247553), _resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Scaled() As String
            Get
                Return ResourceManager.GetString(Global.StringResolver.ResolveString(-1299247571), _resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ScritturaComando() As String
            Get
                Return ResourceManager.GetString(Global.StringResolver.ResolveString(-1299247582), _resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ScritturaVariabile() As String
            Get
                Return ResourceManager.GetString(Global.StringResolver.ResolveString(-1299247607), _resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SelezionaDispositivo() As String
            Get
                Return ResourceManager.GetString(Global.StringResolver.ResolveString(-1299247502), _resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SenzaNome() As String
            Get
                Return ResourceManager.GetString(Global.StringResolver.ResolveString(-1299247531), _resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SingleVarWrite() As String
            Get
                Return ResourceManager.GetString(Global.StringResolver.ResolveString(-1299247547), _resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SocketDisconnected() As String
            Get
                Return ResourceManager.GetString(Global.StringResolver.ResolveString(-1299247182), _resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Sottoscritto() As String
            Get
                Return ResourceManager.GetString(Global.StringResolver.ResolveString(-1299247205), _resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Status() As String
            Get
                Return ResourceManager.GetString(Global.StringResolver.ResolveString(-1299217722), _resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property strConnessione1() As String
            Get
                Return ResourceManager.GetString(Global.StringResolver.ResolveString(-1299247226), _resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property strDemoMode() As String
            Get
                Return ResourceManager.GetString(Global.StringResolver.ResolveString(-1299247124), _resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property strDescr() As String
            Get
                Return ResourceManager.GetString(Global.StringResolver.ResolveString(-1299247138), _resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property strError() As String
            Get
                Return ResourceManager.GetString(Global.StringResolver.ResolveString(-1299247155), _resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property StrLic() As String
            Get
                Return ResourceManager.GetString(Global.StringResolver.ResolveString(-1299247300), _resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property strModifiche() As String
            Get
                Return ResourceManager.GetString(Global.StringResolver.ResolveString(-1299247311), _resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property strModifiche2() As String
            Get
                Return ResourceManager.GetString(Global.StringResolver.ResolveString(-1299247332), _resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property strNotDefined() As String
            Get
                Return ResourceManager.GetString(Global.StringResolver.ResolveString(-1299247352), _resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property strOPC1() As String
            Get
                Return ResourceManager.GetString(Global.StringResolver.ResolveString(-1299247244), _resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property StrOPCitem() As String
            Get
                Return ResourceManager.GetString(Global.StringResolver.ResolveString(-1299247254), _resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property strOPCServer2() As String
            Get
                Return ResourceManager.GetString(Global.StringResolver.ResolveString(-1299247269), _resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property strOPCServer3() As String
            Get
                Return ResourceManager.GetString(Global.StringResolver.ResolveString(-1299247289), _resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property strOPCServer4() As String
            Get
                Return ResourceManager.GetString(Global.StringResolver.ResolveString(-1299251021), _resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property strPuls() As String
            Get
                Return ResourceManager.GetString(Global.StringResolver.ResolveString(-1299251041), _resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property strTCPerror() As String
            Get
                Return ResourceManager.GetString(Global.StringResolver.ResolveString(-1299251059), _resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property strValueError() As String
            Get
                Return ResourceManager.GetString(Global.StringResolver.ResolveString(-1299250945), _resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property StrValueError2() As String
            Get
                Return ResourceManager.GetString(Global.StringResolver.ResolveString(-1299250965), _resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property strVarNotDefined() As String
            Get
                Return ResourceManager.GetString(Global.StringResolver.ResolveString(-1299250992), _resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property strWarning() As String
            Get
                Return ResourceManager.GetString(Global.StringResolver.ResolveString(-1299251137), _resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property strWarning2() As String
            Get
                Return ResourceManager.GetString(Global.StringResolver.ResolveString(-1299251160), _resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property TipoConnessione() As String
            Get
                Return ResourceManager.GetString(Global.StringResolver.ResolveString(-1299193761), _resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property UltimoAggiornamento() As String
            Get
                Return ResourceManager.GetString(Global.StringResolver.ResolveString(-1299251174), _resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ValoriAmmessi() As String
            Get
                Return ResourceManager.GetString(Global.StringResolver.ResolveString(-1299251076), _resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property valoriBCD() As String
            Get
                Return ResourceManager.GetString(Global.StringResolver.ResolveString(-1299251096), _resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property VariabileEsistente() As String
            Get
                Return ResourceManager.GetString(Global.StringResolver.ResolveString(-1299251112), _resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property VariabileNonCompatibile() As String
            Get
                Return ResourceManager.GetString(Global.StringResolver.ResolveString(-1299251135), _resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Variabili() As String
            Get
                Return ResourceManager.GetString(Global.StringResolver.ResolveString(-1299250777), _resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property WriteOnFirstVar() As String
            Get
                Return ResourceManager.GetString(Global.StringResolver.ResolveString(-1299250793), _resourceCulture)
            End Get
        End Property

        Friend Shared Function CmdWriteVarFormat(ByVal arg0 As Object, ByVal arg1 As Object) As String
            Return String.Format(_resourceCulture, CmdWriteVar, arg0, arg1)
        End Function

        Friend Shared Function ConfNuovaFormat(ByVal arg0 As Object, ByVal arg1 As Object) As String
            Return String.Format(_resourceCulture, ConfNuova, arg0, arg1)
        End Function

        Friend Shared Function ConnessioneDispositivoFormat(ByVal arg0 As Object, ByVal arg1 As Object, ByVal arg2 As Object) As String
            Return String.Format(_resourceCulture, ConnessioneDispositivo, arg0, arg1, arg2)
        End Function

        Friend Shared Function ConnessioneLogFormat(ByVal arg0 As Object, ByVal arg1 As Object) As String
            Return String.Format(_resourceCulture, ConnessioneLog, arg0, arg1)
        End Function

        Friend Shared Function ConnessioneTimeOutFormat(ByVal arg0 As Object, ByVal arg1 As Object, ByVal arg2 As Object) As String
            Return String.Format(_resourceCulture, ConnessioneTimeOut, arg0, arg1, arg2)
        End Function

        Friend Shared Function ConnessioneTimeOut2Format(ByVal arg0 As Object, ByVal arg1 As Object) As String
            Return String.Format(_resourceCulture, ConnessioneTimeOut2, arg0, arg1)
        End Function

        Friend Shared Function ConnessioneWatchTimeFormat(ByVal arg0 As Object) As String
            Return String.Format(_resourceCulture, ConnessioneWatchTime, arg0)
        End Function

        Friend Shared Function ControlloLunghezzaFormat(ByVal arg0 As Object) As String
            Return String.Format(_resourceCulture, ControlloLunghezza, arg0)
        End Function

        Friend Shared Function DispositivoLogFormat(ByVal arg0 As Object, ByVal arg1 As Object) As String
            Return String.Format(_resourceCulture, DispositivoLog, arg0, arg1)
        End Function

        Friend Shared Function ErroreAWLFormat(ByVal arg0 As Object, ByVal arg1 As Object) As String
            Return String.Format(_resourceCulture, ErroreAWL, arg0, arg1)
        End Function

        Friend Shared Function ErroreConnessioneDBFormat(ByVal arg0 As Object) As String
            Return String.Format(_resourceCulture, ErroreConnessioneDB, arg0)
        End Function

        Friend Shared Function ErroreDeleteFormat(ByVal arg0 As Object) As String
            Return String.Format(_resourceCulture, ErroreDelete, arg0)
        End Function

        Friend Shared Function FileModbusFolderNotExistFormat(ByVal arg0 As Object) As String
            Return String.Format(_resourceCulture, FileModbusFolderNotExist, arg0)
        End Function

        Friend Shared Function FileNonTrovatoFormat(ByVal arg0 As Object) As String
            Return String.Format(_resourceCulture, FileNonTrovato, arg0)
        End Function

        Friend Shared Function ImportAddFormat(ByVal arg0 As Object, ByVal arg1 As Object) As String
            Return String.Format(_resourceCulture, ImportAdd, arg0, arg1)
        End Function

        Friend Shared Function ImportazioneFileOKFormat(ByVal arg0 As Object) As String
            Return String.Format(_resourceCulture, ImportazioneFileOK, arg0)
        End Function

        Friend Shared Function ImportModifyFormat(ByVal arg0 As Object, ByVal arg1 As Object) As String
            Return String.Format(_resourceCulture, ImportModify, arg0, arg1)
        End Function

        Friend Shared Function ImportRowFormat(ByVal arg0 As Object) As String
            Return String.Format(_resourceCulture, ImportRow, arg0)
        End Function

        Friend Shared Function InitPollingFormat(ByVal arg0 As Object) As String
            Return String.Format(_resourceCulture, InitPolling, arg0)
        End Function

        Friend Shared Function InitPolling2Format(ByVal arg0 As Object) As String
            Return String.Format(_resourceCulture, InitPolling2, arg0)
        End Function

        Friend Shared Function m_tmrPresenzaVar_TimerFormat(ByVal arg0 As Object, ByVal arg1 As Object) As String
            Return String.Format(_resourceCulture, m_tmrPresenzaVar_Timer, arg0, arg1)
        End Function

        Friend Shared Function OccupazioneConnessione_ElapsedFormat(ByVal arg0 As Object, ByVal arg1 As Object) As String
            Return String.Format(_resourceCulture, OccupazioneConnessione_Elapsed, arg0, arg1)
        End Function

        Friend Shared Function OccupazioneConnessione_Elapsed2Format(ByVal arg0 As Object, ByVal arg1 As Object) As String
            Return String.Format(_resourceCulture, OccupazioneConnessione_Elapsed2, arg0, arg1)
        End Function

        Friend Shared Function ProjectLoadFormat(ByVal arg0 As Object) As String
            Return String.Format(_resourceCulture, ProjectLoad, arg0)
        End Function

        Friend Shared Function ScritturaComandoFormat(ByVal arg0 As Object, ByVal arg1 As Object) As String
            Return String.Format(_resourceCulture, ScritturaComando, arg0, arg1)
        End Function

        Friend Shared Function ScritturaVariabileFormat(ByVal arg0 As Object, ByVal arg1 As Object) As String
            Return String.Format(_resourceCulture, ScritturaVariabile, arg0, arg1)
        End Function

        Friend Shared Function StrLicFormat(ByVal arg0 As Object) As String
            Return String.Format(_resourceCulture, StrLic, arg0)
        End Function

        Friend Shared Function StrOPCitemFormat(ByVal arg0 As Object) As String
            Return String.Format(_resourceCulture, StrOPCitem, arg0)
        End Function

        Friend Shared Function strPulsFormat(ByVal arg0 As Object) As String
            Return String.Format(_resourceCulture, strPuls, arg0)
        End Function

        Friend Shared Function VariabileEsistenteFormat(ByVal arg0 As Object) As String
            Return String.Format(_resourceCulture, VariabileEsistente, arg0)
        End Function

        Friend Shared Function VariabileNonCompatibileFormat(ByVal arg0 As Object) As String
            Return String.Format(_resourceCulture, VariabileNonCompatibile, arg0)
        End Function
    End Class
End Namespace
