<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ProfileReadForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ProfileReadForm))
        Me.OkButton = New System.Windows.Forms.Button
        Me.NameLabel = New System.Windows.Forms.Label
        Me.HelpButton = New System.Windows.Forms.Button
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.DeviceNameLabel = New System.Windows.Forms.Label
        Me.GenericProfileGrid = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.GenericProfileSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.ReadButton = New System.Windows.Forms.Button
        Me.ImageList = New Landador.Controlli.IconImageList
        Me.CaptureObjectGrid = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.CaptureObjectSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.CaptureObjectsLabel = New System.Windows.Forms.Label
        Me.ProfileRangeGroup = New System.Windows.Forms.GroupBox
        Me.ToTimePicker = New System.Windows.Forms.DateTimePicker
        Me.FromTimePicker = New System.Windows.Forms.DateTimePicker
        Me.ToDatePicker = New System.Windows.Forms.DateTimePicker
        Me.RangeToLabel = New System.Windows.Forms.Label
        Me.FromDatePicker = New System.Windows.Forms.DateTimePicker
        Me.RangeDaysLabel = New System.Windows.Forms.Label
        Me.RangeDaysInput = New System.Windows.Forms.NumericUpDown
        Me.RangeFromRadio = New System.Windows.Forms.RadioButton
        Me.RangeLastRadio = New System.Windows.Forms.RadioButton
        CType(Me.GenericProfileGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GenericProfileSource, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CaptureObjectGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CaptureObjectSource, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ProfileRangeGroup.SuspendLayout()
        CType(Me.RangeDaysInput, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'OkButton
        '
        resources.ApplyResources(Me.OkButton, "btnOK")
        Me.ImageList.SetImageIndex(Me.OkButton, CType(resources.GetObject("btnOK.ImageIndex"), Integer))
        Me.ImageList.SetImageIndexTSI(Me.OkButton, CType(resources.GetObject("btnOK.ImageIndexTSI"), Integer))
        Me.ImageList.SetImageKey(Me.OkButton, resources.GetString("btnOK.ImageKey"))
        Me.ImageList.SetImageKeyTSI(Me.OkButton, resources.GetString("btnOK.ImageKeyTSI"))
        Me.ImageList.SetImageList(Me.OkButton, CType(resources.GetObject("btnOK.ImageList"), Boolean))
        Me.ImageList.SetLargeImageList(Me.OkButton, CType(resources.GetObject("btnOK.LargeImageList"), Boolean))
        Me.OkButton.Name = "btnOK"
        Me.ImageList.SetSmallImageList(Me.OkButton, CType(resources.GetObject("btnOK.SmallImageList"), Boolean))
        Me.ToolTip.SetToolTip(Me.OkButton, resources.GetString("btnOK.ToolTip"))
        '
        'NameLabel
        '
        resources.ApplyResources(Me.NameLabel, "lblNome")
        Me.ImageList.SetImageIndex(Me.NameLabel, CType(resources.GetObject("lblNome.ImageIndex"), Integer))
        Me.ImageList.SetImageIndexTSI(Me.NameLabel, CType(resources.GetObject("lblNome.ImageIndexTSI"), Integer))
        Me.ImageList.SetImageKey(Me.NameLabel, resources.GetString("lblNome.ImageKey"))
        Me.ImageList.SetImageKeyTSI(Me.NameLabel, resources.GetString("lblNome.ImageKeyTSI"))
        Me.ImageList.SetImageList(Me.NameLabel, CType(resources.GetObject("lblNome.ImageList"), Boolean))
        Me.ImageList.SetLargeImageList(Me.NameLabel, CType(resources.GetObject("lblNome.LargeImageList"), Boolean))
        Me.NameLabel.Name = "lblNome"
        Me.ImageList.SetSmallImageList(Me.NameLabel, CType(resources.GetObject("lblNome.SmallImageList"), Boolean))
        Me.ToolTip.SetToolTip(Me.NameLabel, resources.GetString("lblNome.ToolTip"))
        '
        'HelpButton
        '
        resources.ApplyResources(Me.HelpButton, "btnHelp")
        Me.ImageList.SetImageIndex(Me.HelpButton, CType(resources.GetObject("btnHelp.ImageIndex"), Integer))
        Me.ImageList.SetImageIndexTSI(Me.HelpButton, CType(resources.GetObject("btnHelp.ImageIndexTSI"), Integer))
        Me.ImageList.SetImageKey(Me.HelpButton, resources.GetString("btnHelp.ImageKey"))
        Me.ImageList.SetImageKeyTSI(Me.HelpButton, resources.GetString("btnHelp.ImageKeyTSI"))
        Me.ImageList.SetImageList(Me.HelpButton, CType(resources.GetObject("btnHelp.ImageList"), Boolean))
        Me.ImageList.SetLargeImageList(Me.HelpButton, CType(resources.GetObject("btnHelp.LargeImageList"), Boolean))
        Me.HelpButton.Name = "btnHelp"
        Me.ImageList.SetSmallImageList(Me.HelpButton, CType(resources.GetObject("btnHelp.SmallImageList"), Boolean))
        Me.ToolTip.SetToolTip(Me.HelpButton, resources.GetString("btnHelp.ToolTip"))
        '
        'DeviceNameLabel
        '
        resources.ApplyResources(Me.DeviceNameLabel, "lblName")
        Me.DeviceNameLabel.BackColor = System.Drawing.SystemColors.Window
        Me.DeviceNameLabel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ImageList.SetImageIndex(Me.DeviceNameLabel, CType(resources.GetObject("lblName.ImageIndex"), Integer))
        Me.ImageList.SetImageIndexTSI(Me.DeviceNameLabel, CType(resources.GetObject("lblName.ImageIndexTSI"), Integer))
        Me.ImageList.SetImageKey(Me.DeviceNameLabel, resources.GetString("lblName.ImageKey"))
        Me.ImageList.SetImageKeyTSI(Me.DeviceNameLabel, resources.GetString("lblName.ImageKeyTSI"))
        Me.ImageList.SetImageList(Me.DeviceNameLabel, CType(resources.GetObject("lblName.ImageList"), Boolean))
        Me.ImageList.SetLargeImageList(Me.DeviceNameLabel, CType(resources.GetObject("lblName.LargeImageList"), Boolean))
        Me.DeviceNameLabel.Name = "lblName"
        Me.ImageList.SetSmallImageList(Me.DeviceNameLabel, CType(resources.GetObject("lblName.SmallImageList"), Boolean))
        Me.ToolTip.SetToolTip(Me.DeviceNameLabel, resources.GetString("lblName.ToolTip"))
        '
        'GenericProfileGrid
        '
        resources.ApplyResources(Me.GenericProfileGrid, "grdGenericProfile")
        Me.GenericProfileGrid.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.GenericProfileGrid.AllowEditing = False
        Me.GenericProfileGrid.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.Both
        Me.GenericProfileGrid.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.GenericProfileGrid.AutoGenerateColumns = False
        Me.GenericProfileGrid.AutoResize = False
        Me.GenericProfileGrid.DataSource = Me.GenericProfileSource
        Me.GenericProfileGrid.DrawMode = C1.Win.C1FlexGrid.DrawModeEnum.OwnerDraw
        Me.GenericProfileGrid.ExtendLastCol = True
        Me.GenericProfileGrid.FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.Heavy
        Me.GenericProfileGrid.Name = "grdGenericProfile"
        Me.GenericProfileGrid.Rows.Count = 1
        Me.GenericProfileGrid.Rows.DefaultSize = 18
        Me.GenericProfileGrid.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Row
        Me.GenericProfileGrid.StyleInfo = resources.GetString("grdGenericProfile.StyleInfo")
        Me.ToolTip.SetToolTip(Me.GenericProfileGrid, resources.GetString("grdGenericProfile.ToolTip"))
        '
        'GenericProfileSource
        '
        Me.GenericProfileSource.DataSource = GetType(Landador.Driver.CosemIC.ProfileGeneric)
        '
        'ReadButton
        '
        resources.ApplyResources(Me.ReadButton, "btnRead")
        Me.ImageList.SetImageIndex(Me.ReadButton, CType(resources.GetObject("btnRead.ImageIndex"), Integer))
        Me.ImageList.SetImageIndexTSI(Me.ReadButton, CType(resources.GetObject("btnRead.ImageIndexTSI"), Integer))
        Me.ImageList.SetImageKey(Me.ReadButton, resources.GetString("btnRead.ImageKey"))
        Me.ImageList.SetImageKeyTSI(Me.ReadButton, resources.GetString("btnRead.ImageKeyTSI"))
        Me.ImageList.SetImageList(Me.ReadButton, CType(resources.GetObject("btnRead.ImageList"), Boolean))
        Me.ImageList.SetLargeImageList(Me.ReadButton, CType(resources.GetObject("btnRead.LargeImageList"), Boolean))
        Me.ReadButton.Name = "btnRead"
        Me.ImageList.SetSmallImageList(Me.ReadButton, CType(resources.GetObject("btnRead.SmallImageList"), Boolean))
        Me.ToolTip.SetToolTip(Me.ReadButton, resources.GetString("btnRead.ToolTip"))
        '
        'CaptureObjectGrid
        '
        resources.ApplyResources(Me.CaptureObjectGrid, "grdCaptureObject")
        Me.CaptureObjectGrid.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.CaptureObjectGrid.AllowEditing = False
        Me.CaptureObjectGrid.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.Both
        Me.CaptureObjectGrid.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.CaptureObjectGrid.AutoGenerateColumns = False
        Me.CaptureObjectGrid.AutoResize = False
        Me.CaptureObjectGrid.DataSource = Me.CaptureObjectSource
        Me.CaptureObjectGrid.DrawMode = C1.Win.C1FlexGrid.DrawModeEnum.OwnerDraw
        Me.CaptureObjectGrid.ExtendLastCol = True
        Me.CaptureObjectGrid.FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.Heavy
        Me.CaptureObjectGrid.Name = "grdCaptureObject"
        Me.CaptureObjectGrid.Rows.Count = 1
        Me.CaptureObjectGrid.Rows.DefaultSize = 18
        Me.CaptureObjectGrid.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Row
        Me.CaptureObjectGrid.StyleInfo = resources.GetString("grdCaptureObject.StyleInfo")
        Me.ToolTip.SetToolTip(Me.CaptureObjectGrid, resources.GetString("grdCaptureObject.ToolTip"))
        '
        'CaptureObjectSource
        '
        Me.CaptureObjectSource.DataSource = GetType(Landador.Driver.Cosem.CaptureObject)
        '
        'CaptureObjectsLabel
        '
        resources.ApplyResources(Me.CaptureObjectsLabel, "lblCaptureObjects")
        Me.ImageList.SetImageIndex(Me.CaptureObjectsLabel, CType(resources.GetObject("lblCaptureObjects.ImageIndex"), Integer))
        Me.ImageList.SetImageIndexTSI(Me.CaptureObjectsLabel, CType(resources.GetObject("lblCaptureObjects.ImageIndexTSI"), Integer))
        Me.ImageList.SetImageKey(Me.CaptureObjectsLabel, resources.GetString("lblCaptureObjects.ImageKey"))
        Me.ImageList.SetImageKeyTSI(Me.CaptureObjectsLabel, resources.GetString("lblCaptureObjects.ImageKeyTSI"))
        Me.ImageList.SetImageList(Me.CaptureObjectsLabel, CType(resources.GetObject("lblCaptureObjects.ImageList"), Boolean))
        Me.ImageList.SetLargeImageList(Me.CaptureObjectsLabel, CType(resources.GetObject("lblCaptureObjects.LargeImageList"), Boolean))
        Me.CaptureObjectsLabel.Name = "lblCaptureObjects"
        Me.ImageList.SetSmallImageList(Me.CaptureObjectsLabel, CType(resources.GetObject("lblCaptureObjects.SmallImageList"), Boolean))
        Me.ToolTip.SetToolTip(Me.CaptureObjectsLabel, resources.GetString("lblCaptureObjects.ToolTip"))
        '
        'ProfileRangeGroup
        '
        resources.ApplyResources(Me.ProfileRangeGroup, "gbProfileRange")
        Me.ProfileRangeGroup.Controls.Add(Me.ToTimePicker)
        Me.ProfileRangeGroup.Controls.Add(Me.FromTimePicker)
        Me.ProfileRangeGroup.Controls.Add(Me.ToDatePicker)
        Me.ProfileRangeGroup.Controls.Add(Me.RangeToLabel)
        Me.ProfileRangeGroup.Controls.Add(Me.FromDatePicker)
        Me.ProfileRangeGroup.Controls.Add(Me.RangeDaysLabel)
        Me.ProfileRangeGroup.Controls.Add(Me.RangeDaysInput)
        Me.ProfileRangeGroup.Controls.Add(Me.RangeFromRadio)
        Me.ProfileRangeGroup.Controls.Add(Me.RangeLastRadio)
        Me.ProfileRangeGroup.Controls.Add(Me.ReadButton)
        Me.ProfileRangeGroup.Name = "gbProfileRange"
        Me.ProfileRangeGroup.TabStop = False
        Me.ToolTip.SetToolTip(Me.ProfileRangeGroup, resources.GetString("gbProfileRange.ToolTip"))
        '
        'ToTimePicker
        '
        resources.ApplyResources(Me.ToTimePicker, "dtpATime")
        Me.ToTimePicker.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.ToTimePicker.Name = "dtpATime"
        Me.ToTimePicker.ShowUpDown = True
        Me.ToolTip.SetToolTip(Me.ToTimePicker, resources.GetString("dtpATime.ToolTip"))
        Me.ToTimePicker.Value = New Date(2014, 1, 8, 0, 0, 0, 0)
        '
        'FromTimePicker
        '
        resources.ApplyResources(Me.FromTimePicker, "dtpDaTime")
        Me.FromTimePicker.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.FromTimePicker.Name = "dtpDaTime"
        Me.FromTimePicker.ShowUpDown = True
        Me.ToolTip.SetToolTip(Me.FromTimePicker, resources.GetString("dtpDaTime.ToolTip"))
        Me.FromTimePicker.Value = New Date(2014, 1, 8, 0, 1, 0, 0)
        '
        'ToDatePicker
        '
        resources.ApplyResources(Me.ToDatePicker, "dtpADate")
        Me.ToDatePicker.Name = "dtpADate"
        Me.ToolTip.SetToolTip(Me.ToDatePicker, resources.GetString("dtpADate.ToolTip"))
        '
        'RangeToLabel
        '
        resources.ApplyResources(Me.RangeToLabel, "lblRangeA")
        Me.ImageList.SetImageIndex(Me.RangeToLabel, CType(resources.GetObject("lblRangeA.ImageIndex"), Integer))
        Me.ImageList.SetImageIndexTSI(Me.RangeToLabel, CType(resources.GetObject("lblRangeA.ImageIndexTSI"), Integer))
        Me.ImageList.SetImageKey(Me.RangeToLabel, resources.GetString("lblRangeA.ImageKey"))
        Me.ImageList.SetImageKeyTSI(Me.RangeToLabel, resources.GetString("lblRangeA.ImageKeyTSI"))
        Me.ImageList.SetImageList(Me.RangeToLabel, CType(resources.GetObject("lblRangeA.ImageList"), Boolean))
        Me.ImageList.SetLargeImageList(Me.RangeToLabel, CType(resources.GetObject("lblRangeA.LargeImageList"), Boolean))
        Me.RangeToLabel.Name = "lblRangeA"
        Me.ImageList.SetSmallImageList(Me.RangeToLabel, CType(resources.GetObject("lblRangeA.SmallImageList"), Boolean))
        Me.ToolTip.SetToolTip(Me.RangeToLabel, resources.GetString("lblRangeA.ToolTip"))
        '
        'FromDatePicker
        '
        resources.ApplyResources(Me.FromDatePicker, "dtpDaDate")
        Me.FromDatePicker.Name = "dtpDaDate"
        Me.ToolTip.SetToolTip(Me.FromDatePicker, resources.GetString("dtpDaDate.ToolTip"))
        '
        'RangeDaysLabel
        '
        resources.ApplyResources(Me.RangeDaysLabel, "lblRangeGiorni")
        Me.ImageList.SetImageIndex(Me.RangeDaysLabel, CType(resources.GetObject("lblRangeGiorni.ImageIndex"), Integer))
        Me.ImageList.SetImageIndexTSI(Me.RangeDaysLabel, CType(resources.GetObject("lblRangeGiorni.ImageIndexTSI"), Integer))
        Me.ImageList.SetImageKey(Me.RangeDaysLabel, resources.GetString("lblRangeGiorni.ImageKey"))
        Me.ImageList.SetImageKeyTSI(Me.RangeDaysLabel, resources.GetString("lblRangeGiorni.ImageKeyTSI"))
        Me.ImageList.SetImageList(Me.RangeDaysLabel, CType(resources.GetObject("lblRangeGiorni.ImageList"), Boolean))
        Me.ImageList.SetLargeImageList(Me.RangeDaysLabel, CType(resources.GetObject("lblRangeGiorni.LargeImageList"), Boolean))
        Me.RangeDaysLabel.Name = "lblRangeGiorni"
        Me.ImageList.SetSmallImageList(Me.RangeDaysLabel, CType(resources.GetObject("lblRangeGiorni.SmallImageList"), Boolean))
        Me.ToolTip.SetToolTip(Me.RangeDaysLabel, resources.GetString("lblRangeGiorni.ToolTip"))
        '
        'RangeDaysInput
        '
        resources.ApplyResources(Me.RangeDaysInput, "txtRangeGiorni")
        Me.RangeDaysInput.Maximum = New Decimal(New Integer() {400, 0, 0, 0})
        Me.RangeDaysInput.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.RangeDaysInput.Name = "txtRangeGiorni"
        Me.ToolTip.SetToolTip(Me.RangeDaysInput, resources.GetString("txtRangeGiorni.ToolTip"))
        Me.RangeDaysInput.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'RangeFromRadio
        '
        resources.ApplyResources(Me.RangeFromRadio, "rbRangeFrom")
        Me.RangeFromRadio.Name = "rbRangeFrom"
        Me.RangeFromRadio.TabStop = True
        Me.ToolTip.SetToolTip(Me.RangeFromRadio, resources.GetString("rbRangeFrom.ToolTip"))
        Me.RangeFromRadio.UseVisualStyleBackColor = True
        '
        'RangeLastRadio
        '
        resources.ApplyResources(Me.RangeLastRadio, "rbRangeUltimi")
        Me.RangeLastRadio.Name = "rbRangeUltimi"
        Me.RangeLastRadio.TabStop = True
        Me.ToolTip.SetToolTip(Me.RangeLastRadio, resources.GetString("rbRangeUltimi.ToolTip"))
        Me.RangeLastRadio.UseVisualStyleBackColor = True
        '
        'ProfileReadForm
        '
        Me.AcceptButton = Me.OkButton
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.ProfileRangeGroup)
        Me.Controls.Add(Me.CaptureObjectsLabel)
        Me.Controls.Add(Me.CaptureObjectGrid)
        Me.Controls.Add(Me.GenericProfileGrid)
        Me.Controls.Add(Me.DeviceNameLabel)
        Me.Controls.Add(Me.HelpButton)
        Me.Controls.Add(Me.NameLabel)
        Me.Controls.Add(Me.OkButton)
        Me.KeyPreview = True
        Me.MinimizeBox = False
        Me.Name = "ProfileGenericDialog"
        Me.ShowInTaskbar = False
        Me.Tag = "822"
        Me.ToolTip.SetToolTip(Me, resources.GetString("$this.ToolTip"))
        CType(Me.GenericProfileGrid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GenericProfileSource, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CaptureObjectGrid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CaptureObjectSource, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ProfileRangeGroup.ResumeLayout(False)
        CType(Me.RangeDaysInput, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents NameLabel As System.Windows.Forms.Label
    Friend Shadows WithEvents HelpButton As System.Windows.Forms.Button
    Friend WithEvents ToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents OkButton As System.Windows.Forms.Button
    Friend WithEvents ImageList As Landador.Controlli.IconImageList
    Friend WithEvents DeviceNameLabel As System.Windows.Forms.Label
    Friend WithEvents GenericProfileGrid As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents ReadButton As System.Windows.Forms.Button
    Friend WithEvents GenericProfileSource As System.Windows.Forms.BindingSource
    Friend WithEvents CaptureObjectGrid As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents CaptureObjectSource As System.Windows.Forms.BindingSource
    Friend WithEvents CaptureObjectsLabel As System.Windows.Forms.Label
    Friend WithEvents ProfileRangeGroup As System.Windows.Forms.GroupBox
    Friend WithEvents RangeDaysLabel As System.Windows.Forms.Label
    Friend WithEvents RangeDaysInput As System.Windows.Forms.NumericUpDown
    Friend WithEvents RangeFromRadio As System.Windows.Forms.RadioButton
    Friend WithEvents RangeLastRadio As System.Windows.Forms.RadioButton
    Friend WithEvents ToTimePicker As System.Windows.Forms.DateTimePicker
    Friend WithEvents FromTimePicker As System.Windows.Forms.DateTimePicker
    Friend WithEvents ToDatePicker As System.Windows.Forms.DateTimePicker
    Friend WithEvents RangeToLabel As System.Windows.Forms.Label
    Friend WithEvents FromDatePicker As System.Windows.Forms.DateTimePicker
End Class
