' Holds the five Set-Request body classes and the selective-access descriptor that two of them
' share. Each body constructor reads its fields from the front of one shared byte list in wire
' order, starting with the invoke-id-and-priority. Its Bytes property writes them back in the same
' order. The normal and first-data-block requests read an optional access selection: a flag byte,
' then an AccessSelector only when the flag is nonzero. The list variants read an attribute list
' with EntryCollection and write it with Serialize, while the block variants carry a
' DataBlockSubPdu.
Imports Landador.Driver.Cosem

''' <summary>Selective access of a set request.</summary>
''' <remarks>
''' access selector followed by its access data
''' </remarks>
Friend NotInheritable Class AccessSelector
#Region "Setup"

    ''' <summary>
    ''' One-byte selector, read before its access data and written before it again by ToByteList.
    ''' </summary>
    Private _selector As TypeUnsigned8
    ''' <summary>
    ''' Selection data parsed as a generic Data value straight after the selector.
    ''' </summary>
    Private _data As Landador.Driver.Cosem.Data

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Reads the selector, then the selection data, from the shared list. The presence flag in
    ''' front of them has already been consumed by the owning request.
    ''' </summary>
    Public Sub New(ByVal bytes As List(Of Byte))
        Me.New()

        Me._selector = New TypeUnsigned8(bytes)
        Me._data = New Landador.Driver.Cosem.Data(bytes)
    End Sub

#End Region

#Region "Properties"

    Public Function GetSelector() As TypeUnsigned8
        Return Me._selector
    End Function

    Public Sub SetSelector(ByVal element As TypeUnsigned8)
        Me._selector = element
    End Sub

    Public Function GetSelectedData() As Landador.Driver.Cosem.Data
        Return Me._data
    End Function

    Public Sub SetSelectedData(ByVal value As Landador.Driver.Cosem.Data)
        Me._data = value
    End Sub

    ''' <summary>
    ''' Writes the selector, then the data, mirroring the constructor. This class is not a SubPDU
    ''' and has no Bytes property, so the request bodies call this method after writing the presence
    ''' flag themselves.
    ''' </summary>
    Public Function ToByteList() As List(Of Byte)
        Dim bytes As New List(Of Byte)()
        With bytes
            .AddRange(Me._selector.Bytes)
            .AddRange(Me._data.Bytes)
        End With

        Return bytes
    End Function

#End Region

#Region "Methods"

    ''' <summary>
    ''' Both parts must be set, since this builds text from the selector and the data directly.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim strBuilder As New System.Text.StringBuilder()
        With strBuilder
            .AppendLine(TextFormatter.ToText("SetRequestElement: ", _selector))
            .AppendLine(TextFormatter.ToText("Data: ", _data))
        End With

        Return strBuilder.ToString()
    End Function

#End Region

End Class


''' <summary>Set request, normal.</summary>
Friend NotInheritable Class NormalSetRequest
    Inherits SubPDU
