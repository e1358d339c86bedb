' Models a get-request sub-PDU for a single attribute. It carries the invoke id and priority, the
' attribute descriptor, and then a one-byte flag that says whether an access selector follows.
' Parsing and Bytes use the same order, and the selector field stays Nothing when the flag is 0.
Option Explicit On
Option Strict On

Imports System.Text
Imports Landador.Driver.Cosem

Friend NotInheritable Class GetRequestNormal
    Inherits SubPDU

    Private mInvokeIdAndPriority As InvokeIdAndPriority

    Private mAttributeDescriptor As AttributeDescriptor

    Private mAccessSelection As AccessSelector

    Public Sub New()
        MyBase.New(SubPduType.GetRequestNormal)
    End Sub

    Public Sub New(ByVal b As List(Of Byte))

        Me.New()

        mInvokeIdAndPriority = New InvokeIdAndPriority(b)

        mAttributeDescriptor = New AttributeDescriptor(b)

        ' Any nonzero flag counts as present, so 1 and 255 both cause a selector to be read. Bytes
        ' writes the flag back as 1 or 0, so an input of 255 comes out as 1.
        Dim accessFlag As Byte = b(0)

        b.RemoveAt(0)

        ' When the flag is 0, no further bytes are taken and the rest of the list is left for the
        ' caller.
        If (accessFlag <> 0) Then

            mAccessSelection = New AccessSelector(b)
        End If
    End Sub

    Public Function GetInvokeId() As InvokeIdAndPriority

        Return mInvokeIdAndPriority
    End Function

    Public Sub SetInvokeId(ByVal value As InvokeIdAndPriority)

        mInvokeIdAndPriority = value
    End Sub

    Public Function GetTargetAttribute() As AttributeDescriptor

        Return mAttributeDescriptor
    End Function

    Public Sub SetTargetAttribute(ByVal value As AttributeDescriptor)

        mAttributeDescriptor = value
    End Sub

    Public Function GetSelectiveAccess() As AccessSelector

        Return mAccessSelection
    End Function

    ''' <summary>
    ''' Passing Nothing turns selective access off, and Bytes then writes a single 0 flag byte.
    ''' </summary>
    Public Sub SetSelectiveAccess(ByVal value As AccessSelector)

        mAccessSelection = value
    End Sub

    ''' <summary>
    ''' The invoke id and the descriptor must be non-Nothing when this is read; only the selector
    ''' may be Nothing.
    ''' </summary>
    Public Overrides ReadOnly Property Bytes() As List(Of Byte)
        Get

            Dim result As New List(Of Byte)
            With result

                .AddRange(mInvokeIdAndPriority.Bytes)
                .AddRange(mAttributeDescriptor.Bytes)

                If (mAccessSelection IsNot Nothing) Then

                    .Add(1)
                    .AddRange(mAccessSelection.ToByteList())
                Else
                    .Add(0)
                End If
            End With

            Return result
        End Get
    End Property

    Public Overrides Function ToString() As String

        Dim result As New StringBuilder()
        With result

            .AppendLine(TextFormatter.ToText(StringResolver.ResolveString(-1299212308), Me.mInvokeIdAndPriority))

            .AppendLine(TextFormatter.ToText(StringResolver.ResolveString(-1299210995), Me.mAttributeDescriptor))

            ' This line is produced even when no selector is present and mAccessSelection is
            ' Nothing.
            .AppendLine(TextFormatter.ToText(StringResolver.ResolveString(-1299210889), Me.mAccessSelection))
        End With

        Return result.ToString()
    End Function

    Public Overrides Function GetValue() As Object

        Return Nothing
    End Function
End Class
