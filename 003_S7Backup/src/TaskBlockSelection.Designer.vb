<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TaskBlockSelection
    Inherits System.Windows.Forms.UserControl

    'UserControl moet Dispose overschrijven om de componentlijst op te schonen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Vereist door de Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'OPMERKING: de volgende procedure is vereist door de Windows Form Designer
    'Het kan worden gewijzigd met de Windows Form Designer.  
    'Wijzig dit niet met de code-editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TaskBlockSelection))
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.ListViewOnlineBlocks = New System.Windows.Forms.ListView()
        Me.ColumnHeader4 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader5 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ContextMenuStripOnline = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.UploadToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ImageListBlocks = New System.Windows.Forms.ImageList(Me.components)
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.ListViewOfflineBlocks = New System.Windows.Forms.ListView()
        Me.ColumnHeader3 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ContextMenuStripOffline = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.DownloadToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ExportAsBinaryToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExportAsAWLToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.ViewToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ViewPropertiesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.ButtonDownloadAll = New System.Windows.Forms.Button()
        Me.ButtonUpploadAll = New System.Windows.Forms.Button()
        Me.ButtonDownload = New System.Windows.Forms.Button()
        Me.ButtonUpload = New System.Windows.Forms.Button()
        Me.ToolStripMain = New System.Windows.Forms.ToolStrip()
        Me.ToolStripButtonRefresh = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripDropDownButton1 = New System.Windows.Forms.ToolStripDropDownButton()
        Me.OrganizationBlocksOBToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FunctionBlocksFBToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FunctionsFCToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DatablocksDBToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DatablockCurrentDataToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HardwareConfigurationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MarkerToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BackgroundWorkerOnlineList = New System.ComponentModel.BackgroundWorker()
        Me.LocalizedTextHWDownload = New SeldaRio.Localization.LocalizedText()
        Me.LocalizedTextDownloadWarning = New SeldaRio.Localization.LocalizedText()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.ContextMenuStripOnline.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.ContextMenuStripOffline.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.ToolStripMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        resources.ApplyResources(Me.SplitContainer1, "SplitContainer1")
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.GroupBox1)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.GroupBox2)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Panel1)
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.ListViewOnlineBlocks)
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'ListViewOnlineBlocks
        '
        Me.ListViewOnlineBlocks.AllowDrop = True
        Me.ListViewOnlineBlocks.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader4, Me.ColumnHeader5})
        Me.ListViewOnlineBlocks.ContextMenuStrip = Me.ContextMenuStripOnline
        resources.ApplyResources(Me.ListViewOnlineBlocks, "ListViewOnlineBlocks")
        Me.ListViewOnlineBlocks.FullRowSelect = True
        Me.ListViewOnlineBlocks.HideSelection = False
        Me.ListViewOnlineBlocks.Name = "ListViewOnlineBlocks"
        Me.ListViewOnlineBlocks.SmallImageList = Me.ImageListBlocks
        Me.ListViewOnlineBlocks.UseCompatibleStateImageBehavior = False
        Me.ListViewOnlineBlocks.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader4
        '
        resources.ApplyResources(Me.ColumnHeader4, "ColumnHeader4")
        '
        'ColumnHeader5
        '
        resources.ApplyResources(Me.ColumnHeader5, "ColumnHeader5")
        '
        'ContextMenuStripOnline
        '
        Me.ContextMenuStripOnline.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.UploadToolStripMenuItem})
        Me.ContextMenuStripOnline.Name = "ContextMenuStripOnline"
        resources.ApplyResources(Me.ContextMenuStripOnline, "ContextMenuStripOnline")
        '
        'UploadToolStripMenuItem
        '
        Me.UploadToolStripMenuItem.Name = "UploadToolStripMenuItem"
        resources.ApplyResources(Me.UploadToolStripMenuItem, "UploadToolStripMenuItem")
        '
        'ImageListBlocks
        '
        Me.ImageListBlocks.ImageStream = CType(resources.GetObject("ImageListBlocks.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListBlocks.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageListBlocks.Images.SetKeyName(0, "General")
        Me.ImageListBlocks.Images.SetKeyName(1, "Marker")
        Me.ImageListBlocks.Images.SetKeyName(2, "DB")
        Me.ImageListBlocks.Images.SetKeyName(3, "OB")
        Me.ImageListBlocks.Images.SetKeyName(4, "FB")
        Me.ImageListBlocks.Images.SetKeyName(5, "FC")
        Me.ImageListBlocks.Images.SetKeyName(6, "HW")
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.ListViewOfflineBlocks)
        resources.ApplyResources(Me.GroupBox2, "GroupBox2")
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.TabStop = False
        '
        'ListViewOfflineBlocks
        '
        Me.ListViewOfflineBlocks.AllowDrop = True
        Me.ListViewOfflineBlocks.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader3, Me.ColumnHeader1, Me.ColumnHeader2})
        Me.ListViewOfflineBlocks.ContextMenuStrip = Me.ContextMenuStripOffline
        resources.ApplyResources(Me.ListViewOfflineBlocks, "ListViewOfflineBlocks")
        Me.ListViewOfflineBlocks.FullRowSelect = True
        Me.ListViewOfflineBlocks.HideSelection = False
        Me.ListViewOfflineBlocks.Name = "ListViewOfflineBlocks"
        Me.ListViewOfflineBlocks.SmallImageList = Me.ImageListBlocks
        Me.ListViewOfflineBlocks.UseCompatibleStateImageBehavior = False
        Me.ListViewOfflineBlocks.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader3
        '
        resources.ApplyResources(Me.ColumnHeader3, "ColumnHeader3")
        '
        'ColumnHeader1
        '
        resources.ApplyResources(Me.ColumnHeader1, "ColumnHeader1")
        '
        'ColumnHeader2
        '
        resources.ApplyResources(Me.ColumnHeader2, "ColumnHeader2")
        '
        'ContextMenuStripOffline
        '
        Me.ContextMenuStripOffline.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DownloadToolStripMenuItem, Me.ToolStripSeparator1, Me.ExportAsBinaryToolStripMenuItem, Me.ExportAsAWLToolStripMenuItem, Me.ToolStripSeparator2, Me.ViewToolStripMenuItem, Me.ViewPropertiesToolStripMenuItem})
        Me.ContextMenuStripOffline.Name = "ContextMenuStripOffline"
        resources.ApplyResources(Me.ContextMenuStripOffline, "ContextMenuStripOffline")
        '
        'DownloadToolStripMenuItem
        '
        Me.DownloadToolStripMenuItem.Name = "DownloadToolStripMenuItem"
        resources.ApplyResources(Me.DownloadToolStripMenuItem, "DownloadToolStripMenuItem")
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        resources.ApplyResources(Me.ToolStripSeparator1, "ToolStripSeparator1")
        '
        'ExportAsBinaryToolStripMenuItem
        '
        Me.ExportAsBinaryToolStripMenuItem.Name = "ExportAsBinaryToolStripMenuItem"
        resources.ApplyResources(Me.ExportAsBinaryToolStripMenuItem, "ExportAsBinaryToolStripMenuItem")
        '
        'ExportAsAWLToolStripMenuItem
        '
        Me.ExportAsAWLToolStripMenuItem.Name = "ExportAsAWLToolStripMenuItem"
        resources.ApplyResources(Me.ExportAsAWLToolStripMenuItem, "ExportAsAWLToolStripMenuItem")
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        resources.ApplyResources(Me.ToolStripSeparator2, "ToolStripSeparator2")
        '
        'ViewToolStripMenuItem
        '
        Me.ViewToolStripMenuItem.Name = "ViewToolStripMenuItem"
        resources.ApplyResources(Me.ViewToolStripMenuItem, "ViewToolStripMenuItem")
        '
        'ViewPropertiesToolStripMenuItem
        '
        Me.ViewPropertiesToolStripMenuItem.Name = "ViewPropertiesToolStripMenuItem"
        resources.ApplyResources(Me.ViewPropertiesToolStripMenuItem, "ViewPropertiesToolStripMenuItem")
        '
        'Panel1
        '
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel1.Controls.Add(Me.ButtonDownloadAll)
        Me.Panel1.Controls.Add(Me.ButtonUpploadAll)
        Me.Panel1.Controls.Add(Me.ButtonDownload)
        Me.Panel1.Controls.Add(Me.ButtonUpload)
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.Name = "Panel1"
        '
        'ButtonDownloadAll
        '
        resources.ApplyResources(Me.ButtonDownloadAll, "ButtonDownloadAll")
        Me.ButtonDownloadAll.Name = "ButtonDownloadAll"
        Me.ButtonDownloadAll.UseVisualStyleBackColor = True
        '
        'ButtonUpploadAll
        '
        resources.ApplyResources(Me.ButtonUpploadAll, "ButtonUpploadAll")
        Me.ButtonUpploadAll.Name = "ButtonUpploadAll"
        Me.ButtonUpploadAll.UseVisualStyleBackColor = True
        '
        'ButtonDownload
        '
        resources.ApplyResources(Me.ButtonDownload, "ButtonDownload")
        Me.ButtonDownload.Name = "ButtonDownload"
        Me.ButtonDownload.UseVisualStyleBackColor = True
        '
        'ButtonUpload
        '
        resources.ApplyResources(Me.ButtonUpload, "ButtonUpload")
        Me.ButtonUpload.Name = "ButtonUpload"
        Me.ButtonUpload.UseVisualStyleBackColor = True
        '
        'ToolStripMain
        '
        Me.ToolStripMain.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStripMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButtonRefresh, Me.ToolStripDropDownButton1})
        resources.ApplyResources(Me.ToolStripMain, "ToolStripMain")
        Me.ToolStripMain.Name = "ToolStripMain"
        '
        'ToolStripButtonRefresh
        '
        Me.ToolStripButtonRefresh.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.ToolStripButtonRefresh, "ToolStripButtonRefresh")
        Me.ToolStripButtonRefresh.Name = "ToolStripButtonRefresh"
        '
        'ToolStripDropDownButton1
        '
        Me.ToolStripDropDownButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripDropDownButton1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OrganizationBlocksOBToolStripMenuItem, Me.FunctionBlocksFBToolStripMenuItem, Me.FunctionsFCToolStripMenuItem, Me.DatablocksDBToolStripMenuItem, Me.DatablockCurrentDataToolStripMenuItem, Me.HardwareConfigurationToolStripMenuItem, Me.MarkerToolStripMenuItem})
        resources.ApplyResources(Me.ToolStripDropDownButton1, "ToolStripDropDownButton1")
        Me.ToolStripDropDownButton1.Name = "ToolStripDropDownButton1"
        '
        'OrganizationBlocksOBToolStripMenuItem
        '
        Me.OrganizationBlocksOBToolStripMenuItem.Checked = True
        Me.OrganizationBlocksOBToolStripMenuItem.CheckOnClick = True
        Me.OrganizationBlocksOBToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked
        Me.OrganizationBlocksOBToolStripMenuItem.Name = "OrganizationBlocksOBToolStripMenuItem"
        resources.ApplyResources(Me.OrganizationBlocksOBToolStripMenuItem, "OrganizationBlocksOBToolStripMenuItem")
        '
        'FunctionBlocksFBToolStripMenuItem
        '
        Me.FunctionBlocksFBToolStripMenuItem.Checked = True
        Me.FunctionBlocksFBToolStripMenuItem.CheckOnClick = True
        Me.FunctionBlocksFBToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked
        Me.FunctionBlocksFBToolStripMenuItem.Name = "FunctionBlocksFBToolStripMenuItem"
        resources.ApplyResources(Me.FunctionBlocksFBToolStripMenuItem, "FunctionBlocksFBToolStripMenuItem")
        '
        'FunctionsFCToolStripMenuItem
        '
        Me.FunctionsFCToolStripMenuItem.Checked = True
        Me.FunctionsFCToolStripMenuItem.CheckOnClick = True
        Me.FunctionsFCToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked
        Me.FunctionsFCToolStripMenuItem.Name = "FunctionsFCToolStripMenuItem"
        resources.ApplyResources(Me.FunctionsFCToolStripMenuItem, "FunctionsFCToolStripMenuItem")
        '
        'DatablocksDBToolStripMenuItem
        '
        Me.DatablocksDBToolStripMenuItem.Checked = True
        Me.DatablocksDBToolStripMenuItem.CheckOnClick = True
        Me.DatablocksDBToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked
        Me.DatablocksDBToolStripMenuItem.Name = "DatablocksDBToolStripMenuItem"
        resources.ApplyResources(Me.DatablocksDBToolStripMenuItem, "DatablocksDBToolStripMenuItem")
        '
        'DatablockCurrentDataToolStripMenuItem
        '
        Me.DatablockCurrentDataToolStripMenuItem.Checked = True
        Me.DatablockCurrentDataToolStripMenuItem.CheckOnClick = True
        Me.DatablockCurrentDataToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked
        Me.DatablockCurrentDataToolStripMenuItem.Name = "DatablockCurrentDataToolStripMenuItem"
        resources.ApplyResources(Me.DatablockCurrentDataToolStripMenuItem, "DatablockCurrentDataToolStripMenuItem")
        '
        'HardwareConfigurationToolStripMenuItem
        '
        Me.HardwareConfigurationToolStripMenuItem.Checked = True
        Me.HardwareConfigurationToolStripMenuItem.CheckOnClick = True
        Me.HardwareConfigurationToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked
        Me.HardwareConfigurationToolStripMenuItem.Name = "HardwareConfigurationToolStripMenuItem"
        resources.ApplyResources(Me.HardwareConfigurationToolStripMenuItem, "HardwareConfigurationToolStripMenuItem")
        '
        'MarkerToolStripMenuItem
        '
        Me.MarkerToolStripMenuItem.Checked = True
        Me.MarkerToolStripMenuItem.CheckOnClick = True
        Me.MarkerToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked
        Me.MarkerToolStripMenuItem.Name = "MarkerToolStripMenuItem"
        resources.ApplyResources(Me.MarkerToolStripMenuItem, "MarkerToolStripMenuItem")
        '
        'BackgroundWorkerOnlineList
        '
        '
        'LocalizedTextHWDownload
        '
        resources.ApplyResources(Me.LocalizedTextHWDownload, "LocalizedTextHWDownload")
        '
        'LocalizedTextDownloadWarning
        '
        resources.ApplyResources(Me.LocalizedTextDownloadWarning, "LocalizedTextDownloadWarning")
        '
        'TaskBlockSelection
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.ToolStripMain)
        Me.Name = "TaskBlockSelection"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.ContextMenuStripOnline.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.ContextMenuStripOffline.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.ToolStripMain.ResumeLayout(False)
        Me.ToolStripMain.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents Panel1 As Panel
    Friend WithEvents ListViewOnlineBlocks As Windows.Forms.ListView
    Friend WithEvents ColumnHeader4 As Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader5 As Windows.Forms.ColumnHeader
    Friend WithEvents ListViewOfflineBlocks As Windows.Forms.ListView
    Friend WithEvents ColumnHeader3 As Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader1 As Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As Windows.Forms.ColumnHeader
    Friend WithEvents GroupBox1 As Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As Windows.Forms.GroupBox
    Friend WithEvents ButtonDownload As Windows.Forms.Button
    Friend WithEvents ButtonUpload As Windows.Forms.Button
    Friend WithEvents ToolStripMain As Windows.Forms.ToolStrip
    Friend WithEvents ToolStripButtonRefresh As Windows.Forms.ToolStripButton
    Friend WithEvents BackgroundWorkerOnlineList As System.ComponentModel.BackgroundWorker
    Friend WithEvents ButtonDownloadAll As Windows.Forms.Button
    Friend WithEvents ButtonUpploadAll As Windows.Forms.Button
    Friend WithEvents ImageListBlocks As Windows.Forms.ImageList
    Friend WithEvents LocalizedTextHWDownload As SeldaRio.Localization.LocalizedText
    Friend WithEvents LocalizedTextDownloadWarning As SeldaRio.Localization.LocalizedText
    Friend WithEvents ContextMenuStripOnline As Windows.Forms.ContextMenuStrip
    Friend WithEvents UploadToolStripMenuItem As Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextMenuStripOffline As Windows.Forms.ContextMenuStrip
    Friend WithEvents DownloadToolStripMenuItem As Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As Windows.Forms.ToolStripSeparator
    Friend WithEvents ExportAsBinaryToolStripMenuItem As Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExportAsAWLToolStripMenuItem As Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As Windows.Forms.ToolStripSeparator
    Friend WithEvents ViewToolStripMenuItem As Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripDropDownButton1 As Windows.Forms.ToolStripDropDownButton
    Friend WithEvents OrganizationBlocksOBToolStripMenuItem As Windows.Forms.ToolStripMenuItem
    Friend WithEvents FunctionBlocksFBToolStripMenuItem As Windows.Forms.ToolStripMenuItem
    Friend WithEvents FunctionsFCToolStripMenuItem As Windows.Forms.ToolStripMenuItem
    Friend WithEvents DatablocksDBToolStripMenuItem As Windows.Forms.ToolStripMenuItem
    Friend WithEvents DatablockCurrentDataToolStripMenuItem As Windows.Forms.ToolStripMenuItem
    Friend WithEvents HardwareConfigurationToolStripMenuItem As Windows.Forms.ToolStripMenuItem
    Friend WithEvents MarkerToolStripMenuItem As Windows.Forms.ToolStripMenuItem
    Friend WithEvents ViewPropertiesToolStripMenuItem As Windows.Forms.ToolStripMenuItem
End Class