#Region "Setup"

    Private _invokeIdAndPriority As InvokeIdAndPriority
    Private _attributeDescriptor As AttributeDescriptor
    ''' <summary>
    ''' Nothing when the request has no selective access. Bytes derives the presence flag from
    ''' whether this is set, so clearing it removes the selector from the output.
    ''' </summary>
    Private _accessSelector As AccessSelector
    ''' <summary>
    ''' The value to be written, encoded as a generic Data element after the access selection.
    ''' </summary>
    Private _value As Landador.Driver.Cosem.Data


    Public Sub New()
        MyBase.New(SubPduType.SetRequestNormal)
    End Sub


    ''' <summary>
    ''' Reads the invoke id, the attribute descriptor, the access-selection flag with its optional
    ''' selector, and then the value data, in that order from the shared list.
    ''' </summary>
    Public Sub New(ByVal bytes As List(Of Byte))
        Me.New()

        Me._invokeIdAndPriority = New InvokeIdAndPriority(bytes)
        Me._attributeDescriptor = New AttributeDescriptor(bytes)

        ' get the access selection optional
        Dim accessType As Byte = bytes(0)

        ' The flag is removed whether or not a selector follows. The value data is therefore read
        ' from the byte after the flag, or from the byte after the selector.
        bytes.RemoveAt(0)

        ' Any nonzero flag counts as present. For example, a flag of 2 is parsed as present and
        ' written back as 1 by Bytes, so a round trip normalises the flag.
        If accessType <> 0 Then
            Me._accessSelector = New AccessSelector(bytes)
        End If

        ' data
        Me._value = New Landador.Driver.Cosem.Data(bytes)
    End Sub

#End Region

#Region "Properties"

    Public Function GetInvokeIdAndPriority() As InvokeIdAndPriority
        Return Me._invokeIdAndPriority
    End Function

    Public Sub SetInvokeIdAndPriority(ByVal value As InvokeIdAndPriority)
        Me._invokeIdAndPriority = value
    End Sub

    Public Function GetAttributeDescriptor() As AttributeDescriptor
        Return Me._attributeDescriptor
    End Function

    Public Sub SetAttributeDescriptor(ByVal value As AttributeDescriptor)
        Me._attributeDescriptor = value
    End Sub

    Public Function GetAccessSelector() As AccessSelector
        Return Me._accessSelector
    End Function

    Public Sub SetAccessSelector(ByVal value As AccessSelector)
        Me._accessSelector = value
    End Sub

    Public Function GetData() As Landador.Driver.Cosem.Data
        Return Me._value
    End Function

    Public Sub SetData(ByVal value As Landador.Driver.Cosem.Data)
        Me._value = value
    End Sub

    Public Overrides ReadOnly Property Bytes() As List(Of Byte)
        Get
            Dim byteList As New List(Of Byte)()
            With byteList
                .AddRange(Me._invokeIdAndPriority.Bytes)
                .AddRange(Me._attributeDescriptor.Bytes)
                ' The flag is derived rather than stored: 1 followed by the selector bytes, or 0
                ' alone.
                If Not (Me._accessSelector Is Nothing) Then
                    .Add(CType(1, Byte))
                    .AddRange(Me._accessSelector.ToByteList())
                Else
                    .Add(CType(0, Byte))
                End If

                ' The value data always comes last, after the flag or the selector.
                .AddRange(Me._value.Bytes)
            End With

            Return byteList
        End Get
    End Property

#End Region

#Region "Methods"

    Public Overrides Function ToString() As String
        Dim strBuilder As New System.Text.StringBuilder()
        With strBuilder
            .AppendLine(TextFormatter.ToText("InvokeIdAndPriority: ", _invokeIdAndPriority))
            .AppendLine(TextFormatter.ToText("AttributeDescriptor: ", _attributeDescriptor))
            ' This line is written even when no selector was parsed, in which case _accessSelector
            ' is Nothing.
            .AppendLine(TextFormatter.ToText("SequenceOfGetRequestElement: ", _accessSelector))
            .AppendLine(TextFormatter.ToText("SequenceOfSetRequestValue: ", _value))
        End With

        Return strBuilder.ToString()
    End Function

    ''' <summary>
    ''' Returns Nothing; the value data is reached through GetData instead.
    ''' </summary>
    Public Overloads Overrides Function GetValue() As Object
        Return Nothing
    End Function

#End Region

End Class

