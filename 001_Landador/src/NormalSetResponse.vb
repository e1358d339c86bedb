Imports Landador.Driver.Cosem

''' <summary>Set response, normal.</summary>
Friend NotInheritable Class NormalSetResponse
    Inherits SubPDU
#Region "Setup"

    Private _invokeIdAndPriority As InvokeIdAndPriority
    Private _result As DataAccessResult

    ''' <summary>
    ''' The parameterless constructor only sets the normal set-response sub-PDU type. Both fields
    ''' stay Nothing until the setters or the parsing constructor assign them.
    ''' </summary>
    Public Sub New()
        MyBase.New(SubPduType.SetResponseNormal)
    End Sub

    ''' <summary>
    ''' Body is invoke id and priority followed by a single access result. Nothing is read after the
    ''' result.
    ''' </summary>
    Public Sub New(ByVal bytes As List(Of Byte))
        ' Chaining to New() sets the sub-PDU type before the fields are read.
        Me.New()

        ' Both fields are built from the same list, and the order of these two calls must match
        ' the order in Bytes.
        Me._invokeIdAndPriority = New InvokeIdAndPriority(bytes)
        Me._result = New DataAccessResult(bytes)
    End Sub

#End Region

#Region "Properties"

    Public Function GetInvokeIdAndPriority() As InvokeIdAndPriority
        Return Me._invokeIdAndPriority
    End Function

    Public Sub SetInvokeIdAndPriority(ByVal value As InvokeIdAndPriority)
        Me._invokeIdAndPriority = value
    End Sub

    Public Function GetResult() As DataAccessResult
        Return Me._result
    End Function

    Public Sub SetResult(ByVal result As DataAccessResult)
        Me._result = result
    End Sub

    ''' <summary>
    ''' Same order as parsed.
    ''' </summary>
    Public Overrides ReadOnly Property Bytes() As List(Of Byte)
        Get
            Dim byteList As New List(Of Byte)()
            With byteList
                ' A Nothing field makes this getter throw a NullReferenceException, so both must
                ' be set first.
                .AddRange(Me._invokeIdAndPriority.Bytes)
                .AddRange(Me._result.Bytes)
            End With

            Return byteList
        End Get
    End Property

#End Region

#Region "Methods"

    Public Overrides Function ToString() As String
        Dim strBuilder As New System.Text.StringBuilder()
        With strBuilder
            .AppendLine(TextFormatter.ToText("InvokeIdAndPriority: ", Me._invokeIdAndPriority))
            ' The result label gets a line of its own. The result's own ToString text is then
            ' formatted on the line below, unlike the invoke id, which shares its label's line.
            .AppendLine("Result: ")
            .AppendLine(TextFormatter.ToText(Me._result.ToString()))
        End With

        Return strBuilder.ToString()
    End Function

    ''' <summary>
    ''' There is no data value to return, only the access result, so this returns Nothing.
    ''' </summary>
    Public Overloads Overrides Function GetValue() As Object
        Return Nothing
    End Function

#End Region

End Class
