<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ObjectListForm
    Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ObjectListForm))
        Me.BtnOK = New System.Windows.Forms.Button()
        Me.LblNome = New System.Windows.Forms.Label()
        Me.BtnHelp = New System.Windows.Forms.Button()
        Me.TipProvider = New System.Windows.Forms.ToolTip(Me.components)
        Me.LblNumeroElementi = New System.Windows.Forms.Label()
        Me.LblName = New System.Windows.Forms.Label()
        Me.GrdObjList = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.BsObjListElement = New System.Windows.Forms.BindingSource(Me.components)
        Me.ChkOnlyManagedObjects = New System.Windows.Forms.CheckBox()
        Me.BtnAdd = New System.Windows.Forms.Button()
        Me.LblNumeroElementiLbl = New System.Windows.Forms.Label()
        Me.BtnAddSelected = New System.Windows.Forms.Button()
        Me.IconImages = New Landador.Controlli.IconImageList()
        CType(Me.GrdObjList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BsObjListElement, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'BtnOK
        '
        resources.ApplyResources(Me.BtnOK, StringResolver.ResolveString(-1299202629))
        Me.BtnOK.Name = StringResolver.ResolveString(-1299202629)
        '
        'LblNome
        '
        resources.ApplyResources(Me.LblNome, StringResolver.ResolveString(-1299202448))
        Me.LblNome.Name = StringResolver.ResolveString(-1299202448)
        '
        'BtnHelp
        '
        resources.ApplyResources(Me.BtnHelp, StringResolver.ResolveString(-1299205526))
        Me.BtnHelp.Name = StringResolver.ResolveString(-1299205526)
        '
        'LblNumeroElementi
        '
        Me.LblNumeroElementi.BackColor = System.Drawing.SystemColors.Window
        Me.LblNumeroElementi.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.LblNumeroElementi, StringResolver.ResolveString(-1299193334))
        Me.LblNumeroElementi.Name = StringResolver.ResolveString(-1299193334)
        '
        'LblName
        '
        Me.LblName.BackColor = System.Drawing.SystemColors.Window
        Me.LblName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.LblName, StringResolver.ResolveString(-1299195025))
        Me.LblName.Name = StringResolver.ResolveString(-1299195025)
        '
        'GrdObjList
        '
        Me.GrdObjList.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.GrdObjList.AllowEditing = False
        Me.GrdObjList.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.Both
        resources.ApplyResources(Me.GrdObjList, StringResolver.ResolveString(-1299193230))
        Me.GrdObjList.AutoGenerateColumns = False
        Me.GrdObjList.AutoResize = False
        Me.GrdObjList.DataSource = Me.BsObjListElement
        Me.GrdObjList.DrawMode = C1.Win.C1FlexGrid.DrawModeEnum.OwnerDraw
        Me.GrdObjList.ExtendLastCol = True
        Me.GrdObjList.FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.Heavy
        Me.GrdObjList.Name = StringResolver.ResolveString(-1299193230)
        Me.GrdObjList.Rows.Count = 1
        Me.GrdObjList.Rows.DefaultSize = 18
        Me.GrdObjList.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.RowRange
        Me.GrdObjList.StyleInfo = resources.GetString(StringResolver.ResolveString(-1299193245))
        '
        'BsObjListElement
        '
        Me.BsObjListElement.AllowNew = False
        Me.BsObjListElement.DataSource = GetType(Landador.Driver.CosemIC.ObjectListElement)
        '
        'ChkOnlyManagedObjects
        '
        resources.ApplyResources(Me.ChkOnlyManagedObjects, StringResolver.ResolveString(-1299193274))
        Me.ChkOnlyManagedObjects.Checked = True
        Me.ChkOnlyManagedObjects.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChkOnlyManagedObjects.Name = StringResolver.ResolveString(-1299193274)
        Me.ChkOnlyManagedObjects.UseVisualStyleBackColor = True
        '
        'BtnAdd
        '
        resources.ApplyResources(Me.BtnAdd, StringResolver.ResolveString(-1299192918))
        Me.BtnAdd.Name = StringResolver.ResolveString(-1299192918)
        '
        'LblNumeroElementiLbl
        '
        resources.ApplyResources(Me.LblNumeroElementiLbl, StringResolver.ResolveString(-1299192929))
        Me.LblNumeroElementiLbl.Name = StringResolver.ResolveString(-1299192929)
        '
        'BtnAddSelected
        '
        resources.ApplyResources(Me.BtnAddSelected, StringResolver.ResolveString(-1299192958))
        Me.BtnAddSelected.Name = StringResolver.ResolveString(-1299192958)
        '
        'ObjectListForm
        '
        Me.AcceptButton = Me.BtnOK
        resources.ApplyResources(Me, StringResolver.ResolveString(-1299202979))
        Me.Controls.Add(Me.BtnAddSelected)
        Me.Controls.Add(Me.LblNumeroElementiLbl)
        Me.Controls.Add(Me.BtnAdd)
        Me.Controls.Add(Me.ChkOnlyManagedObjects)
        Me.Controls.Add(Me.GrdObjList)
        Me.Controls.Add(Me.LblName)
        Me.Controls.Add(Me.LblNumeroElementi)
        Me.Controls.Add(Me.BtnHelp)
        Me.Controls.Add(Me.LblNome)
        Me.Controls.Add(Me.BtnOK)
        Me.KeyPreview = True
        Me.MinimizeBox = False
        Me.Name = StringResolver.ResolveString(-1299192849)
        Me.ShowInTaskbar = False
        Me.Tag = StringResolver.ResolveString(-1299197371)
        CType(Me.GrdObjList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BsObjListElement, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
    End Sub

    Friend WithEvents LblNome As System.Windows.Forms.Label
    Friend WithEvents BtnHelp As System.Windows.Forms.Button
    Friend WithEvents TipProvider As System.Windows.Forms.ToolTip
    Friend WithEvents BtnOK As System.Windows.Forms.Button
    Friend WithEvents LblNumeroElementi As System.Windows.Forms.Label
    Friend WithEvents IconImages As Landador.Controlli.IconImageList
    Friend WithEvents LblName As System.Windows.Forms.Label
    Friend WithEvents GrdObjList As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents BsObjListElement As System.Windows.Forms.BindingSource
    Friend WithEvents ChkOnlyManagedObjects As System.Windows.Forms.CheckBox
    Friend WithEvents LblNumeroElementiLbl As System.Windows.Forms.Label
    Friend WithEvents BtnAddSelected As System.Windows.Forms.Button
    Friend WithEvents BtnAdd As System.Windows.Forms.Button
End Class
