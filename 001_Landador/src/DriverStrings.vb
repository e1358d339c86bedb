''' <summary>
''' Texts of the protocol code: labels of the PDU texts, messages of PduException, and the names of
''' the server's own OPC tags. None of them takes part in encoding.
''' </summary>
Friend NotInheritable Class DriverStrings

    ''' <summary>
    ''' The constructor is private and every member is Shared, so no instance is ever made and each
    ''' text is read as DriverStrings.Name.
    ''' </summary>
    Private Sub New()
    End Sub

#Region "Tag OPC del server"
    ''' <summary>
    ''' Each getter returns a fixed literal, so every read gives the same text. The four server tag
    ''' names share the Server. prefix and differ only after the dot.
    ''' </summary>
    Public Shared ReadOnly Property ServerConnex() As String
        Get
            Return "Server.Connesso"
        End Get
    End Property

    Public Shared ReadOnly Property ServerListTag() As String
        Get
            Return "Server.ListaTag"
        End Get
    End Property

    Public Shared ReadOnly Property ServerNumTag() As String
        Get
            Return "Server.NumeroTag"
        End Get
    End Property

    Public Shared ReadOnly Property ServerNumConnexTag() As String
        Get
            Return "Server.NumeroConnessioni"
        End Get
    End Property
#End Region

