' Pairs an attribute descriptor with an optional access selector and converts them to and from
' bytes, with a presence flag byte between the two.
Imports System.Text
Imports Landador.Driver.Cosem

Friend NotInheritable Class AttributeAccess

    Public Sub New()

    End Sub

    Public Sub New(ByVal attrDescriptor As AttributeDescriptor, _
                   ByVal accSelector As AccessSelector)
        Me.New()

        Me.field_attribute_descriptor = attrDescriptor
        Me.field_access_selector = accSelector

    End Sub

    Public Sub New(ByVal attrDescriptor As AttributeDescriptor)
        Me.New(attrDescriptor, Nothing)

    End Sub

    ''' <summary>
    ''' Consumes the descriptor first, then one flag byte. Any non-zero flag makes the selector
    ''' constructor read the bytes that follow, while 0 leaves the selector as Nothing.
    ''' </summary>
    Public Sub New(ByVal data As List(Of Byte))

        Me.New()

        Me.field_attribute_descriptor = New AttributeDescriptor(data)

        'access selector present
        Dim access_selector_present As Byte = data(0)
        data.RemoveAt(0)

        If access_selector_present <> 0 Then

            Me.field_access_selector = New AccessSelector(data)

        End If

    End Sub

#Region "Properties"

    Private field_attribute_descriptor As AttributeDescriptor
    Private field_access_selector As AccessSelector

#End Region

#Region "Methods"

    Public Function Descriptor() As AttributeDescriptor
        Return Me.field_attribute_descriptor
    End Function

    Public Sub SetDescriptor(ByVal value As AttributeDescriptor)
        Me.field_attribute_descriptor = value
    End Sub

    Public Function Selector() As AccessSelector
        Return Me.field_access_selector
    End Function

    Public Sub SetSelector(ByVal value As AccessSelector)
        Me.field_access_selector = value
    End Sub

    ''' <summary>
    ''' Writes the descriptor bytes, then either 1 plus the selector bytes or a single 0 when there
    ''' is no selector. Any non-zero flag the constructor accepted is therefore written back as 1.
    ''' The descriptor must be set, or reading its bytes throws.
    ''' </summary>
    Public Function SelectorBytes() As List(Of Byte)

        Dim ris As New List(Of Byte)

        With ris
            .AddRange(field_attribute_descriptor.Bytes)

            'access selector present
            If (field_access_selector IsNot Nothing) Then
                .Add(1)
                .AddRange(field_access_selector.ToByteList())
            Else
                .Add(0)
            End If

        End With

        Return ris

    End Function

    Public Overrides Function ToString() As String

        Dim sb As New StringBuilder
        With sb
            .AppendLine(TextFormatter.ToText(DriverStrings.ProtocolDLMS_AttributeDescriptorClassID, field_attribute_descriptor))
            .AppendLine(TextFormatter.ToText(DriverStrings.ProtocolDLMS_AttributeDescriptorAcces, field_access_selector))

        End With

        Return sb.ToString

    End Function

#End Region

End Class