''' <summary>Set request, normal with list.</summary>
Friend NotInheritable Class NormalWithListSetRequest
    Inherits SubPDU
#Region "Setup"

    Private _invokeIdAndPriority As InvokeIdAndPriority
    ''' <summary>
    ''' Attribute descriptors to be set, paired with the values in _listOfDataAccess that follow
    ''' them on the wire.
    ''' </summary>
    Private _listOfCosemAttributeDescriptor As EntryCollection
    Private _listOfDataAccess As DataCollection


    Public Sub New()
        MyBase.New(SubPduType.SetRequestNormalWithList)
    End Sub

    ''' <summary>
    ''' Reads the invoke id, then the attribute-descriptor list, then the value list. The value list
    ''' parser starts where the attribute list ended, so the order cannot change.
    ''' </summary>
    Public Sub New(ByVal bytes As List(Of Byte))
        Me.New()

        Me._invokeIdAndPriority = New InvokeIdAndPriority(bytes)
        Me._listOfCosemAttributeDescriptor = New EntryCollection(bytes)
        Me._listOfDataAccess = New DataCollection(bytes)
    End Sub

#End Region

#Region "Properties"

    Public Function GetInvokeIdAndPriority() As InvokeIdAndPriority
        Return Me._invokeIdAndPriority
    End Function

    Public Sub SetInvokeIdAndPriority(value As InvokeIdAndPriority)
        Me._invokeIdAndPriority = value
    End Sub

    Public Function GetAttributeList() As EntryCollection
        Return Me._listOfCosemAttributeDescriptor
    End Function

    Public Sub SetAttributeList(value As EntryCollection)
        Me._listOfCosemAttributeDescriptor = value
    End Sub

    Public Function GetDataList() As DataCollection
        Return Me._listOfDataAccess
    End Function

    Public Sub SetDataList(value As DataCollection)
        Me._listOfDataAccess = value
    End Sub

    ''' <summary>
    ''' Writes the same three parts in parse order, using Serialize for both collections.
    ''' </summary>
    Public Overrides ReadOnly Property Bytes() As List(Of Byte)
        Get
            Dim byteList = New List(Of Byte)()
            With byteList
                .AddRange(Me._invokeIdAndPriority.Bytes)
                .AddRange(Me._listOfCosemAttributeDescriptor.Serialize())
                .AddRange(Me._listOfDataAccess.Serialize())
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
            .AppendLine(TextFormatter.ToText("ListOfCosemAttributeDescriptor: ", Me._listOfCosemAttributeDescriptor))
            .AppendLine(TextFormatter.ToText("ListOfDataAccess: ", Me._listOfDataAccess))
        End With
        Return strBuilder.ToString()
    End Function

    Public Overloads Overrides Function GetValue() As Object
        Return Nothing
    End Function

#End Region

End Class

''' <summary>Set request with a data block.</summary>
Friend NotInheritable Class WithDataBlockSetRequest
    Inherits SubPDU
#Region "Setup"

    Private _invokeIdAndPriority As InvokeIdAndPriority
    ''' <summary>
    ''' The block of data carried by this request, parsed and written by DataBlockSubPdu itself.
    ''' </summary>
    Private _dataBlock As DataBlockSubPdu

    Public Sub New()
        MyBase.New(SubPduType.SetRequestWithDataBlock)
    End Sub

    ''' <summary>
    ''' Reads only the invoke id and the data block. This variant has no attribute descriptor and no
    ''' access flag.
    ''' </summary>
    Public Sub New(ByVal bytes As List(Of Byte))
        Me.New()

        Me._invokeIdAndPriority = New InvokeIdAndPriority(bytes)
        Me._dataBlock = New DataBlockSubPdu(bytes)
    End Sub

#End Region

#Region "Properties"

    Public Function GetInvokeIdAndPriority() As InvokeIdAndPriority
        Return Me._invokeIdAndPriority
    End Function

    Public Sub SetInvokeIdAndPriority(ByVal value As InvokeIdAndPriority)
        Me._invokeIdAndPriority = value
    End Sub

    Public Function GetDataBlock() As DataBlockSubPdu
        Return Me._dataBlock
    End Function

    Public Sub SetDataBlock(ByVal dataBlock As DataBlockSubPdu)
        Me._dataBlock = dataBlock
    End Sub

    ''' <summary>
    ''' Writes the invoke id followed by the data block bytes.
    ''' </summary>
    Public Overrides ReadOnly Property Bytes() As List(Of Byte)
        Get
            Dim byteList As New List(Of Byte)()
            With byteList
                .AddRange(Me._invokeIdAndPriority.Bytes)
                .AddRange(Me._dataBlock.Bytes)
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
            .AppendLine(TextFormatter.ToText("DataBlock: ", Me._dataBlock))
        End With

        Return strBuilder.ToString()
    End Function

    Public Overloads Overrides Function GetValue() As Object
        Return Nothing
    End Function

#End Region

End Class

''' <summary>Set request with the first data block.</summary>
Friend NotInheritable Class WithFirstDataBlockSetRequest
    Inherits SubPDU