#Region "Protocollo DLMS"
    ''' <summary>
    ''' Labels for the parts of PDU text dumps, mostly in Italian. A few keep the protocol's own
    ''' English field names, such as Exception-Response, Data-Access-Result and User-information, so
    ''' they match the field names used in the protocol.
    ''' </summary>
    Public Shared ReadOnly Property ProtocolDLMS_AttributeDescriptorClassID() As String
        Get
            Return "Descrittore attributo"
        End Get
    End Property

    Public Shared ReadOnly Property ProtocolDLMS_AttributeDescriptorAcces() As String
        Get
            Return "Accesso selettivo"
        End Get
    End Property

    Public Shared ReadOnly Property ProtocolDLMS_ApplicationExceptionResponseToString() As String
        Get
            Return "Exception-Response"
        End Get
    End Property

    Public Shared ReadOnly Property ProtocolDLMS_StateErrorToString() As String
        Get
            Return "Errore di stato"
        End Get
    End Property

    Public Shared ReadOnly Property ProtocolDLMS_ServiceErrorToString() As String
        Get
            Return "Errore di servizio"
        End Get
    End Property

    ''' <summary>
    ''' Texts ending in a space leave room for a value written right after them. For example,
    ''' appending 190 gives "AARE: tag non riconosciuto 190", with the space keeping label and value
    ''' apart.
    ''' </summary>
    Public Shared ReadOnly Property ProtocolDLMS_ApplicationAssociateResponseUnrecognizedTag() As String
        Get
            Return "AARE: tag non riconosciuto "
        End Get
    End Property

    Public Shared ReadOnly Property ProtocolDLMS_ApplicationAssociateResponseUnrecognizedPdu() As String
        Get
            Return "AARE: PDU non riconosciuto nelle user-information"
        End Get
    End Property

    Public Shared ReadOnly Property ProtocolDLMS_GetDataResultDataAccessResultToString() As String
        Get
            Return "Data-Access-Result"
        End Get
    End Property

    ''' <summary>
    ''' The four "mancante" texts (application-context-name, result, result-source-diagnostic,
    ''' user-information) have no trailing space. Each one is a complete message naming one missing
    ''' AARE field.
    ''' </summary>
    Public Shared ReadOnly Property ProtocolDLMS_ApplicationContextNameMissing() As String
        Get
            Return "AARE: application-context-name mancante"
        End Get
    End Property

    Public Shared ReadOnly Property ProtocolDLMS_AssociateResultMissing() As String
        Get
            Return "AARE: result mancante"
        End Get
    End Property

    Public Shared ReadOnly Property ProtocolDLMS_ResultSourceDiagnosticMissing() As String
        Get
            Return "AARE: result-source-diagnostic mancante"
        End Get
    End Property

    Public Shared ReadOnly Property ProtocolDLMS_UserInformationMissing() As String
        Get
            Return "AARE: user-information mancante"
        End Get
    End Property

    ''' <summary>
    ''' This is the heading of the AARE dump. The field labels declared after it run in the order
    ''' the fields appear in an AARE: version, context name, result, diagnostic, responding title,
    ''' ACSE requirements, mechanism, authentication value and user-information.
    ''' </summary>
    Public Shared ReadOnly Property ProtocolDLMS_ApplicationAssociateResponseToString_Header() As String
        Get
            Return "AARE (risposta di associazione)"
        End Get
    End Property

    Public Shared ReadOnly Property ProtocolDLMS_ProtocolVersionToString() As String
        Get
            Return "Versione protocollo"
        End Get
    End Property

    Public Shared ReadOnly Property ProtocolDLMS_APDUResponseToString() As String
        Get
            Return "Application-context-name"
        End Get
    End Property

    Public Shared ReadOnly Property ProtocolDLMS_ResultToString() As String
        Get
            Return "Risultato"
        End Get
    End Property

    Public Shared ReadOnly Property ProtocolDLMS_ResultSourceDiagnosticToString() As String
        Get
            Return "Diagnostica"
        End Get
    End Property

    ''' <summary>
    ''' This label ends with a colon, so it reads as a heading with the diagnostic detail after it.
    ''' ResultSourceDiagnosticToString just above is the plain field label without a colon.
    ''' </summary>
    Public Shared ReadOnly Property ProtocolDLMS_ResultSourceDiagnosticToString_Header() As String
        Get
            Return "Diagnostica:"
        End Get
    End Property

    Public Shared ReadOnly Property ProtocolDLMS_RespondingAPTitleToString() As String
        Get
            Return "Responding-AP-title"
        End Get
    End Property

    Public Shared ReadOnly Property ProtocolDLMS_AcseRequirementsToString() As String
        Get
            Return "Requisiti ACSE"
        End Get
    End Property

    Public Shared ReadOnly Property ProtocolDLMS_MechanismNameToString() As String
        Get
            Return "Meccanismo di autenticazione"
        End Get
    End Property

    Public Shared ReadOnly Property ProtocolDLMS_AuthenticationValueToString() As String
        Get
            Return "Valore di autenticazione"
        End Get
    End Property

    Public Shared ReadOnly Property ProtocolDLMS_UserInformationToString() As String
        Get
            Return "User-information"
        End Get
    End Property

    ''' <summary>
    ''' Both associate-result prefixes end in a space. The first one precedes a tag that is not
    ''' known, and the second precedes a result value that is not known.
    ''' </summary>
    Public Shared ReadOnly Property ProtocolDLMS_AssociateResultSourceDiagnosticUnrecognizedTag() As String
        Get
            Return "Risultato associazione: tag non riconosciuto "
        End Get
    End Property

    Public Shared ReadOnly Property ProtocolDLMS_AssociateResultSourceDiagnosticUnrecognizedResult() As String
        Get
            Return "Risultato associazione: valore non riconosciuto "
        End Get
    End Property

    Public Shared ReadOnly Property ProtocolDLMS_GetRequestUnrecognizedType() As String
        Get
            Return "GET-Request: tipo non riconosciuto "
        End Get
    End Property

    ''' <summary>
    ''' Unlike the "tipo non riconosciuto" prefix above it, this is the plain GET-Request label. Its
    ''' trailing space leaves room for the request details.
    ''' </summary>
    Public Shared ReadOnly Property ProtocolDLMS_GetRequestDUToString() As String
        Get
            Return "GET-Request "
        End Get
    End Property

    ''' <summary>
    ''' Exception-Response has two unrecognized-value prefixes, one for the state error and one for
    ''' the service error, to go with StateErrorToString and ServiceErrorToString.
    ''' </summary>
    Public Shared ReadOnly Property ProtocolDLMS_ApplicationExceptionUnrecognizedState() As String
        Get
            Return "Exception-Response: errore di stato non riconosciuto "
        End Get
    End Property

    Public Shared ReadOnly Property ProtocolDLMS_ApplicationExceptionUnrecognizedService() As String
        Get
            Return "Exception-Response: errore di servizio non riconosciuto "
        End Get
    End Property

    Public Shared ReadOnly Property ProtocolDLMS_GetDataResultUnrecognizedType() As String
        Get
            Return "Get-Data-Result: scelta non riconosciuta "
        End Get
    End Property

    ''' <summary>
    ''' The text reports an inner AARE tag that was not expected. Like the other prefixes, it ends
    ''' in a space for the value.
    ''' </summary>
    Public Shared ReadOnly Property ProtocolDLMS_AssociateResultSize() As String
        Get
            Return "AARE: tag interno non atteso "
        End Get
    End Property

    ''' <summary>
    ''' Text for an envelope that holds no PDU. The parentheses set it apart from the field labels
    ''' and values around it in a dump.
    ''' </summary>
    Public Shared ReadOnly Property ProtocolDLMS_PduEnvelopeEmptyToString() As String
        Get
            Return "(nessun PDU)"
        End Get
    End Property
#End Region

End Class
