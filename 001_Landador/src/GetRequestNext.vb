' Models a get-request sub-PDU that carries an invoke-id-and-priority value followed by an
' unsigned 32-bit block number. Both parts are read in that order from the front of a shared byte
' list and written back in the same order. ToString shows one labelled line for each part.
Option Explicit On
Option Strict On

Imports System.Text
Imports Landador.Driver.Cosem

Friend NotInheritable Class GetRequestNext
    Inherits SubPDU

    Private mInvokeIdAndPriority As InvokeIdAndPriority

    Private mBlockNumber As TypeUnsigned32

    Public Sub New()
        MyBase.New(SubPduType.GetRequestNext)
    End Sub

    ''' <summary>
    ''' The same list is handed to both parts in wire order, so swapping these two lines would
    ''' misread the bytes.
    ''' </summary>
    Public Sub New(ByVal b As List(Of Byte))

        Me.New()

        mInvokeIdAndPriority = New InvokeIdAndPriority(b)

        mBlockNumber = New TypeUnsigned32(b)
    End Sub


    Public Function GetInvokeId() As InvokeIdAndPriority

        Return mInvokeIdAndPriority
    End Function

    Public Sub SetInvokeId(ByVal value As InvokeIdAndPriority)

        mInvokeIdAndPriority = value
    End Sub


    Public Function GetBlockNumber() As TypeUnsigned32

        Return mBlockNumber
    End Function

    Public Sub SetBlockNumber(ByVal value As TypeUnsigned32)

        mBlockNumber = value
    End Sub


    ''' <summary>
    ''' Both fields must be set, by the parsing constructor or the setters, before this is read; if
    ''' either is Nothing, this throws NullReferenceException.
    ''' </summary>
    Public Overrides ReadOnly Property Bytes() As List(Of Byte)

        Get

            Dim result As New List(Of Byte)
            With result

                .AddRange(mInvokeIdAndPriority.Bytes)
                .AddRange(mBlockNumber.Bytes)
            End With

            Return result
        End Get
    End Property

    ''' <summary>
    ''' Returns Nothing, unlike BlockNumberAccess, which returns its block number.
    ''' </summary>
    Public Overrides Function GetValue() As Object

        Return Nothing
    End Function

    Public Overrides Function ToString() As String

        Dim result As New StringBuilder()
        With result

            .AppendLine(TextFormatter.ToText(StringResolver.ResolveString(-1299212308), Me.mInvokeIdAndPriority))

            .AppendLine(TextFormatter.ToText(StringResolver.ResolveString(-1299213119), Me.mBlockNumber))
        End With

        Return result.ToString()
    End Function
End Class
