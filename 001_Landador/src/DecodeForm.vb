' Decodes hex bytes typed or pasted into the input box into readable text. The tokens become
' bytes, optionally go through ParityRemove, are read as ASCII and rendered by ControlCharsToText,
' then the result is shown and copied to the clipboard. The decode button, each edit of the input
' box and a paste all run converti.
Imports Landador.DriverIO.RS232

Partial Friend NotInheritable Class DecodeForm

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CloseButton.Click
        Me.Close()
    End Sub


    Private Sub btnDecode_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DecodeButton.Click
        converti()

    End Sub

    Private Sub converti()
        Try
            Dim s As String = InputTextBox.Text.Trim

            ' Tokens are split on space or hyphen. Empty tokens (a doubled or trailing separator,
            ' an empty box) are dropped.
            Dim arr As String() = s.Split(New Char() {" "c, "-"c}, StringSplitOptions.RemoveEmptyEntries)
            Dim ByteArray(arr.Length - 1) As Byte

            For ix As Integer = 0 To arr.Length - 1
                ' Each token is read as a VB hex literal, so "41 42-0D" gives 65, 66 and 13. A
                ' token that is not hex, or is above FF, makes CByte throw, and the catch shows
                ' the exception text.
                ByteArray(ix) = CByte("&H" & arr(ix))
            Next

            If RemoveParityCheckBox.Checked Then
                ParityRemove(ByteArray)
            End If
            Dim ASCII_Values As String = System.Text.Encoding.ASCII.GetString(ByteArray)

            Dim sX As String = Landador.Driver.Connessione.ControlCharsToText(ASCII_Values)

            OutputTextBox.Text = sX
            With My.Computer.Clipboard
                .Clear()
                ' SetText refuses an empty text: an empty box only clears the clipboard.
                If sX.Length > 0 Then .SetText(sX)
            End With

        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub

    Private Sub txtInput_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles InputTextBox.TextChanged
        converti()
    End Sub

    Private Sub btnIncolla_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PasteButton.Click
        ' Assigning the text raises TextChanged, so a paste is decoded at once.
        InputTextBox.Text = My.Computer.Clipboard.GetText()

    End Sub
End Class
