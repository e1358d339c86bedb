''' <summary>
''' DataSet delle definizioni del driver, letto da Res.Definition: i tipi di connessione che il
''' driver offre (nome del membro di Driver.TipiConnessione e descrizione), ciascuno una sola
''' volta. I dati nominano i tipi, non i loro valori numerici.
''' </summary>
Friend Class DefinitionDS
    Inherits DataSet

    Private ReadOnly mTableTipoConnessione As TipoConnessioneDataTable

    Public Sub New()
        DataSetName = "DefinitionDS"
        mTableTipoConnessione = New TipoConnessioneDataTable
        Tables.Add(mTableTipoConnessione)
    End Sub

    Public ReadOnly Property TipoConnessione() As TipoConnessioneDataTable
        Get
            Return mTableTipoConnessione
        End Get
    End Property

#Region " TipoConnessione "
    Public Class TipoConnessioneDataTable
        Inherits DataTable

        Public Sub New()
            MyBase.New("TipoConnessione")
            Dim tipo As DataColumn = Columns.Add("TipoConnessione", GetType(String))
            Columns.Add("TipoConnessioneDescrizione", GetType(String))
            ' La chiave impedisce i doppioni: frmMain li mette in una Hashtable.
            PrimaryKey = New DataColumn() {tipo}
        End Sub

        Public ReadOnly Property Count() As Integer
            Get
                Return Rows.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As TipoConnessioneRow
            Get
                Return CType(Rows(index), TipoConnessioneRow)
            End Get
        End Property

        Protected Overrides Function GetRowType() As Type
            Return GetType(TipoConnessioneRow)
        End Function

        Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
            Return New TipoConnessioneRow(builder)
        End Function
    End Class

    Public Class TipoConnessioneRow
        Inherits DataRow

        Friend Sub New(ByVal builder As DataRowBuilder)
            MyBase.New(builder)
        End Sub

        ''' <summary>
        ''' Il tipo di connessione, dal nome del membro di TipiConnessione scritto nei dati.
        ''' </summary>
        Public ReadOnly Property TipoConnessione() As Driver.TipiConnessione
            Get
                Return CType([Enum].Parse(GetType(Driver.TipiConnessione), CStr(Me("TipoConnessione"))), Driver.TipiConnessione)
            End Get
        End Property

        Public ReadOnly Property TipoConnessioneDescrizione() As String
            Get
                If IsNull("TipoConnessioneDescrizione") Then Return String.Empty
                Return CType(Me("TipoConnessioneDescrizione"), String)
            End Get
        End Property
    End Class
#End Region

End Class
