' Models a get-request sub-PDU for several attributes, made of an invoke id and priority followed
' by an entry collection. Both are parsed in that order from the front of one byte list. Bytes
' writes the invoke id's bytes followed by the collection's serialized form.
Option Explicit On
Option Strict On

Imports System.Text
Imports Landador.Driver.Cosem

Friend NotInheritable Class GetRequestWithList
    Inherits SubPDU

    Private mInvokeIdAndPriority As InvokeIdAndPriority

    Private mAttributeDescriptorList As EntryCollection

    Public Sub New()
        MyBase.New(SubPduType.GetRequestWithList)
    End Sub

    Public Sub New(ByVal b As List(Of Byte))

        Me.New()

        ' The invoke id must be read first; the collection is then built from the bytes that
        ' remain in the same list.
        mInvokeIdAndPriority = New InvokeIdAndPriority(b)

        mAttributeDescriptorList = New EntryCollection(b)
    End Sub


    Public Function GetInvokeId() As InvokeIdAndPriority

        Return mInvokeIdAndPriority
    End Function

    Public Sub SetInvokeId(ByVal value As InvokeIdAndPriority)

        mInvokeIdAndPriority = value
    End Sub


    Public Function GetAttributes() As EntryCollection

        Return mAttributeDescriptorList
    End Function

    ''' <summary>
    ''' Bytes uses the collection's Serialize output unchanged, so whatever the new collection holds
    ''' is what gets encoded.
    ''' </summary>
    Public Sub SetAttributes(ByVal value As EntryCollection)

        mAttributeDescriptorList = value
    End Sub


    ''' <summary>
    ''' Both fields must be non-Nothing before this is read, or this throws NullReferenceException.
    ''' </summary>
    Public Overrides ReadOnly Property Bytes() As List(Of Byte)

        Get

            Dim result As New List(Of Byte)
            With result

                .AddRange(mInvokeIdAndPriority.Bytes)
                .AddRange(mAttributeDescriptorList.Serialize())

            End With

            Return result
        End Get
    End Property

    Public Overrides Function ToString() As String

        Dim result As New StringBuilder()
        With result

            .AppendLine(TextFormatter.ToText(StringResolver.ResolveString(-1299212308), Me.mInvokeIdAndPriority))

            .AppendLine(TextFormatter.ToText(StringResolver.ResolveString(-1299212330), Me.mAttributeDescriptorList))

        End With

        Return result.ToString()
    End Function

    Public Overrides Function GetValue() As Object

        Return Nothing
    End Function
End Class
