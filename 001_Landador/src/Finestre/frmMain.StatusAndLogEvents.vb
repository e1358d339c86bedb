' Event handlers of the main form: cancelling the status window returns every connection to
' polling and stops the run, while a hidden Ctrl+D sequence in the log output toggles the
' application's exit-with-no-client flag.
Imports Landador.Driver

Namespace Finestre
    Partial Friend Class frmMain
        Inherits System.Windows.Forms.Form

#Region "Gestori evento"
        Private Sub mStatusForm_Cancel(ByVal sender As Object, ByVal e As EventArgs) Handles mStatusForm.Cancel
            For Each oConnection As Connessione In Application2.Project.Connessioni
                oConnection.Task = Connessione.TaskType.Polling
            Next
            msStop.PerformClick()
            mStatusForm.Close()
        End Sub


        Private Sub LogOutput_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles LogOutput.KeyDown
            ' Static keeps the count across calls, and other keys never reset it, so any three
            ' Ctrl+D presses toggle the flag, write the new value to the trace log and restart the
            ' count.
            Static _ctrlPressCount As Int32 = 0
            If e.Control AndAlso e.KeyCode = Keys.D Then
                _ctrlPressCount += 1
                If _ctrlPressCount >= 3 Then
                    _ctrlPressCount = 0
                    Application2.SetExitWithNoClient(Not Application2.ExitWithNoClient)
                    Application2.Log.WriteTrace(My.Resources.TestiCommon.TestoPiePaginaPausa & Application2.ExitWithNoClient.ToString)
                End If
            End If
        End Sub
#End Region

    End Class
End Namespace
