''' <summary>
''' DataSet delle costanti delle finestre, letto da Res.Constant: le velocità della porta seriale
''' (BaudRate, colonna Valore) e le parità (Parity, colonne Valore = valore di ParityEnum e
''' Descrizione).
''' </summary>
Friend Class ConstDS
    Inherits DataSet

    Private ReadOnly mTableBaudRate As DataTable
    Private ReadOnly mTableParity As DataTable

    Public Sub New()
        DataSetName = "ConstDS"
        mTableBaudRate = New DataTable("BaudRate")
        Dim valore As DataColumn = mTableBaudRate.Columns.Add("Valore", GetType(Integer))
        mTableBaudRate.PrimaryKey = New DataColumn() {valore}
        mTableParity = New DataTable("Parity")
        valore = mTableParity.Columns.Add("Valore", GetType(Integer))
        mTableParity.Columns.Add("Descrizione", GetType(String))
        mTableParity.PrimaryKey = New DataColumn() {valore}
        Tables.Add(mTableBaudRate)
        Tables.Add(mTableParity)
    End Sub

    ''' <summary>
    ''' Velocità della porta seriale, in baud.
    ''' </summary>
    Public ReadOnly Property BaudRate() As DataTable
        Get
            Return mTableBaudRate
        End Get
    End Property

    ''' <summary>
    ''' Parità della porta seriale; Valore è il valore di ParityEnum.
    ''' </summary>
    Public ReadOnly Property Parity() As DataTable
        Get
            Return mTableParity
        End Get
    End Property

End Class
