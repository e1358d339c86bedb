Imports Landador.Driver.Cosem

''' <summary>
''' Parameterized-Access of short-name referencing (variable access specification 4): variable
''' name, selector and parameter, e.g. the buffer of a profile read by range.
''' </summary>
Friend NotInheritable Class ParametrisedAccess
    Inherits SubPDU

    ''' <summary>
    ''' Selective access of the profile generic buffer: by range (1) or by entry (2).
    ''' </summary>
    Public Enum SelectorKind As Byte
        Range = 1
        Entry = 2
    End Enum

    Private mVariableName As ObjectName
    Private mSelector As SelectorKind
    Private mParameter As Landador.Driver.Cosem.Data

    Public Sub New()
        MyBase.New(SubPduType.ParametrisedAccess)
    End Sub

    ''' <summary>
    ''' Reads the name (2 bytes), the selector (1 byte) and the parameter as Data.
    ''' </summary>
    Public Sub New(ByVal bytes As List(Of Byte))
        Me.New()
        mVariableName = New ObjectName(bytes)
        If bytes.Count = 0 Then Throw New PduException("Parameterized-Access: selector missing")
        mSelector = CType(bytes(0), SelectorKind)
        bytes.RemoveAt(0)
        mParameter = New Landador.Driver.Cosem.Data(bytes)
    End Sub

    Public Sub SetVariableName(ByVal value As ObjectName)
        mVariableName = value
    End Sub

    Public Sub SetSelector(ByVal value As SelectorKind)
        mSelector = value
    End Sub

    ''' <summary>
    ''' The parameter is written as Data, so a RangeDescriptor goes out as a structure (tag 2).
    ''' </summary>
    Public Sub SetParameter(ByVal value As SubPDU)
        mParameter = New Landador.Driver.Cosem.Data
        mParameter.Value = value
    End Sub

    Public Overrides ReadOnly Property Bytes() As List(Of Byte)
        Get
            If mVariableName Is Nothing OrElse mParameter Is Nothing Then Throw New PduException("Parameterized-Access: name or parameter missing")
            Dim result As New List(Of Byte)
            With result
                .AddRange(mVariableName.Bytes)
                .Add(CByte(mSelector))
                .AddRange(mParameter.Bytes)
            End With
            Return result
        End Get
    End Property

    Public Overrides Function GetValue() As Object
        Return Nothing
    End Function

    Public Overrides Function ToString() As String
        Dim sb As New Text.StringBuilder
        With sb
            .AppendLine(TextFormatter.ToText("variable-name", mVariableName))
            .AppendLine(TextFormatter.ToText("selector", mSelector))
            .Append(TextFormatter.ToText("parameter", mParameter))
        End With
        Return sb.ToString
    End Function
End Class

''' <summary>
''' Read-Data-Block-Access of short-name referencing (variable access specification 6): last
''' block, block number (16 bits) and raw data.
''' </summary>
Friend NotInheritable Class ReadDataBlockAccess
    Inherits SubPDU

    Private mLastBlock As TypeBoolean
    Private mBlockNumber As TypeUnsigned16
    Private mRawData As OctetString

    Public Sub New()
        MyBase.New(SubPduType.ReadDataBlockAccess)
    End Sub

    Public Sub New(ByVal bytes As List(Of Byte))
        Me.New()
        mLastBlock = New TypeBoolean(bytes)
        mBlockNumber = New TypeUnsigned16(bytes)
        mRawData = New OctetString(bytes)
    End Sub

    Public Overrides ReadOnly Property Bytes() As List(Of Byte)
        Get
            Dim result As New List(Of Byte)
            With result
                .AddRange(mLastBlock.Bytes)
                .AddRange(mBlockNumber.Bytes)
                .AddRange(mRawData.Bytes)
            End With
            Return result
        End Get
    End Property

    Public Overrides Function GetValue() As Object
        Return Nothing
    End Function

    Public Overrides Function ToString() As String
        Dim sb As New Text.StringBuilder
        With sb
            .AppendLine(TextFormatter.ToText("last-block", mLastBlock))
            .AppendLine(TextFormatter.ToText("block-number", mBlockNumber))
            .Append(TextFormatter.ToText("raw-data", mRawData))
        End With
        Return sb.ToString
    End Function
End Class
