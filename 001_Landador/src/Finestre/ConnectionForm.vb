Imports Landador.Driver

''' <summary>
''' Adds a connection to the project (New()) or edits one (New(node)): name (made unique), active,
''' connection type, remote host and port, serial port, description. The dialog does all the work:
''' project, tree, grids and the "modified" flag.
''' </summary>
Friend Class ConnectionForm
    Inherits DialogoProprieta

    ''' <summary>One entry of the connection-type list.</summary>
    Private NotInheritable Class VoceTipo
        Public ReadOnly Tipo As TipiConnessione
        Public ReadOnly Testo As String
        Public Sub New(ByVal tipo As TipiConnessione, ByVal testo As String)
            Me.Tipo = tipo
            Me.Testo = testo
        End Sub
        Public Overrides Function ToString() As String
            Return Testo
        End Function
    End Class

    Private ReadOnly mNodo As ConnectionTreeNode
    Private mConnessione As Connessione

    Friend ReadOnly chkAttivo As CheckBox
    Friend ReadOnly txtNome As TextBox
    Friend ReadOnly cmbTipo As ComboBox
    Friend ReadOnly txtHost As TextBox
    Friend ReadOnly nudPorta As NumericUpDown
    Friend ReadOnly cmbPortaCOM As ComboBox
    Friend ReadOnly txtDescrizione As TextBox

    ''' <summary>A new connection.</summary>
    Public Sub New()
        Me.New(Nothing)
    End Sub

    ''' <summary>Edits the connection of the node (Nothing: a new connection).</summary>
    Friend Sub New(ByVal nodo As ConnectionTreeNode)
        mNodo = nodo
        Dim conn As Connessione = If(nodo Is Nothing, New Connessione, nodo.GetConnection())
        If nodo Is Nothing Then
            Text = My.Resources.TestiCommon.NuovaConnessione
            conn.Name = If(Application2.Project IsNot Nothing, Application2.Project.GetUniqueConnName("Conn1"), "Conn1")
        Else
            mConnessione = conn
            Text = conn.Name
        End If

        chkAttivo = AggiungiCampo(Testi.TestiComuni.Active, New CheckBox)
        txtNome = AggiungiCampo(Testi.TestiComuni.Nome, New TextBox)
        cmbTipo = AggiungiCampo(My.Resources.TestiCommon.TipoConnessione, New ComboBox)
        txtHost = AggiungiCampo(My.Resources.TestiCommon.HostRemoto, New TextBox)
        nudPorta = AggiungiCampo(My.Resources.TestiCommon.PortaRemota, Numero(0, 65535, conn.PortaRemota))
        cmbPortaCOM = AggiungiCampo(My.Resources.TestiCommon.PortaCOM, New ComboBox)
        txtDescrizione = AggiungiCampo(Testi.TestiComuni.Descrizione, New TextBox)

        cmbTipo.DropDownStyle = ComboBoxStyle.DropDownList
        For Each v As VoceTipo In VociTipo()
            cmbTipo.Items.Add(v)
            If v.Tipo = conn.TipoConnessione Then cmbTipo.SelectedItem = v
        Next
        For Each porta As String In IO.Ports.SerialPort.GetPortNames()
            cmbPortaCOM.Items.Add(porta)
        Next

        chkAttivo.Checked = conn.Attivo
        txtNome.Text = conn.Name
        txtHost.Text = conn.HostRemoto
        cmbPortaCOM.Text = conn.PortaCOM
        txtDescrizione.Text = conn.Description
        ClientSize = New Size(460, 290)
    End Sub

    ''' <summary>The connection types: from the language data, or the enum's names without it.</summary>
    Private Shared Function VociTipo() As List(Of VoceTipo)
        Dim voci As New List(Of VoceTipo)
        If Application2.LanguageSetup IsNot Nothing Then
            Dim tabella As DefinitionDS.TipoConnessioneDataTable = Application2.LanguageSetup.TipoConnessioneManager
            For i As Integer = 0 To tabella.Count - 1
                voci.Add(New VoceTipo(tabella.Item(i).TipoConnessione, tabella.Item(i).TipoConnessioneDescrizione))
            Next
        End If
        If voci.Count = 0 Then
            For Each t As TipiConnessione In [Enum].GetValues(GetType(TipiConnessione))
                voci.Add(New VoceTipo(t, t.ToString))
            Next
        End If
        Return voci
    End Function

    ''' <summary>The connection added or edited (Nothing until saved when adding).</summary>
    Friend ReadOnly Property Connessione() As Connessione
        Get
            Return mConnessione
        End Get
    End Property

    Friend Overrides Function Salva() As Boolean
        Dim nome As String = txtNome.Text.Trim
        If nome.Length = 0 Then
            Avviso(My.Resources.TestiCommon.mnuAddConnection_Click)
            Return False
        End If
        Dim progetto As Project = Application2.Project
        Dim conn As Connessione = If(mNodo Is Nothing, New Connessione, mNodo.GetConnection())
        ' The name must be unique in the project: another connection with it gives a new one.
        If mNodo Is Nothing OrElse nome <> conn.Name Then nome = progetto.GetUniqueConnName(nome)

        conn.Attivo = chkAttivo.Checked
        If cmbTipo.SelectedItem IsNot Nothing Then conn.TipoConnessione = CType(cmbTipo.SelectedItem, VoceTipo).Tipo
        conn.HostRemoto = txtHost.Text.Trim
        conn.PortaRemota = CInt(nudPorta.Value)
        conn.PortaCOM = cmbPortaCOM.Text.Trim
        conn.Description = txtDescrizione.Text
        ' A new name moves the tags of the connection's devices: only on a change.
        If conn.Name <> nome Then conn.Name = nome

        Dim main As Finestre.frmMain = Application2.MainForm
        If mNodo Is Nothing Then
            progetto.Connessioni.Add(conn)
            If main IsNot Nothing Then
                main.TV.SelectedNode = main.AggiungiNodoConnessione(conn)
            End If
        Else
            mNodo.RefreshName()
        End If
        mConnessione = conn
        If main IsNot Nothing Then
            main.AggiornaGrids()
            Application2.SetRunning(True)
        End If
        Return True
    End Function

End Class
