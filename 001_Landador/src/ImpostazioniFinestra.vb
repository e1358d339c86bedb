'''<exclude/>
Public Class ImpostazioniFinestra

#Region "Proprietà"
    ''' <summary>
    ''' Saved window position, size and state, held as plain public fields.
    ''' </summary>
    Public Left As Integer
    Public Top As Integer
    Public Width As Integer
    Public Height As Integer
    Public WindowState As FormWindowState
    Public PosSplitter As Integer

    Private mLogColumnsWidths As New List(Of Integer)
    ''' <summary>
    ''' The property is read-only but the list is not: callers add or change widths in place, and
    ''' the list created with the object is never replaced.
    ''' </summary>
    Public ReadOnly Property LogColumnsWidths() As List(Of Integer)
        Get
            Return mLogColumnsWidths
        End Get
    End Property

    Private mVarColumnsWidths As New List(Of Integer)
    Public ReadOnly Property VarColumnsWidths() As List(Of Integer)
        Get
            Return mVarColumnsWidths
        End Get
    End Property

    ''' <summary>
    ''' Larghezze delle colonne del log del gestore del servizio (parte 002), come LogColumnsWidths.
    ''' </summary>
    Private mLoggerColumnsWidths As New List(Of Integer)
    ''' <summary>
    ''' Same in-place contract as LogColumnsWidths.
    ''' </summary>
    Public ReadOnly Property LoggerColumnsWidths() As List(Of Integer)
        Get
            Return mLoggerColumnsWidths
        End Get
    End Property
#End Region

End Class
