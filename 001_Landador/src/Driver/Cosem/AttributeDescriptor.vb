' Holds an attribute reference made of a class id, an instance id and an attribute id. It is built
' either from values or by reading a byte list, and Bytes writes the three ids back in that same
' order: class, instance, attribute.
Namespace Driver.Cosem
Public Class AttributeDescriptor
    Private mAttributeId As AttributeId
    Private mClassId As ClassId
    Private mInstanceId As InstanceId

    Public Sub New()
    End Sub

    Public Sub New(ByVal instanceId As OctetString, ByVal classId As CosemIC.ClassID, ByVal attributeId As SByte)
        Me.New()
        mClassId = New ClassId(classId)
        mInstanceId = New InstanceId(instanceId)
        mAttributeId = New AttributeId(attributeId)
    End Sub

    ''' <summary>
    ''' All three constructors read from the same list. ClassId removes the two bytes it reads and
    ''' AttributeId removes one, so the call order decides which bytes each id sees and must match
    ''' the order in Bytes.
    ''' </summary>
    Public Sub New(ByVal bytes As List(Of Byte))
        Me.New()
        mClassId = New ClassId(bytes)
        mInstanceId = New InstanceId(bytes)
        mAttributeId = New AttributeId(bytes)
    End Sub

    Public Property AttributeId() As AttributeId
        Get
            Return mAttributeId
        End Get
        Set(ByVal Value As AttributeId)
            mAttributeId = Value
        End Set
    End Property

    Public Property ClassId() As ClassId
        Get
            Return mClassId
        End Get
        Set(ByVal Value As ClassId)
            mClassId = Value
        End Set
    End Property

    Public Property InstanceId() As InstanceId
        Get
            Return mInstanceId
        End Get
        Set(ByVal Value As InstanceId)
            mInstanceId = Value
        End Set
    End Property

    ''' <summary>
    ''' All three ids must be set first. The parameterless constructor leaves them Nothing, so
    ''' calling Bytes then throws NullReferenceException.
    ''' </summary>
    Public ReadOnly Property Bytes() As List(Of Byte)
        Get
            Dim result As New List(Of Byte)
            With result
                .AddRange(mClassId.Bytes)
                .AddRange(mInstanceId.Bytes)
                .AddRange(mAttributeId.Bytes)
            End With
            Return result
        End Get
    End Property

    ''' <summary>
    ''' Starts with an empty line, then writes one formatted line per id in the same class,
    ''' instance, attribute order.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim sb As New System.Text.StringBuilder
        With sb
            .AppendLine()
            .AppendLine(TextFormatter.ToText(TextFormatter.ToText(StringResolver.ResolveString(-1299210948), mClassId)))
            .AppendLine(TextFormatter.ToText(TextFormatter.ToText(StringResolver.ResolveString(-1299210958), mInstanceId)))
            .AppendLine(TextFormatter.ToText(TextFormatter.ToText(StringResolver.ResolveString(-1299210973), mAttributeId)))
        End With
        Return sb.ToString
    End Function
End Class
End Namespace
