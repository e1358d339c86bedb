Imports Landador.Driver

''' <summary>
''' Adds a variable to a device (New(node)) or edits one (New(node, variable)): name (unique in
''' the device), address, data type, active, subscribed, description and scaling.
''' </summary>
Friend Class VariableForm
    Inherits DialogoProprieta

    Private ReadOnly mNodo As DeviceTreeNode
    Private ReadOnly mVariabile As Variabile
    Private mSalvata As Variabile

    Friend ReadOnly txtNome As TextBox
    Friend ReadOnly txtIndirizzo As TextBox
    Friend ReadOnly cmbTipoDati As ComboBox
    Friend ReadOnly chkAttivo As CheckBox
    Friend ReadOnly chkSottoscritta As CheckBox
    Friend ReadOnly txtDescrizione As TextBox
    Friend ReadOnly chkScala As CheckBox
    Friend ReadOnly txtGrezzoMin As TextBox
    Friend ReadOnly txtGrezzoMax As TextBox
    Friend ReadOnly txtScalatoMin As TextBox
    Friend ReadOnly txtScalatoMax As TextBox

    ''' <summary>A new variable of the node's device.</summary>
    Friend Sub New(ByVal nodo As DeviceTreeNode)
        Me.New(nodo, Nothing)
    End Sub

    ''' <summary>Edits a variable of the node's device (Nothing: a new one).</summary>
    Friend Sub New(ByVal nodo As DeviceTreeNode, ByVal v As Variabile)
        ' mNodo supplies the device both here and in Salva; mVariabile stays Nothing for a new
        ' variable, and Salva tests it to choose between editing in place and adding.
        mNodo = nodo
        mVariabile = v
        Dim d As Dispositivo = nodo.GetDevice()
        ' For a new variable, this throwaway instance only supplies the default field values; it
        ' is never added to the device, and Salva builds its own object.
        Dim modello As Variabile = If(v, New Variabile)
        If v Is Nothing Then
            ' The proposed name comes from the device; Salva still refuses it if another variable
            ' of the device already has that name.
            modello.Name = d.GetUniqueVarName("Var1")
            modello.Attivo = True
            Text = My.Resources.TestiCommon.PrimaVariabile
        Else
            Text = v.Name
        End If

        txtNome = AggiungiCampo(Testi.TestiComuni.Nome, New TextBox)
        txtIndirizzo = AggiungiCampo(Testi.TestiComuni.Indirizzo, New TextBox)
        cmbTipoDati = AggiungiCampo(Testi.TestiComuni.TipoDato, New ComboBox)
        chkAttivo = AggiungiCampo(Testi.TestiComuni.Active, New CheckBox)
        chkSottoscritta = AggiungiCampo(My.Resources.TestiCommon.Sottoscritto, New CheckBox)
        txtDescrizione = AggiungiCampo(Testi.TestiComuni.Descrizione, New TextBox)
        chkScala = AggiungiCampo(My.Resources.TestiCommon.Scaled, New CheckBox)
        txtGrezzoMin = AggiungiCampo("Grezzo min", New TextBox)
        txtGrezzoMax = AggiungiCampo("Grezzo max", New TextBox)
        txtScalatoMin = AggiungiCampo("Scalato min", New TextBox)
        txtScalatoMax = AggiungiCampo("Scalato max", New TextBox)

        cmbTipoDati.DropDownStyle = ComboBoxStyle.DropDownList
        ' GetValues returns one entry per enum member, so members sharing a value would appear
        ' twice; the Contains test keeps one item per value, because boxed enums compare by value.
        For Each t As ProtocolDataType In [Enum].GetValues(GetType(ProtocolDataType))
            If Not cmbTipoDati.Items.Contains(t) Then cmbTipoDati.Items.Add(t)
        Next
        ' If TipoDati is not a defined member, no item matches and nothing is selected; Salva then
        ' leaves the type alone.
        cmbTipoDati.SelectedItem = CType(modello.TipoDati, ProtocolDataType)

        txtNome.Text = modello.Name
        ' A DLMS variable's address comes from its object; a new one has none yet.
        txtIndirizzo.Text = If(v Is Nothing, String.Empty, v.Indirizzo)
        chkAttivo.Checked = modello.Attivo
        chkSottoscritta.Checked = modello.Subscribed
        txtDescrizione.Text = modello.Description
        With modello.Scaling
            chkScala.Checked = .Enabled
            ' The bounds are formatted in the current culture so that Salva's parse with the same
            ' culture reads them back, e.g. 0.5 shown as "0,5" under Italian.
            txtGrezzoMin.Text = .RowLow.ToString(Globalization.CultureInfo.CurrentCulture)
            txtGrezzoMax.Text = .RowHigh.ToString(Globalization.CultureInfo.CurrentCulture)
            txtScalatoMin.Text = .ScaledLow.ToString(Globalization.CultureInfo.CurrentCulture)
            txtScalatoMax.Text = .ScaledHigh.ToString(Globalization.CultureInfo.CurrentCulture)
        End With
        ClientSize = New Size(460, 400)
    End Sub

    ''' <summary>The variable added or edited (Nothing until saved).</summary>
    Friend ReadOnly Property Variabile() As Variabile
        Get
            ' Set only when Salva returns True, so a cancelled dialog leaves it Nothing.
            Return mSalvata
        End Get
    End Property

    Friend Overrides Function Salva() As Boolean
        Dim d As Dispositivo = mNodo.GetDevice()
        Dim nome As String = txtNome.Text.Trim
        If nome.Length = 0 Then
            Avviso(My.Resources.TestiCommon.strVarNotDefined)
            Return False
        End If
        ' The name must be unique in the device.
        Dim altra As Variabile = d.GetVariabile(nome)
        ' The edited variable compares by reference, so it may keep its own name, while renaming
        ' it to another variable's name is refused.
        If altra IsNot Nothing AndAlso altra IsNot mVariabile Then
            Avviso(My.Resources.TestiCommon.VariabileEsistenteFormat(nome))
            Return False
        End If
        ' Four slots, indexes 0 to 3, in the same order as testi below.
        Dim valori(3) As Double
        Dim testi() As TextBox = {txtGrezzoMin, txtGrezzoMax, txtScalatoMin, txtScalatoMax}
        For i As Integer = 0 To testi.Length - 1
            ' All four bounds must parse even when scaling is off, so a bad value in a disabled
            ' field still blocks saving.
            If Not Double.TryParse(testi(i).Text, Globalization.NumberStyles.Float, Globalization.CultureInfo.CurrentCulture, valori(i)) Then
                Avviso(My.Resources.TestiCommon.BadScaling)
                Return False
            End If
        Next
        ' Equal low and high in either range give a zero span (e.g. raw 0 to 0), so this is
        ' refused, but only when scaling is on.
        If chkScala.Checked AndAlso (valori(0) = valori(1) OrElse valori(2) = valori(3)) Then
            Avviso(My.Resources.TestiCommon.BadScaling)
            Return False
        End If

        ' An existing variable is changed in place, so the device's list keeps the same instance;
        ' every check that can fail has already run, so a refused save changes nothing.
        Dim v As Variabile = If(mVariabile, New Variabile)
        v.Name = nome
        v.Indirizzo = txtIndirizzo.Text.Trim
        ' Setting the type gives the variable that type's default value: always for a new one,
        ' only on a change for an existing one (its value is kept).
        If cmbTipoDati.SelectedItem IsNot Nothing AndAlso (mVariabile Is Nothing OrElse CInt(cmbTipoDati.SelectedItem) <> v.TipoDati) Then
            v.TipoDati = CInt(cmbTipoDati.SelectedItem)
        End If
        v.Attivo = chkAttivo.Checked
        v.Subscribed = chkSottoscritta.Checked
        ' Unlike name and address, the description is stored untrimmed.
        v.Description = txtDescrizione.Text
        With v.Scaling
            .RowLow = valori(0)
            .RowHigh = valori(1)
            .ScaledLow = valori(2)
            .ScaledHigh = valori(3)
            .Enabled = chkScala.Checked
        End With
        ' Only a new variable is added; an edited one is already in the list.
        If mVariabile Is Nothing Then d.Variabili.Add(v)
        mSalvata = v

        ' Without a main form, the variable is saved but the grids are not refreshed and
        ' SetRunning is not called; SetRunning(True) also marks unsaved changes, so closing asks
        ' to save.
        Dim main As Finestre.frmMain = Application2.MainForm
        If main IsNot Nothing Then
            main.AggiornaGrids()
            Application2.SetRunning(True)
        End If
        Return True
    End Function

End Class
