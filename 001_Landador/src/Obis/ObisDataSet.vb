Namespace Obis

    ''' <summary>
    ''' DataSet tipizzato dei nomi dei valori dei gruppi OBIS, usato dai segnaposto "{0" ... "{9"
    ''' delle descrizioni: per un valore di A e un indice, la lettera del gruppo (B ... F) e, per
    ''' ogni valore del gruppo, la sua descrizione.
    ''' </summary>
    Public Class ObisDataSet
        Inherits DataSet

        Private ReadOnly mTableObisValue As ObisValueDataTable

        Public Sub New()
            DataSetName = "ObisDataSet"
            mTableObisValue = New ObisValueDataTable
            Tables.Add(mTableObisValue)
        End Sub

        Public ReadOnly Property ObisValue() As ObisValueDataTable
            Get
                Return mTableObisValue
            End Get
        End Property

#Region " ObisValue "
        Public Class ObisValueDataTable
            Inherits TypedTableBase(Of ObisValueRow)

            Public Sub New()
                TableName = "ObisValue"
                Dim group As DataColumn = Columns.Add("Group", GetType(Integer))
                Dim index As DataColumn = Columns.Add("Index", GetType(Integer))
                Dim value As DataColumn = Columns.Add("Value", GetType(Integer))
                Columns.Add("Letter", GetType(String))
                Columns.Add("Description", GetType(String))
                PrimaryKey = New DataColumn() {group, index, value}
            End Sub

            ''' <summary>
            ''' La riga del valore v del gruppo con indice index per il mezzo a, o Nothing.
            ''' </summary>
            Public Function FindByGroupIndexValue(ByVal a As Integer, ByVal index As Integer, ByVal v As Integer) As ObisValueRow
                Return CType(Rows.Find(New Object() {a, index, v}), ObisValueRow)
            End Function

            Protected Overrides Function GetRowType() As Type
                Return GetType(ObisValueRow)
            End Function

            Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
                Return New ObisValueRow(builder)
            End Function
        End Class

        Public Class ObisValueRow
            Inherits DataRow

            Friend Sub New(ByVal builder As DataRowBuilder)
                MyBase.New(builder)
            End Sub

            ''' <summary>
            ''' Valore del gruppo A
            ''' </summary>
            Public ReadOnly Property Group() As Integer
                Get
                    Return CType(Me("Group"), Integer)
                End Get
            End Property

            ''' <summary>
            ''' Indice del segnaposto ("{0" ... "{9")
            ''' </summary>
            Public ReadOnly Property Index() As Integer
                Get
                    Return CType(Me("Index"), Integer)
                End Get
            End Property

            ''' <summary>
            ''' Lettera del gruppo (B ... F) il cui valore sceglie la descrizione
            ''' </summary>
            Public ReadOnly Property Letter() As String
                Get
                    If IsNull("Letter") Then Return String.Empty
                    Return CType(Me("Letter"), String)
                End Get
            End Property

            Public ReadOnly Property Description() As String
                Get
                    If IsNull("Description") Then Return String.Empty
                    Return CType(Me("Description"), String)
                End Get
            End Property
        End Class
#End Region

    End Class

End Namespace
