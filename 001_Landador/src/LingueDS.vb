''' <summary>
''' DataSet delle lingue dell'interfaccia, letto da Res.Constant2: tabella Lingua con Valore (il
''' valore di Lingue) e Descrizione.
''' </summary>
Friend Class LingueDS
    Inherits DataSet

    Private ReadOnly mTableLingua As DataTable

    Public Sub New()
        DataSetName = "LingueDS"
        mTableLingua = New DataTable("Lingua")
        Dim valore As DataColumn = mTableLingua.Columns.Add("Valore", GetType(Integer))
        mTableLingua.Columns.Add("Descrizione", GetType(String))
        mTableLingua.PrimaryKey = New DataColumn() {valore}
        Tables.Add(mTableLingua)
    End Sub

    Public ReadOnly Property Lingua() As DataTable
        Get
            Return mTableLingua
        End Get
    End Property

End Class
