' Window that turns hex text into decoded protocol text. The decode handler parses the text into
' bytes, then either decodes them whole as a COSEM PDU or reads them as a frame and interprets the
' frame's information field. Any exception is shown in a message box. The paste button fills the
' input from the clipboard and runs the same handler, and the copy button puts the output on the
' clipboard.
Friend NotInheritable Partial Class DecoderForm

    Public Sub New()
        InitializeComponent()

    End Sub
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub btnDecode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDecode.Click
        Try
            Dim normalized As String = String.Empty

            Dim input As String = txtInput.Text.Trim

            ' Tokens are split on single spaces or dashes, so 01-a0 ff gives bytes 1, 160 and 255
            ' and is rewritten as 01 a0 ff; two separators in a row make an empty token, and a
            ' token that is empty, not hex or above FF makes the conversion throw into the Catch.
            Dim parts As String() = input.Split(New Char() {" "c, "-"c})

            Dim data(parts.Length - 1) As Byte
            For index As Integer = 0 To parts.Length - 1
                normalized &= parts(index).Trim & " "
                data(index) = CType("&H" + parts(index).Trim, Byte)
            Next
            ' Drops the trailing space; the loop always runs at least once, so the string is never
            ' empty here.
            normalized = normalized.Substring(0, normalized.Length - 1)
            If txtInput.Text <> normalized Then txtInput.Text = normalized

            If chkOnlyCosem.Checked Then
                Dim bytes As New List(Of Byte)
                bytes.AddRange(data)
                ' The whole byte list goes to the COSEM decoder, with no frame around it.
                Dim cosem As Pdu = Pdu.Decode(bytes)

                Dim result As String = "解析:" & vbCr & vbLf
                If cosem Is Nothing Then
                    result &= "空白"
                Else
                    result &= cosem.ToString
                End If

                txtOutput.Text = result
            Else
                ' Otherwise the bytes are read as a frame, and the frame text is shown before its
                ' information field is examined.
                Dim pdu As New DecodedPdu(data)
                Dim result As String = "解析:" & vbCr & vbLf & pdu.ToString
                txtOutput.Text = result

                ' The checks below index bytes 0 and 1, so an information field shorter than two
                ' bytes throws into the Catch.
                If Not pdu.InformationField Is Nothing Then
                    With pdu
                        ' A payload starting 81 80 holds tagged counters from index 3. The loop
                        ' ends only if ReadParameter moves i forward or an unknown tag appears.
                        If .InformationField()(0) = &H81 AndAlso .InformationField()(1) = &H80 Then
                            Dim i As Integer = 3
                            Do While i < .InformationField.Count
                                Select Case .InformationField()(i)
                                    Case &H5
                                        result &= vbCr & vbLf & "发送帧序列号为:" & TransportLayer.ReadParameter(.InformationField, i)
                                    Case &H6
                                        result &= vbCr & vbLf & "应答帧序列号为:" & TransportLayer.ReadParameter(.InformationField, i)
                                    Case &H7
                                        result &= vbCr & vbLf & "电能表总数=" & TransportLayer.ReadParameter(.InformationField, i)
                                    Case &H8
                                        result &= vbCr & vbLf & "Cosem的数量=" & TransportLayer.ReadParameter(.InformationField, i)
                                    Case Else
                                        result &= vbCr & vbLf & "非法长度"
                                        Exit Do

                                End Select
                            Loop
                        Else

                            ' Strips three leading bytes and decodes the rest as a COSEM PDU. This
                            ' changes pdu.InformationField itself, and fewer than three bytes throws.
                            .InformationField.RemoveRange(0, 3)
                            Dim cosem As Pdu = Global.Landador.Pdu.Decode(pdu.InformationField)
                            result &= vbCr & vbLf & "解析为Cosem:"
                            If cosem Is Nothing Then
                                result &= "空白"
                            Else
                                result &= cosem.ToString
                            End If
                        End If
                        ' Replaces the frame-only output shown earlier with that text plus the
                        ' decoded information field.
                        txtOutput.Text = result
                    End With
                End If

            End If
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub

    Private Sub btnInputCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInputCopy.Click
        txtInput.Text = Clipboard.GetText()
        ' PerformClick runs the decode handler at once, so pasted text is decoded without a second
        ' click.
        btnDecode.PerformClick()
    End Sub

    Private Sub btnOutputCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOutputCopy.Click
        Clipboard.SetText(txtOutput.Text)
    End Sub

    Private Sub btnTest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTest.Click


    End Sub
End Class