#Region "Setup"

    Private _invokeIdAndPriority As InvokeIdAndPriority
    Private _attributeDescriptor As AttributeDescriptor
    ''' <summary>
    ''' Nothing when no selective access was given. As in the normal request, it decides the flag
    ''' byte on output.
    ''' </summary>
    Private _accessSelector As AccessSelector
    Private _dataBlock As DataBlockSubPdu

    Public Sub New()
        MyBase.New(SubPduType.SetRequestWithFirstDataBlock)
    End Sub

    ''' <summary>
    ''' Same layout as the normal request up to the access selection, followed by a data block in
    ''' place of the value data.
    ''' </summary>
    Public Sub New(ByVal bytes As List(Of Byte))
        Me.New()

        Me._invokeIdAndPriority = New InvokeIdAndPriority(bytes)
        Me._attributeDescriptor = New AttributeDescriptor(bytes)

        ' get the access selection optional
        Dim accessType As Byte = bytes(0)

        ' Removed in both branches, so the data block is read from the byte after the flag or
        ' after the selector.
        bytes.RemoveAt(0)

        ' A nonzero flag means a selector follows. Bytes writes the flag back as 1 or 0 from
        ' whether _accessSelector is set.
        If accessType <> 0 Then
            Me._accessSelector = New AccessSelector(bytes)
        End If

        Me._dataBlock = New DataBlockSubPdu(bytes)
    End Sub

#End Region

#Region "Properties"

    Public Function GetInvokeIdAndPriority() As InvokeIdAndPriority
        Return Me._invokeIdAndPriority
    End Function

    Public Sub SetInvokeIdAndPriority(ByVal value As InvokeIdAndPriority)
        Me._invokeIdAndPriority = value
    End Sub

    Public Function GetAttributeDescriptor() As AttributeDescriptor
        Return Me._attributeDescriptor
    End Function

    Public Sub SetAttributeDescriptor(ByVal value As AttributeDescriptor)
        Me._attributeDescriptor = value
    End Sub

    Public Function GetAccessSelector() As AccessSelector
        Return Me._accessSelector
    End Function

    Public Sub SetAccessSelector(ByVal value As AccessSelector)
        Me._accessSelector = value
    End Sub

    Public Function GetDataBlock() As DataBlockSubPdu
        Return Me._dataBlock
    End Function

    Public Sub SetDataBlock(ByVal dataBlock As DataBlockSubPdu)
        Me._dataBlock = dataBlock
    End Sub

    Public Overrides ReadOnly Property Bytes() As List(Of Byte)
        Get
            Dim byteList As New List(Of Byte)()
            With byteList
                .AddRange(Me._invokeIdAndPriority.Bytes)
                .AddRange(Me._attributeDescriptor.Bytes)
                ' Emits 1 plus the selector bytes, or a lone 0, so the parser above reads the same
                ' layout back.
                If Not (Me._accessSelector Is Nothing) Then
                    .Add(CType(1, Byte))
                    .AddRange(Me._accessSelector.ToByteList())
                Else
                    .Add(CType(0, Byte))
                End If

                .AddRange(Me._dataBlock.Bytes)
            End With

            Return byteList
        End Get
    End Property

#End Region

