''' <summary>
''' Tree node that wraps one Connessione, shows its Name as both text and node key, and reacts to
''' its events. A status change sets the image keys to the status text and refreshes bsDispositivo
''' while the node is selected. A property change renames the node and refreshes bsConnessione.
''' PerformAction closes the main form's status form.
''' </summary>
Friend NotInheritable Class ConnectionTreeNode
    Inherits TreeNode

    Private WithEvents mConn As Landador.Driver.Connessione

    Public Sub New(ByVal conn As Landador.Driver.Connessione)
        mConn = conn
        Text = conn.Name
        Me.Name = conn.Name
        ' Routes the Connessione's Target to whatever Application2.MainForm holds when the node is
        ' built.
        mConn.Target = Application2.MainForm
    End Sub

    Public Function GetConnection() As Landador.Driver.Connessione
        Return mConn
    End Function

    Public Sub RefreshName()
        Text = mConn.Name
        Me.Name = mConn.Name
    End Sub

    Private Sub mConn_StatusChanged(ByVal sender As Object, ByVal e As EventArgs) Handles mConn.StatusChanged
        ' The status value's text is the image key, so the tree's ImageList needs an image under
        ' each status name for it to show.
        Dim key As String = mConn.Status.ToString()
        ImageKey = key
        SelectedImageKey = key
        If IsSelected Then
            Application2.MainForm.bsDispositivo.ResetBindings(False)
        End If
    End Sub

    Private Sub mConn_PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Handles mConn.PropertyChanged
        ' A renamed connection shows its new name; the connections grid shows the new values.
        RefreshName()
        If Application2.MainForm IsNot Nothing Then Application2.MainForm.bsConnessione.ResetBindings(False)
    End Sub

    Private Sub mConn_PerformAction(ByVal sender As Object, ByVal e As Landador.Driver.DeviceEventArgs) Handles mConn.PerformAction
        Application2.MainForm.StatusForm.Close()
    End Sub
End Class
