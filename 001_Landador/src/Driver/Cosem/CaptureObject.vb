' Represents one capture-object entry: class id, logical name, attribute index and data index. It
' is read from and written as a four-element structure of typed Data elements. Decoding checks the
' element count and then each element's type in order, and throws PduException naming the
' unexpected type. CreateSE builds a new structure on every Bytes, GetValue or ToString call.
' Setting LogicalName also looks up a description through Application2.ObisConfig.
Namespace Driver.Cosem
Public Class CaptureObject
    Inherits SubPDU
    Private mClassID As UShort
    ''' <summary>
    ''' Starts as an empty OctetString, but Description stays Nothing until LogicalName is assigned
    ''' through its property.
    ''' </summary>
    Private mLogicalName As New OctetString
    Private mAttributeIndex As SByte
    Private mDataIndex As UShort
    Private mDescription As String

#Region "Property e Costruttori"
    Public Sub New()
        MyBase.New(SubPduType.CaptureObject)
    End Sub

    Public Sub New(ByVal bytes As List(Of Byte))
        Me.New()
        Dim se As New SequenceStructure(bytes)
        With se
            ' Exactly four elements are accepted; any other count throws, and the message includes
            ' the actual count.
            If .Elements.Count = 4 Then
                'class-id
                If .Elements(0).Type = Data.DataType.TypeUnsigned16 Then
                    ' The type check just above guards this DirectCast, which needs GetValue to
                    ' return a boxed UShort.
                    mClassID = DirectCast(.Elements(0).Value.GetValue, UShort)
                Else
                    Throw New PduException(StringResolver.ResolveString(-1299210532) & .Elements(0).Type.ToString)
                End If

                'logical-name
                If .Elements(1).Type = Data.DataType.OctetString Then
                    ' Through LogicalName, so a decoded entry gets its Description too.
                    LogicalName = CType(.Elements(1).Value, OctetString)
                Else
                    Throw New PduException(StringResolver.ResolveString(-1299210708) & .Elements(1).Type.ToString)
                End If

                'attribute-index 
                If .Elements(2).Type = Data.DataType.TypeInteger8 Then
                    ' Attribute-index must be a signed 8-bit element. It is unboxed as SByte to
                    ' match the field.
                    mAttributeIndex = DirectCast(.Elements(2).Value.GetValue, SByte)
                Else
                    Throw New PduException(StringResolver.ResolveString(-1299210628) & .Elements(2).Type.ToString)
                End If

                'data-index
                If .Elements(3).Type = Data.DataType.TypeUnsigned16 Then
                    mDataIndex = DirectCast(.Elements(3).Value.GetValue, UShort)
                Else
                    Throw New PduException(StringResolver.ResolveString(-1299210676) & .Elements(3).Type.ToString)
                End If
            Else
                Throw New PduException(StringResolver.ResolveString(-1299210340) & .Elements.Count)
            End If
        End With
    End Sub

    Public Property ClassID() As UShort
        Get
            Return mClassID
        End Get
        Set(ByVal value As UShort)
            mClassID = value
        End Set
    End Property

    Public Property LogicalName() As OctetString
        Get
            Return mLogicalName
        End Get
        Set(ByVal value As OctetString)
            mLogicalName = value
            ' Each assignment repeats the description lookup, so Description always follows the
            ' current name.
            mDescription = Application2.ObisConfig().ObisCodes.GetObisDescription(mLogicalName)
        End Set
    End Property

    Public Property AttributeIndex() As SByte
        Get
            Return mAttributeIndex
        End Get
        Set(ByVal value As SByte)
            mAttributeIndex = value
        End Set
    End Property

    Public Property DataIndex() As UShort
        Get
            Return mDataIndex
        End Get
        Set(ByVal value As UShort)
            mDataIndex = value
        End Set
    End Property

    Public ReadOnly Property Description() As String
        Get
            Return mDescription
        End Get
    End Property

    Public ReadOnly Property ClassIDToString() As String
        Get
            ' A class id that is not an enum member is shown as its plain number.
            If [Enum].IsDefined(GetType(CosemIC.ClassID), mClassID) Then
                Return CType(mClassID, CosemIC.ClassID).ToString
            End If
            Return mClassID.ToString
        End Get
    End Property

    Public ReadOnly Property AttributeToString() As String
        Get
            ' Looks up a page row by class id and attribute index. If none matches, it falls back
            ' to the index number.
            Dim ace As ObisDS.PageRow = Application2.ObisConfig().ObisDS.GetPageTable().FindByClassAttribute(CInt(mClassID), CInt(mAttributeIndex))
            If ace IsNot Nothing Then
                Return ace.GetDescription()
            End If
            Return mAttributeIndex.ToString
        End Get
    End Property

    <System.Xml.Serialization.XmlIgnore()> _
    Public Overrides ReadOnly Property Bytes() As List(Of Byte)
        Get
            Return CreateSE().Bytes
        End Get
    End Property
#End Region

    Public Overrides Function GetValue() As Object
        ' Returns a newly built structure, so changes made to it do not reach this object's
        ' fields.
        Return CreateSE()
    End Function

    Public Overrides Function ToString() As String
        Return CreateSE().ToString
    End Function

    ''' <summary>
    ''' Builds the elements in the order and with the types the byte-list constructor checks, so the
    ''' structure it returns decodes back into an equal entry.
    ''' </summary>
    Private Function CreateSE() As SequenceStructure
        Dim se As New SequenceStructure

        Dim elem As New Data()
        elem.Type = Data.DataType.TypeUnsigned16
        Dim [short] As New TypeUnsigned16()
        [short].Value = mClassID
        elem.Value = [short]
        se.Elements.Add(elem)

        elem = New Data()
        elem.Type = Data.DataType.OctetString
        elem.Value = mLogicalName
        se.Elements.Add(elem)

        elem = New Data()
        elem.Type = Data.DataType.TypeInteger8
        Dim num8 As New TypeInteger8()
        num8.Value = mAttributeIndex
        elem.Value = num8
        se.Elements.Add(elem)

        elem = New Data()
        elem.Type = Data.DataType.TypeUnsigned16
        [short] = New TypeUnsigned16()
        [short].Value = mDataIndex
        elem.Value = [short]
        se.Elements.Add(elem)

        Return se
    End Function
End Class
End Namespace
