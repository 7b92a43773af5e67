<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class TaskControl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TaskControl))
        Me.TabControlMain = New System.Windows.Forms.TabControl()
        Me.TabPageBackup = New System.Windows.Forms.TabPage()
        Me.TaskBlockSelection = New S7_Backup.TaskBlockSelection()
        Me.TabPageSettings = New System.Windows.Forms.TabPage()
        Me.TaskSettingsControl = New S7_Backup.TaskSettingsControl()
        Me.ToolStripSettings = New System.Windows.Forms.ToolStrip()
        Me.ToolStripButtonCheckPLC = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonFind = New System.Windows.Forms.ToolStripButton()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.PlcControl = New S7_Backup.PLCControl()
        Me.ToolStripButtonAdvSettings = New System.Windows.Forms.ToolStripButton()
        Me.TabControlMain.SuspendLayout()
        Me.TabPageBackup.SuspendLayout()
        Me.TabPageSettings.SuspendLayout()
        Me.ToolStripSettings.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControlMain
        '
        Me.TabControlMain.Controls.Add(Me.TabPageBackup)
        Me.TabControlMain.Controls.Add(Me.TabPageSettings)
        Me.TabControlMain.Controls.Add(Me.TabPage1)
        resources.ApplyResources(Me.TabControlMain, "TabControlMain")
        Me.TabControlMain.Name = "TabControlMain"
        Me.TabControlMain.SelectedIndex = 0
        '
        'TabPageBackup
        '
        Me.TabPageBackup.Controls.Add(Me.TaskBlockSelection)
        resources.ApplyResources(Me.TabPageBackup, "TabPageBackup")
        Me.TabPageBackup.Name = "TabPageBackup"
        Me.TabPageBackup.UseVisualStyleBackColor = True
        '
        'TaskBlockSelection
        '
        resources.ApplyResources(Me.TaskBlockSelection, "TaskBlockSelection")
        Me.TaskBlockSelection.Name = "TaskBlockSelection"
        Me.TaskBlockSelection.SelectedTask = Nothing
        '
        'TabPageSettings
        '
        Me.TabPageSettings.Controls.Add(Me.TaskSettingsControl)
        Me.TabPageSettings.Controls.Add(Me.ToolStripSettings)
        resources.ApplyResources(Me.TabPageSettings, "TabPageSettings")
        Me.TabPageSettings.Name = "TabPageSettings"
        Me.TabPageSettings.UseVisualStyleBackColor = True
        '
        'TaskSettingsControl
        '
        resources.ApplyResources(Me.TaskSettingsControl, "TaskSettingsControl")
        Me.TaskSettingsControl.Name = "TaskSettingsControl"
        Me.TaskSettingsControl.S7BackupFile = Nothing
        '
        'ToolStripSettings
        '
        Me.ToolStripSettings.BackColor = System.Drawing.Color.White
        Me.ToolStripSettings.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStripSettings.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButtonCheckPLC, Me.ToolStripButtonFind, Me.ToolStripButtonAdvSettings})
        resources.ApplyResources(Me.ToolStripSettings, "ToolStripSettings")
        Me.ToolStripSettings.Name = "ToolStripSettings"
        Me.ToolStripSettings.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        '
        'ToolStripButtonCheckPLC
        '
        Me.ToolStripButtonCheckPLC.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.ToolStripButtonCheckPLC, "ToolStripButtonCheckPLC")
        Me.ToolStripButtonCheckPLC.Name = "ToolStripButtonCheckPLC"
        '
        'ToolStripButtonFind
        '
        Me.ToolStripButtonFind.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.ToolStripButtonFind, "ToolStripButtonFind")
        Me.ToolStripButtonFind.Name = "ToolStripButtonFind"
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.PlcControl)
        resources.ApplyResources(Me.TabPage1, "TabPage1")
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'PlcControl
        '
        resources.ApplyResources(Me.PlcControl, "PlcControl")
        Me.PlcControl.Name = "PlcControl"
        Me.PlcControl.SelectedTask = Nothing
        '
        'ToolStripButtonAdvSettings
        '
        Me.ToolStripButtonAdvSettings.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.ToolStripButtonAdvSettings, "ToolStripButtonAdvSettings")
        Me.ToolStripButtonAdvSettings.Name = "ToolStripButtonAdvSettings"
        '
        'TaskControl
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.TabControlMain)
        Me.Name = "TaskControl"
        Me.TabControlMain.ResumeLayout(False)
        Me.TabPageBackup.ResumeLayout(False)
        Me.TabPageSettings.ResumeLayout(False)
        Me.TabPageSettings.PerformLayout()
        Me.ToolStripSettings.ResumeLayout(False)
        Me.ToolStripSettings.PerformLayout()
        Me.TabPage1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TabControlMain As TabControl
    Friend WithEvents TabPageBackup As TabPage
    Friend WithEvents TabPageSettings As TabPage
    Friend WithEvents TaskSettingsControl As TaskSettingsControl
    Friend WithEvents ToolStripSettings As ToolStrip
    Friend WithEvents ToolStripButtonCheckPLC As ToolStripButton
    Friend WithEvents TaskBlockSelection As TaskBlockSelection
    Friend WithEvents TabPage1 As TabPage
    Friend WithEvents PlcControl As PLCControl
    Friend WithEvents ToolStripButtonFind As ToolStripButton
    Friend WithEvents ToolStripButtonAdvSettings As ToolStripButton
End Class
