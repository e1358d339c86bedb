''' <summary>
''' Le parti di ObisDS che il designer non ha: lo schema delle tabelle Lookup e Page e le ricerche
''' che usano il driver e le finestre. Le colonne hanno gli stessi nomi (segnaposto) delle altre
''' tabelle del designer: Id, Name e Content.
''' - Lookup: le classi COSEM (Id = numero della classe, Name = nome della classe).
''' - Page: gli attributi delle classi COSEM, una riga per attributo. Id = classe * 1000 +
'''   attributo (la classe 3, attributo 2 è 3002), Name = nome dell'attributo (es. value),
'''   Content = descrizione breve.
''' - Role: i tipi di dato (Id = tag A-XDR, Name = descrizione).
''' I dati stanno in Res.ObisTables, scritti con WriteXml.
''' </summary>
Partial Friend NotInheritable Class ObisDS

    ''' <summary>
    ''' Gli attributi delle classi DLMS/COSEM (la tabella Page), come li chiede ObjectListForm.
    ''' </summary>
    Public ReadOnly Property DLMS() As PageTable
        Get
            Return Me.GetPageTable()
        End Get
    End Property

#Region " Lookup "
    Partial Public NotInheritable Class LookupTable

        Friend Sub InitVars()
            Me.columnId = Me.Columns(StringResolver.ResolveString(-1299215904))
            Me.columnName = Me.Columns(StringResolver.ResolveString(-1299185856))
        End Sub

        Private Sub InitClass()
            Me.columnId = New DataColumn(StringResolver.ResolveString(-1299215904), GetType(Integer), Nothing, MappingType.Element)
            Me.Columns.Add(Me.columnId)
            Me.columnName = New DataColumn(StringResolver.ResolveString(-1299185856), GetType(String), Nothing, MappingType.Element)
            Me.Columns.Add(Me.columnName)
            Me.Constraints.Add(New UniqueConstraint(StringResolver.ResolveString(-1299244890), New DataColumn() {Me.columnId}, True))
            Me.columnId.AllowDBNull = False
            Me.columnId.Unique = True
        End Sub

    End Class
#End Region

#Region " Page "
    Partial Public NotInheritable Class PageTable

        ''' <summary>
        ''' Passo della chiave: Id = classe * PassoClasse + attributo.
        ''' </summary>
        Friend Const PassoClasse As Integer = 1000

        Friend Sub InitVars()
            Me.columnId = Me.Columns(StringResolver.ResolveString(-1299215904))
            Me.columnName = Me.Columns(StringResolver.ResolveString(-1299185856))
            Me.columnContent = Me.Columns(StringResolver.ResolveString(-1299214701))
        End Sub

        Private Sub InitClass()
            Me.columnId = New DataColumn(StringResolver.ResolveString(-1299215904), GetType(Integer), Nothing, MappingType.Element)
            Me.Columns.Add(Me.columnId)
            Me.columnName = New DataColumn(StringResolver.ResolveString(-1299185856), GetType(String), Nothing, MappingType.Element)
            Me.Columns.Add(Me.columnName)
            Me.columnContent = New DataColumn(StringResolver.ResolveString(-1299214701), GetType(String), Nothing, MappingType.Element)
            Me.Columns.Add(Me.columnContent)
            Me.Constraints.Add(New UniqueConstraint(StringResolver.ResolveString(-1299244890), New DataColumn() {Me.columnId}, True))
            Me.columnId.AllowDBNull = False
            Me.columnId.Unique = True
        End Sub

        Friend Function GetIdColumn() As DataColumn
            Return Me.columnId
        End Function

        Friend Function GetNameColumn() As DataColumn
            Return Me.columnName
        End Function

        Friend Function GetContentColumn() As DataColumn
            Return Me.columnContent
        End Function

        ''' <summary>
        ''' L'attributo attributeId della classe classId, o Nothing se non è nei dati.
        ''' </summary>
        Public Function FindByClassAttribute(ByVal classId As Integer, ByVal attributeId As Integer) As PageRow
            If attributeId < 0 OrElse attributeId >= PassoClasse Then Return Nothing
            Return CType(Me.Rows.Find(classId * PassoClasse + attributeId), PageRow)
        End Function

        ''' <summary>
        ''' Come FindByClassAttribute: la riga dell'attributo attributeId della classe classId.
        ''' </summary>
        Public Function GetObisDatasbyID(ByVal classId As Integer, ByVal attributeId As Integer) As PageRow
            Return FindByClassAttribute(classId, attributeId)
        End Function

        ''' <summary>
        ''' L'attributo attributeId della classe classId, con lo stesso nome che mostra
        ''' ObjectListElement.AttributeIDToString: se non è nei dati, una riga nuova, non aggiunta
        ''' alla tabella, che ha per nome il numero dell'attributo.
        ''' </summary>
        Public Function GetAttribute(ByVal classId As Integer, ByVal attributeId As Integer) As PageRow
            Dim riga As PageRow = GetObisDatasbyID(classId, attributeId)
            If riga Is Nothing Then
                riga = CType(Me.NewRow(), PageRow)
                riga(Me.columnName) = attributeId.ToString()
            End If
            Return riga
        End Function

    End Class

    Partial Public NotInheritable Class PageRow

        ''' <summary>
        ''' Nome dell'attributo (es. value); il numero dell'attributo se il nome manca.
        ''' </summary>
        Public ReadOnly Property ObisStr() As String
            Get
                If Me.IsNull(Me.tablePage.GetNameColumn()) Then Return NumeroAttributo().ToString()
                Return CStr(Me(Me.tablePage.GetNameColumn()))
            End Get
        End Property

        ''' <summary>
        ''' Nome dell'attributo, come ObisStr.
        ''' </summary>
        Public ReadOnly Property AttributeName() As String
            Get
                Return ObisStr
            End Get
        End Property

        ''' <summary>
        ''' Descrizione dell'attributo; il nome se la descrizione manca.
        ''' </summary>
        Public Function GetDescription() As String
            If Me.IsNull(Me.tablePage.GetContentColumn()) Then Return ObisStr
            Return CStr(Me(Me.tablePage.GetContentColumn()))
        End Function

        Private Function NumeroAttributo() As Integer
            Return CInt(Me(Me.tablePage.GetIdColumn())) Mod PageTable.PassoClasse
        End Function

    End Class
#End Region

#Region " Role "
    Partial Public NotInheritable Class RoleTable

        ''' <summary>
        ''' Il tipo di dato con il codice indicato. Un codice che non è nei dati dà una riga nuova,
        ''' non aggiunta alla tabella, che ha per descrizione il codice stesso.
        ''' </summary>
        Public Function FindByCode(ByVal code As Integer) As RoleRow
            Dim riga As RoleRow = Me.FindById(code)
            If riga Is Nothing Then
                riga = Me.NewRoleRow()
                riga.Id(code)
                riga.Name(code.ToString())
            End If
            Return riga
        End Function

    End Class

    Partial Public NotInheritable Class RoleRow

        ''' <summary>
        ''' Descrizione del tipo di dato; il codice se la descrizione manca.
        ''' </summary>
        Public Function GetDescription() As String
            If Me.IsNameNull() Then Return Me.Id().ToString()
            Return Me.Name()
        End Function

    End Class
#End Region

End Class