#Region "Methods"

    Public Overrides Function ToString() As String
        Dim strBuilder As New System.Text.StringBuilder()
        With strBuilder
            .AppendLine(TextFormatter.ToText("InvokeIdAndPriority: ", _invokeIdAndPriority))
            .AppendLine(TextFormatter.ToText("AttributeDescriptor: ", _attributeDescriptor))
            .AppendLine(TextFormatter.ToText("SequenceOfGetRequestElement: ", _accessSelector))
            .AppendLine(TextFormatter.ToText("DataBlock: ", _dataBlock))
        End With

        Return strBuilder.ToString()
    End Function

    Public Overloads Overrides Function GetValue() As Object
        Return Nothing
    End Function

#End Region

End Class

''' <summary>Set request with list and the first data block.</summary>
Friend NotInheritable Class WithListAndFirstDataBlockSetRequest
    Inherits SubPDU
#Region "Setup"

    Private _invokeIdAndPriority As InvokeIdAndPriority
    ''' <summary>
    ''' Declared before the attribute list, but on the wire the attribute list comes first. The
    ''' constructor and Bytes follow the wire order.
    ''' </summary>
    Private _dataBlock As DataBlockSubPdu
    Private _listOfCosemAttributeDescriptor As EntryCollection

    Public Sub New()
        MyBase.New(SubPduType.SetRequestWithListAndWithFirstDatablock)
    End Sub

    ''' <summary>
    ''' Reads the invoke id, then the attribute list, then the data block. The block parser starts
    ''' where the attribute list ended.
    ''' </summary>
    Public Sub New(ByVal bytes As List(Of Byte))
        Me.New()

        Me._invokeIdAndPriority = New InvokeIdAndPriority(bytes)
        Me._listOfCosemAttributeDescriptor = New EntryCollection(bytes)
        Me._dataBlock = New DataBlockSubPdu(bytes)
    End Sub

#End Region

#Region "Properties"

    Public Function GetInvokeIdAndPriority() As InvokeIdAndPriority
        Return Me._invokeIdAndPriority
    End Function

    Public Sub SetInvokeIdAndPriority(ByVal value As InvokeIdAndPriority)
        Me._invokeIdAndPriority = value
    End Sub

    Public Function GetAttributeList() As EntryCollection
        Return Me._listOfCosemAttributeDescriptor
    End Function

    Public Sub SetAttributeList(ByVal value As EntryCollection)
        Me._listOfCosemAttributeDescriptor = value
    End Sub

    Public Function GetDataBlock() As DataBlockSubPdu
        Return Me._dataBlock
    End Function

    Public Sub SetDataBlock(ByVal dataBlock As DataBlockSubPdu)
        Me._dataBlock = dataBlock
    End Sub

    ''' <summary>
    ''' Writes in parse order. The attribute list uses Serialize while the block uses its Bytes
    ''' property.
    ''' </summary>
    Public Overrides ReadOnly Property Bytes() As List(Of Byte)
        Get
            Dim byteList As New List(Of Byte)()
            With byteList
                .AddRange(Me._invokeIdAndPriority.Bytes)
                .AddRange(Me._listOfCosemAttributeDescriptor.Serialize())
                .AddRange(Me._dataBlock.Bytes)
            End With

            Return byteList
        End Get
    End Property

#End Region

#Region "Methods"

    Public Overrides Function ToString() As String
        Dim strBuilder As New System.Text.StringBuilder()
        With strBuilder
            .AppendLine(TextFormatter.ToText("InvokeIdAndPriority: ", _invokeIdAndPriority))
            .AppendLine(TextFormatter.ToText("ListOfCosemAttributeDescriptor: ", _listOfCosemAttributeDescriptor))
            .AppendLine(TextFormatter.ToText("DataBlock: ", _dataBlock))
        End With

        Return strBuilder.ToString()
    End Function

    Public Overloads Overrides Function GetValue() As Object
        Return Nothing
    End Function

#End Region

End Class
