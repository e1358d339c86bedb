''' <summary>
''' Tree node for one Dispositivo that sits under a ConnectionTreeNode and reaches its Connessione
''' through that parent. Device events drive the UI. Changed sets the image keys from the status and
''' refreshes bsDispositivo when this node or its parent is selected. VarChanged hands the node to
''' MainForm.VariablesUpdate. ObjectListReaded shows object-list reading progress as a percentage on
''' the status form.
''' </summary>
Friend NotInheritable Class DeviceTreeNode
    Inherits TreeNode

    Private WithEvents mDisp As Landador.Driver.Dispositivo

    Public Sub New(ByVal disp As Landador.Driver.Dispositivo)
        mDisp = disp
        Text = disp.Name
        Me.Name = disp.Name
        mDisp.Target = Application2.MainForm
    End Sub

    Public Function GetDevice() As Landador.Driver.Dispositivo
        Return mDisp
    End Function

    Public Function GetConnection() As Landador.Driver.Connessione
        Return GetParentConnectionNode().GetConnection()
    End Function

    Public Function GetParentConnectionNode() As ConnectionTreeNode
        ' DirectCast throws InvalidCastException if the parent is another node type; a node not
        ' yet added has a Nothing parent, and GetConnection then fails on it.
        Return DirectCast(Parent, ConnectionTreeNode)
    End Function

    Public Sub RefreshName()
        Text = mDisp.Name
        Me.Name = mDisp.Name
    End Sub

    Private Sub mDisp_Changed(ByVal sender As Object, ByVal e As EventArgs) Handles mDisp.Changed
        Dim key As String = mDisp.Status.ToString()
        ImageKey = key
        SelectedImageKey = key
        ' The device grid lists the connection's devices when the connection or this device is
        ' selected. Parent must not be Nothing here.
        If Parent.IsSelected OrElse IsSelected Then
            Application2.MainForm.bsDispositivo.ResetBindings(False)
        End If
    End Sub

    Private Sub mDisp_VarChanged(ByVal sender As Object, ByVal e As EventArgs) Handles mDisp.VarChanged
        Application2.MainForm.VariablesUpdate(Me)
    End Sub

    Private Sub mDisp_ObjectListReaded(ByVal sender As Object, ByVal count As Integer, ByVal index As Integer) Handles mDisp.ObjectListReaded
        Dim disp As Landador.Driver.Dispositivo = CType(sender, Landador.Driver.Dispositivo)
        With Application2.MainForm.StatusForm
            .Options = Landador.Background.WindowOptions.ShowPercent
            ' Multiplying before the integer division keeps precision: index 3 of count 8 gives
            ' 300 \ 8 = 37, whereas 3 \ 8 * 100 would give 0.
            .Percent = index * 100 \ count
            .Text = My.Resources.TestiDlms.LetturaObjectListFormat(disp.Name, index, count)
        End With
    End Sub
End Class
