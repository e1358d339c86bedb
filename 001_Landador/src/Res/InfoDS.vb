Namespace Res

    ''' <summary>
    ''' DataSet tipizzato delle informazioni di prodotto (CommonRes.Info): le applicazioni
    ''' (chiave AppID) e, per ciascuna, le opzioni di licenza nell'ordine dell'XML.
    ''' </summary>
    Public Class InfoDS
        Inherits DataSet

        ''' <summary>
        ''' GetOptionsRows looks the relation up again by this name in Table.ChildRelations, so the
        ''' two uses must stay the same string.
        ''' </summary>
        Private Const mRelazione As String = "Application_Options"

        Private ReadOnly mTableApplication As ApplicationDataTable
        Private ReadOnly mTableOptions As OptionsDataTable

        ''' <summary>
        ''' Both tables must be in Tables before Relations.Add, because a relation can only join
        ''' columns of tables in the same DataSet.
        ''' </summary>
        Public Sub New()
            DataSetName = "InfoDS"
            mTableApplication = New ApplicationDataTable
            mTableOptions = New OptionsDataTable
            Tables.Add(mTableApplication)
            Tables.Add(mTableOptions)
            ' This form of Relations.Add also creates the constraints, so AppID must be unique in
            ' Application and each Options AppID must match an Application row.
            Relations.Add(mRelazione, mTableApplication.AppIDColumn, mTableOptions.AppIDColumn)
        End Sub

        ''' <summary>
        ''' Only the Application table has a property; an application's options are reached from its
        ''' row through GetOptionsRows.
        ''' </summary>
        Public ReadOnly Property Application() As ApplicationDataTable
            Get
                Return mTableApplication
            End Get
        End Property

#Region " Application "
        Public Class ApplicationDataTable
            Inherits DataTable

            Friend ReadOnly AppIDColumn As DataColumn

            Public Sub New()
                MyBase.New("Application")
                AppIDColumn = Columns.Add("AppID", GetType(Integer))
                AppIDColumn.AllowDBNull = False
                ' The primary key is what lets Rows.Find in FindByAppID work, and it rejects a
                ' second row with the same AppID.
                PrimaryKey = New DataColumn() {AppIDColumn}
            End Sub

            ''' <summary>
            ''' Returns Nothing when no row has the key; with the XML of CommonRes.Info,
            ''' FindByAppID(19) returns its single Application row.
            ''' </summary>
            Public Function FindByAppID(ByVal appID As Integer) As ApplicationRow
                Return CType(Rows.Find(appID), ApplicationRow)
            End Function

            Protected Overrides Function GetRowType() As Type
                Return GetType(ApplicationRow)
            End Function

            ''' <summary>
            ''' Rows built here, and so the rows that loading creates, are ApplicationRow, which the
            ''' casts in FindByAppID depend on.
            ''' </summary>
            Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
                Return New ApplicationRow(builder)
            End Function
        End Class

        Public Class ApplicationRow
            Inherits DataRow

            Friend Sub New(ByVal builder As DataRowBuilder)
                MyBase.New(builder)
            End Sub

            ''' <summary>
            ''' Le opzioni dell'applicazione, nell'ordine in cui sono state lette.
            ''' </summary>
            Public Function GetOptionsRows() As OptionsRow()
                ' The Cast succeeds because OptionsDataTable builds every row as OptionsRow; an
                ' application with no options gives an empty array.
                Return GetChildRows(Table.ChildRelations(mRelazione)).Cast(Of OptionsRow)().ToArray()
            End Function
        End Class
#End Region

#Region " Options "
        Public Class OptionsDataTable
            Inherits DataTable

            Friend ReadOnly AppIDColumn As DataColumn
            Friend ReadOnly NameColumn As DataColumn

            Public Sub New()
                MyBase.New("Options")
                ' Unlike Application.AppID, this column allows nulls, and a row with a null AppID
                ' belongs to no application.
                AppIDColumn = Columns.Add("AppID", GetType(Integer))
                NameColumn = Columns.Add("Name", GetType(String))
            End Sub

            Protected Overrides Function GetRowType() As Type
                Return GetType(OptionsRow)
            End Function

            Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
                Return New OptionsRow(builder)
            End Function
        End Class

        Public Class OptionsRow
            Inherits DataRow

            Friend Sub New(ByVal builder As DataRowBuilder)
                MyBase.New(builder)
            End Sub

            ''' <summary>
            ''' Il nome dell'opzione; se è nullo la lettura genera un'eccezione (vedi IsNameNull).
            ''' </summary>
            Public Property Name() As String
                Get
                    Return CType(Me("Name"), String)
                End Get
                Set(ByVal value As String)
                    Me("Name") = value
                End Set
            End Property

            ''' <summary>
            ''' Call this before reading Name on a row whose name may be missing.
            ''' </summary>
            Public Function IsNameNull() As Boolean
                Return IsNull("Name")
            End Function
        End Class
#End Region

    End Class

End Namespace
