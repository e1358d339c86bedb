Imports Landador.Driver
Imports Landador.Driver.Cosem
Imports Landador.Finestre

''' <summary>
''' Adds a device under a connection (New(conn, Nothing)) or edits one (New(conn, node)): name,
''' protocol, addresses, passwords, times, referencing, authentication, the two serial lines, the
''' IEC options and the DLMS conformance. The action buttons save, leave the device's node
''' selected and set <see cref="Azione"/>, which frmMain runs once the dialog has closed.
''' </summary>
Friend Class DeviceForm
    Inherits DialogoProprieta

    ''' <summary>What frmMain does with the device after the dialog.</summary>
    Public Enum DeviceFormAction
        None
        ReadOut
        ReadObjectList
        ReadSAP
        ShowObjectList
        GenericProfile
    End Enum

    ''' <summary>
    ''' Must not be Nothing: both the constructor's naming of a new device and every Salva call ask
    ''' this node for its connection.
    ''' </summary>
    Private ReadOnly mConnNode As ConnectionTreeNode
    ''' <summary>
    ''' Nothing means add mode. Salva then appends mDisp to the connection's device list; otherwise
    ''' it only refreshes this node's text.
    ''' </summary>
    Private ReadOnly mDispNode As DeviceTreeNode
    ''' <summary>The device edited: the node's, or a new one added on save.</summary>
    Private ReadOnly mDisp As Dispositivo
    Private mAzione As DeviceFormAction = DeviceFormAction.None
    ''' <summary>
    ''' Set by the first successful Salva of a new device when a tree node is created. A later Salva
    ''' sees it set and skips adding the device again.
    ''' </summary>
    Private mNodoSalvato As DeviceTreeNode

    Friend ReadOnly txtNome As TextBox
    Friend ReadOnly chkAttivo As CheckBox
    Friend ReadOnly cmbProtocollo As ComboBox
    Friend ReadOnly txtIndirizzoIEC As TextBox
    Friend ReadOnly txtPasswordLogin As TextBox
    Friend ReadOnly txtPasswordW5 As TextBox
    Friend ReadOnly nudHdlcAddressSize As NumericUpDown
    Friend ReadOnly nudHdlcClient As NumericUpDown
    Friend ReadOnly nudHdlcPhysical As NumericUpDown
    Friend ReadOnly nudHdlcLogical As NumericUpDown
    Friend ReadOnly cmbReferencing As ComboBox
    Friend ReadOnly cmbAuthentication As ComboBox
    Friend ReadOnly txtAuthenticationValue As TextBox
    Friend ReadOnly nudTimeout As NumericUpDown
    Friend ReadOnly nudWatchTime As NumericUpDown
    Friend ReadOnly nudRefreshTime As NumericUpDown
    Friend WithEvents chkModeA As CheckBox
    Friend ReadOnly txtDescrizione As TextBox
    Friend ReadOnly ctlIec As ctlSerialParameters
    Friend ReadOnly ctlDlms As ctlSerialParameters
    Friend WithEvents btnOpzioniIEC As Button
    Friend WithEvents btnConformance As Button
    Friend WithEvents btnReadout As Button
    Friend WithEvents btnReadObjectList As Button
    Friend WithEvents btnReadSAP As Button
    Friend WithEvents btnShowObjectList As Button
    Friend WithEvents btnGenericProfile As Button

    ''' <summary>
    ''' conn is the parent connection node. disp is the node to edit, or Nothing to add a device.
    ''' </summary>
    Friend Sub New(ByVal conn As ConnectionTreeNode, ByVal disp As DeviceTreeNode)
        mConnNode = conn
        mDispNode = disp
        If disp Is Nothing Then
            mDisp = New Dispositivo
            ' The proposed name goes through the same naming call Salva uses for new or renamed
            ' devices, with this connection.
            mDisp.Name = frmMain.NomeDispositivoUnico(conn.GetConnection(), "Disp1")
            ' A new device is polled unless the user turns it off.
            mDisp.Attivo = True
            Text = My.Resources.TestiCommon.AggiungiDispositivo1
        Else
            mDisp = disp.GetDevice()
            Text = mDisp.Name
        End If
        ' d is the same reference as mDisp and only shortens the reads below.
        Dim d As Dispositivo = mDisp

        txtNome = AggiungiCampo(Testi.TestiComuni.Nome, New TextBox)
        chkAttivo = AggiungiCampo(Testi.TestiComuni.Active, New CheckBox)
        cmbProtocollo = AggiungiCampo("Protocollo", Elenco(GetType(ProtocolType), d.ProtocolType))
        txtIndirizzoIEC = AggiungiCampo("Indirizzo IEC", New TextBox)
        txtPasswordLogin = AggiungiCampo("Password", New TextBox)
        txtPasswordW5 = AggiungiCampo("Password W5", New TextBox)
        ' Numero clamps into the range. A stored size of 0 shows as 1 and is written back as 1 by
        ' Salva.
        nudHdlcAddressSize = AggiungiCampo("HDLC: byte dell'indirizzo", Numero(1, 4, d.HdlcAddressSize))
        nudHdlcClient = AggiungiCampo("HDLC: indirizzo client", Numero(0, 127, d.HdlcClientAddress))
        nudHdlcPhysical = AggiungiCampo("HDLC: indirizzo fisico", Numero(0, 16383, d.HdlcPhysicalAddress))
        nudHdlcLogical = AggiungiCampo("HDLC: indirizzo logico", Numero(0, 16383, d.HdlcLogicalAddress))
        cmbReferencing = AggiungiCampo("Riferimento", Elenco(GetType(ReferencingType), d.Referencing))
        cmbAuthentication = AggiungiCampo("Autenticazione", Elenco(GetType(AuthenticationType), d.Authentication))
        txtAuthenticationValue = AggiungiCampo("Password DLMS", New TextBox)
        nudTimeout = AggiungiCampo("Timeout (ms)", Numero(Dispositivo.TimeoutMin, Dispositivo.TimeoutMax, d.Timeout))
        nudWatchTime = AggiungiCampo("Watch time (s)", Numero(Dispositivo.WatchTimeMin, Dispositivo.WatchTimeMax, d.WatchTime))
        ' A negative stored refresh time shows as 0, for the same clamping reason.
        nudRefreshTime = AggiungiCampo("Tempo di aggiornamento", Numero(0, Integer.MaxValue, d.RefreshTime))
        chkModeA = AggiungiCampo("Modo A", New CheckBox)
        txtDescrizione = AggiungiCampo(Testi.TestiComuni.Descrizione, New TextBox)

        ' Both rows are the same control type. Only ctlIec follows the Mode A checkbox, at the
        ' constructor's end and in chkModeA_CheckedChanged.
        ctlIec = AggiungiRiga(New ctlSerialParameters)
        ctlIec.Text = "IEC 62056-21"
        ctlDlms = AggiungiRiga(New ctlSerialParameters)
        ctlDlms.Text = "DLMS"

        ' These buttons open sub-dialogs on the current mDisp without running Salva.
        Dim opzioni As New FlowLayoutPanel With {.AutoSize = True}
        btnOpzioniIEC = New Button With {.Text = "Opzioni IEC...", .AutoSize = True}
        btnConformance = New Button With {.Text = "Conformance DLMS...", .AutoSize = True}
        opzioni.Controls.AddRange(New Control() {btnOpzioniIEC, btnConformance})
        AggiungiRiga(opzioni)

        Dim azioni As New FlowLayoutPanel With {.AutoSize = True}
        btnReadout = New Button With {.Text = "Readout", .AutoSize = True}
        btnReadObjectList = New Button With {.Text = "Leggi object list", .AutoSize = True}
        btnReadSAP = New Button With {.Text = "Leggi SAP", .AutoSize = True}
        btnShowObjectList = New Button With {.Text = "Object list...", .AutoSize = True}
        btnGenericProfile = New Button With {.Text = "Profilo generico...", .AutoSize = True}
        azioni.Controls.AddRange(New Control() {btnReadout, btnReadObjectList, btnReadSAP, btnShowObjectList, btnGenericProfile})
        AggiungiRiga(azioni)

        txtNome.Text = d.Name
        chkAttivo.Checked = d.Attivo
        txtIndirizzoIEC.Text = d.IndirizzoIEC
        txtPasswordLogin.Text = d.PasswordLogin
        txtPasswordW5.Text = d.PasswordW5
        txtAuthenticationValue.Text = d.AuthenticationValue
        txtDescrizione.Text = d.Description
        ' Without stored parameters the control keeps its own choices, and Salva writes nothing
        ' back for that line.
        If d.IecSerialParameters IsNot Nothing Then ctlIec.SerialParameters = d.IecSerialParameters
        If d.DlmsSerialParameters IsNot Nothing Then ctlDlms.SerialParameters = d.DlmsSerialParameters
        ' The Handles clause is live from the earlier assignment of chkModeA, so this raises
        ' CheckedChanged only if the value changes from unchecked. The next line covers the case
        ' where d.ModeA is False and no event fires.
        chkModeA.Checked = d.ModeA
        ctlIec.ModeA = d.ModeA
        ClientSize = New Size(560, 560)
        ' Replaces the base FixedDialog border. With the base table's AutoScroll, enlarging the
        ' window shows more of the long column of rows.
        FormBorderStyle = FormBorderStyle.Sizable
    End Sub

    ''' <summary>A drop-down list of an enum's members, with the current one selected.</summary>
    Private Shared Function Elenco(ByVal tipo As Type, ByVal valore As Object) As ComboBox
        Dim c As New ComboBox
        c.DropDownStyle = ComboBoxStyle.DropDownList
        For Each v As Object In [Enum].GetValues(tipo)
            c.Items.Add(v)
        Next
        ' ToObject turns the stored value into a boxed member of tipo so it equals one of the
        ' boxed items. A value matching no member leaves the combo with no selection.
        c.SelectedItem = [Enum].ToObject(tipo, valore)
        Return c
    End Function

    ''' <summary>The action chosen with one of the action buttons (None: only saved or cancelled).</summary>
    Public ReadOnly Property Azione() As DeviceFormAction
        Get
            Return mAzione
        End Get
    End Property

    ''' <summary>The device added or edited.</summary>
    Friend ReadOnly Property Dispositivo() As Dispositivo
        Get
            Return mDisp
        End Get
    End Property

    ''' <summary>
    ''' Keeps ctlIec's Mode A in step while the user toggles the box, before any save.
    ''' </summary>
    Private Sub chkModeA_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkModeA.CheckedChanged
        ctlIec.ModeA = chkModeA.Checked
    End Sub

    Friend Overrides Function Salva() As Boolean
        Dim nome As String = txtNome.Text.Trim
        ' A blank or all-space name keeps the dialog open.
        If nome.Length = 0 Then
            Avviso(My.Resources.TestiCommon.SelezionaDispositivo)
            Return False
        End If
        Dim conn As Connessione = mConnNode.GetConnection()
        ' An unchanged name of an edited device is kept as it is. Otherwise the device's own entry
        ' in the connection could force a different name. Adding, or renaming to another name,
        ' goes through the unique-name call.
        If mDispNode Is Nothing OrElse nome <> mDisp.Name Then
            nome = frmMain.NomeDispositivoUnico(conn, nome)
        End If

        With mDisp
            .Attivo = chkAttivo.Checked
            ' With no selection, CType of Nothing to an enum gives its zero value.
            .ProtocolType = CType(cmbProtocollo.SelectedItem, ProtocolType)
            .IndirizzoIEC = txtIndirizzoIEC.Text.Trim
            .PasswordLogin = txtPasswordLogin.Text
            .PasswordW5 = txtPasswordW5.Text
            .HdlcAddressSize = CInt(nudHdlcAddressSize.Value)
            .HdlcClientAddress = CInt(nudHdlcClient.Value)
            .HdlcPhysicalAddress = CInt(nudHdlcPhysical.Value)
            .HdlcLogicalAddress = CInt(nudHdlcLogical.Value)
            .Referencing = CType(cmbReferencing.SelectedItem, ReferencingType)
            .Authentication = CType(cmbAuthentication.SelectedItem, AuthenticationType)
            .AuthenticationValue = txtAuthenticationValue.Text
            .Timeout = CInt(nudTimeout.Value)
            .WatchTime = CInt(nudWatchTime.Value)
            .RefreshTime = CInt(nudRefreshTime.Value)
            .ModeA = chkModeA.Checked
            .Description = txtDescrizione.Text
            ' Combos left empty (no language data) keep the stored values.
            If .IecSerialParameters IsNot Nothing AndAlso SerialeCompleto(ctlIec) Then ctlIec.ControlToClass(.IecSerialParameters)
            If .DlmsSerialParameters IsNot Nothing AndAlso SerialeCompleto(ctlDlms) Then ctlDlms.ControlToClass(.DlmsSerialParameters)
            ' The name is assigned last and only when it differs, so the setter never runs for an
            ' unchanged name.
            If .Name <> nome Then .Name = nome
        End With

        Dim main As frmMain = Application2.MainForm
        If mDispNode Is Nothing Then
            ' Adds to the model once. The node is created only when the main form exists and the
            ' connection node belongs to a tree.
            If mNodoSalvato Is Nothing Then
                conn.Dispositivi.Add(mDisp)
                If main IsNot Nothing AndAlso mConnNode.TreeView IsNot Nothing Then mNodoSalvato = main.AggiungiNodoDispositivo(mConnNode, mDisp)
            End If
        Else
            ' The name may have changed just above, so the node's text is refreshed.
            mDispNode.RefreshName()
            mNodoSalvato = mDispNode
        End If
        If main IsNot Nothing Then
            ' The actions act on the tree's selected node.
            If mNodoSalvato IsNot Nothing Then main.TV.SelectedNode = mNodoSalvato
            ' Every successful save refreshes the main grids and calls SetRunning(True).
            main.AggiornaGrids()
            Application2.SetRunning(True)
        End If
        Return True
    End Function

    ''' <summary>True when all four serial combos have a choice, so ControlToClass can read them.</summary>
    Private Shared Function SerialeCompleto(ByVal c As ctlSerialParameters) As Boolean
        ' ControlToClass reads these four combos, so any one without a selection makes this False.
        For Each cb As ComboBox In New ComboBox() {c.cmbBaudrate, c.cmbDataBits, c.cmbStopBits, c.cmbParità}
            If cb.SelectedItem Is Nothing Then Return False
        Next
        Return True
    End Function

    Private Sub btnOpzioniIEC_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOpzioniIEC.Click
        Using f As New frmOpzioniIEC(mDisp)
            f.ShowDialog(Me)
        End Using
    End Sub

    Private Sub btnConformance_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnConformance.Click
        ' A device with no conformance object makes the button do nothing.
        If mDisp.Conformance Is Nothing Then Return
        ' Passes the referencing currently chosen in the combo, even if not yet saved, so the
        ' sub-dialog matches what the user sees.
        Using f As New frmDlmsConformance(CType(cmbReferencing.SelectedItem, ReferencingType), mDisp.Conformance)
            f.ShowDialog(Me)
        End Using
    End Sub

    ''' <summary>Saves, then closes with the action for frmMain to run.</summary>
    Private Sub Esegui(ByVal azione As DeviceFormAction)
        ' A failed save keeps the dialog open with mAzione unchanged. Setting DialogResult on a
        ' modal form closes it, and frmMain then reads Azione.
        If Not Salva() Then Return
        mAzione = azione
        DialogResult = DialogResult.OK
    End Sub

    ''' <summary>
    ''' Each action button maps to one DeviceFormAction through Esegui, so each action runs only
    ''' after a successful save.
    ''' </summary>
    Private Sub btnReadout_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnReadout.Click
        Esegui(DeviceFormAction.ReadOut)
    End Sub
    Private Sub btnReadObjectList_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnReadObjectList.Click
        Esegui(DeviceFormAction.ReadObjectList)
    End Sub
    Private Sub btnReadSAP_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnReadSAP.Click
        Esegui(DeviceFormAction.ReadSAP)
    End Sub
    Private Sub btnShowObjectList_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnShowObjectList.Click
        Esegui(DeviceFormAction.ShowObjectList)
    End Sub
    Private Sub btnGenericProfile_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnGenericProfile.Click
        Esegui(DeviceFormAction.GenericProfile)
    End Sub

End Class
