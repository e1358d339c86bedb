Namespace Driver
    ''' <summary>
    ''' Fase del dialogo con un dispositivo (Dispositivo.GetPhase/SetPhase; il log ne scrive il
    ''' nome).
    ''' </summary>
    Public Enum ProtocolStage
        ''' <summary>Inizio ciclo: nessun messaggio in corso</summary>
        Start = 0
        ''' <summary>IEC: inviata la richiesta /?indirizzo!</summary>
        SignOn
        ''' <summary>IEC: ricevuta l'identificazione /XXXZ...</summary>
        Identification
        ''' <summary>IEC: inviata la selezione opzioni (ACK V Z Y)</summary>
        OptionSelect
        ''' <summary>IEC: scambio password P0/P1</summary>
        Password
        ''' <summary>IEC: lettura dati (readout)</summary>
        Readout
        ''' <summary>Lettura delle variabili</summary>
        Reading
        ''' <summary>Scrittura di una variabile</summary>
        Writing
        ''' <summary>IEC: inviato il comando di fine sessione B0</summary>
        Break
        ''' <summary>HDLC: inviato SNRM</summary>
        LinkSetup
        ''' <summary>DLMS: inviata la AARQ</summary>
        Association
        ''' <summary>DLMS: inviata la RLRQ</summary>
        Release
        ''' <summary>HDLC: inviato DISC</summary>
        LinkRelease
        ''' <summary>Ciclo concluso</summary>
        [End]
    End Enum
End Namespace
