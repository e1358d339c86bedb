Imports Landador.Driver.Cosem

''' <summary>
''' result-source-diagnostic of the AARE (tag 0xA3): a choice of acse-service-user (A1) or
''' acse-service-provider (A2), each an INTEGER, e.g. "A3 05 A1 03 02 01 00". The parsing
''' constructor starts at the length byte after A3, and ToBytes writes from there.
''' </summary>
Friend NotInheritable Class ResultSourceDiagnostic

    Private mUser As AcseUserPdu
    Private mProvider As AcseProviderPdu

    ''' <summary>
    ''' acse-service-user null.
    ''' </summary>
    Public Sub New()
        mUser = New AcseUserPdu
    End Sub

    Public Sub New(ByVal data As List(Of Byte))
        Dim length As Integer = TextFormatter.ReadLength(data)
        If data.Count < length OrElse length < 5 Then Throw New PduException("result-source-diagnostic: length " & length.ToString)
        Dim choice As Byte = data(0)
        ' Drops the choice tag, its length and the INTEGER tag; the user or provider reads the
        ' INTEGER length (1) and the value.
        If data(2) <> &H2 Then Throw New PduException("result-source-diagnostic: INTEGER expected, tag " & data(2).ToString)
        data.RemoveRange(0, 3)
        Select Case choice
            Case &HA1
                mUser = New AcseUserPdu(data)
            Case &HA2
                mProvider = New AcseProviderPdu(data)
            Case Else
                Throw New PduException("result-source-diagnostic: choice not recognized " & choice.ToString)
        End Select
    End Sub

    ''' <summary>
    ''' Length, choice tag, its length, INTEGER tag, then "01 reason".
    ''' </summary>
    Public Function ToBytes() As List(Of Byte)
        Dim inner As List(Of Byte)
        Dim choice As Byte
        If mProvider IsNot Nothing Then
            inner = mProvider.Encode()
            choice = &HA2
        Else
            inner = If(mUser, New AcseUserPdu).Encode()
            choice = &HA1
        End If
        Dim result As New List(Of Byte)
        With result
            .Add(CByte(inner.Count + 3))
            .Add(choice)
            .Add(CByte(inner.Count + 1))
            .Add(&H2)
            .AddRange(inner)
        End With
        Return result
    End Function

    Public Overrides Function ToString() As String
        If mProvider IsNot Nothing Then Return TextFormatter.ToText("acse-service-provider", mProvider)
        Return TextFormatter.ToText("acse-service-user", mUser)
    End Function
End Class
