''' <summary>
''' Le tabelle dei dati di lingua che le finestre leggono (vedi il costruttore in Dlms.vb).
''' </summary>
Partial Friend Class ResourceDataLoader

    ''' <summary>
    ''' I tipi di connessione offerti dal driver: Count e Item(i) con TipoConnessione (un
    ''' Driver.TipiConnessione, scritto per nome nei dati) e TipoConnessioneDescrizione.
    ''' </summary>
    Public ReadOnly Property TipoConnessioneManager() As DefinitionDS.TipoConnessioneDataTable
        Get
            Return DefinitionDs.TipoConnessione
        End Get
    End Property

    ''' <summary>
    ''' Velocità della porta seriale (colonna Valore)
    ''' </summary>
    Public ReadOnly Property dt_BaudRate() As DataTable
        Get
            Return CostDs.BaudRate
        End Get
    End Property

    ''' <summary>
    ''' Parità della porta seriale, nell'ordine dei valori di ParityEnum
    ''' </summary>
    Public ReadOnly Property dt_Parity() As DataTable
        Get
            Return CostDs.Parity
        End Get
    End Property

    ''' <summary>
    ''' Riempie la lista con un testo per riga, in ordine crescente della prima colonna (il
    ''' valore). Il testo è la colonna Descrizione se la tabella la ha, altrimenti il valore
    ''' stesso: le velocità diventano così le stringhe "300", "9600", ... e la posizione di una
    ''' parità nella lista è il suo valore.
    ''' </summary>
    Public Shared Sub Bind(ByVal cmb As ComboBox, ByVal table As DataTable)
        cmb.Items.Clear()
        If table Is Nothing OrElse table.Columns.Count = 0 Then Return
        Dim colonnaTesto As DataColumn = table.Columns(0)
        If table.Columns.Contains("Descrizione") Then colonnaTesto = table.Columns("Descrizione")
        Dim vista As New DataView(table, String.Empty, table.Columns(0).ColumnName, DataViewRowState.CurrentRows)
        For Each riga As DataRowView In vista
            cmb.Items.Add(riga(colonnaTesto.ColumnName).ToString())
        Next
    End Sub

End Class
