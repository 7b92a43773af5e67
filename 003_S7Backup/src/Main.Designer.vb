<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Main
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Main))
        Me.MenuStripMain = New System.Windows.Forms.MenuStrip()
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NewToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemSaveAs = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LoadToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemBlocks = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExportAsBinaryToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExportAsAwlToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.InfoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AboutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LanguageToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OpenFileDialog = New System.Windows.Forms.OpenFileDialog()
        Me.SaveFileDialog = New System.Windows.Forms.SaveFileDialog()
        Me.OpenFileDialogBackupFile = New System.Windows.Forms.OpenFileDialog()
        Me.MessageLogView = New SeldaRio.Forms.MessageLogView()
        Me.TasksStillRunning = New SeldaRio.Localization.LocalizedText()
        Me.TaskControl = New S7_Backup.TaskControl()
        Me.VersionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuStripMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'MenuStripMain
        '
        Me.MenuStripMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.ToolStripMenuItemBlocks, Me.InfoToolStripMenuItem})
        resources.ApplyResources(Me.MenuStripMain, "MenuStripMain")
        Me.MenuStripMain.Name = "MenuStripMain"
        Me.MenuStripMain.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NewToolStripMenuItem, Me.ToolStripMenuItemSaveAs, Me.SaveToolStripMenuItem, Me.LoadToolStripMenuItem})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        resources.ApplyResources(Me.FileToolStripMenuItem, "FileToolStripMenuItem")
        '
        'NewToolStripMenuItem
        '
        resources.ApplyResources(Me.NewToolStripMenuItem, "NewToolStripMenuItem")
        Me.NewToolStripMenuItem.Name = "NewToolStripMenuItem"
        '
        'ToolStripMenuItemSaveAs
        '
        resources.ApplyResources(Me.ToolStripMenuItemSaveAs, "ToolStripMenuItemSaveAs")
        Me.ToolStripMenuItemSaveAs.Name = "ToolStripMenuItemSaveAs"
        '
        'SaveToolStripMenuItem
        '
        resources.ApplyResources(Me.SaveToolStripMenuItem, "SaveToolStripMenuItem")
        Me.SaveToolStripMenuItem.Name = "SaveToolStripMenuItem"
        '
        'LoadToolStripMenuItem
        '
        resources.ApplyResources(Me.LoadToolStripMenuItem, "LoadToolStripMenuItem")
        Me.LoadToolStripMenuItem.Name = "LoadToolStripMenuItem"
        '
        'ToolStripMenuItemBlocks
        '
        Me.ToolStripMenuItemBlocks.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ExportAsBinaryToolStripMenuItem, Me.ExportAsAwlToolStripMenuItem})
        Me.ToolStripMenuItemBlocks.Name = "ToolStripMenuItemBlocks"
        resources.ApplyResources(Me.ToolStripMenuItemBlocks, "ToolStripMenuItemBlocks")
        '
        'ExportAsBinaryToolStripMenuItem
        '
        resources.ApplyResources(Me.ExportAsBinaryToolStripMenuItem, "ExportAsBinaryToolStripMenuItem")
        Me.ExportAsBinaryToolStripMenuItem.Name = "ExportAsBinaryToolStripMenuItem"
        '
        'ExportAsAwlToolStripMenuItem
        '
        resources.ApplyResources(Me.ExportAsAwlToolStripMenuItem, "ExportAsAwlToolStripMenuItem")
        Me.ExportAsAwlToolStripMenuItem.Name = "ExportAsAwlToolStripMenuItem"
        '
        'InfoToolStripMenuItem
        '
        Me.InfoToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AboutToolStripMenuItem, Me.LanguageToolStripMenuItem, Me.VersionToolStripMenuItem})
        Me.InfoToolStripMenuItem.Name = "InfoToolStripMenuItem"
        resources.ApplyResources(Me.InfoToolStripMenuItem, "InfoToolStripMenuItem")
        '
        'AboutToolStripMenuItem
        '
        resources.ApplyResources(Me.AboutToolStripMenuItem, "AboutToolStripMenuItem")
        Me.AboutToolStripMenuItem.Name = "AboutToolStripMenuItem"
        '
        'LanguageToolStripMenuItem
        '
        resources.ApplyResources(Me.LanguageToolStripMenuItem, "LanguageToolStripMenuItem")
        Me.LanguageToolStripMenuItem.Name = "LanguageToolStripMenuItem"
        '
        'OpenFileDialog
        '
        Me.OpenFileDialog.FileName = "OpenFileDialog"
        resources.ApplyResources(Me.OpenFileDialog, "OpenFileDialog")
        '
        'SaveFileDialog
        '
        resources.ApplyResources(Me.SaveFileDialog, "SaveFileDialog")
        '
        'OpenFileDialogBackupFile
        '
        Me.OpenFileDialogBackupFile.FileName = "OpenFileDialog"
        resources.ApplyResources(Me.OpenFileDialogBackupFile, "OpenFileDialogBackupFile")
        '
        'MessageLogView
        '
        resources.ApplyResources(Me.MessageLogView, "MessageLogView")
        Me.MessageLogView.ClearMessagesControlVisible = True
        Me.MessageLogView.DebugColor = System.Drawing.Color.LightBlue
        Me.MessageLogView.DetailsVisible = False
        Me.MessageLogView.DetailViewHeigth = 150
        Me.MessageLogView.ErrorColor = System.Drawing.Color.Salmon
        Me.MessageLogView.FilterOptionsControlVisible = True
        Me.MessageLogView.InfoColor = System.Drawing.Color.White
        Me.MessageLogView.MaxMessageCount = 10000
        Me.MessageLogView.MessageCountVisible = True
        Me.MessageLogView.Name = "MessageLogView"
        Me.MessageLogView.ShowHideControlVisible = True
        Me.MessageLogView.ShowTimeStampInToolbar = False
        Me.MessageLogView.SuccessColor = System.Drawing.Color.LightGreen
        Me.MessageLogView.ToolbarDebugColor = System.Drawing.Color.Blue
        Me.MessageLogView.ToolbarErrorColor = System.Drawing.Color.Red
        Me.MessageLogView.ToolbarInfoColor = System.Drawing.Color.Black
        Me.MessageLogView.ToolbarMessageVisible = True
        Me.MessageLogView.ToolbarSuccessColor = System.Drawing.Color.Green
        Me.MessageLogView.ToolbarVisible = True
        Me.MessageLogView.ToolbarWarningColor = System.Drawing.Color.Yellow
        Me.MessageLogView.WarningColor = System.Drawing.Color.Gold
        '
        'TasksStillRunning
        '
        resources.ApplyResources(Me.TasksStillRunning, "TasksStillRunning")
        '
        'TaskControl
        '
        resources.ApplyResources(Me.TaskControl, "TaskControl")
        Me.TaskControl.Name = "TaskControl"
        Me.TaskControl.SelectedTask = Nothing
        '
        'VersionToolStripMenuItem
        '
        Me.VersionToolStripMenuItem.Name = "VersionToolStripMenuItem"
        resources.ApplyResources(Me.VersionToolStripMenuItem, "VersionToolStripMenuItem")
        '
        'Main
        '
        Me.AllowDrop = True
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.TaskControl)
        Me.Controls.Add(Me.MenuStripMain)
        Me.Controls.Add(Me.MessageLogView)
        Me.MainMenuStrip = Me.MenuStripMain
        Me.Name = "Main"
        Me.MenuStripMain.ResumeLayout(False)
        Me.MenuStripMain.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents MenuStripMain As MenuStrip
    Friend WithEvents FileToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents SaveToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents LoadToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents InfoToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents AboutToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents LanguageToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents TasksStillRunning As SeldaRio.Localization.LocalizedText
    Friend WithEvents OpenFileDialog As OpenFileDialog
    Friend WithEvents SaveFileDialog As SaveFileDialog
    Friend WithEvents NewToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents OpenFileDialogBackupFile As OpenFileDialog
    Friend WithEvents TaskControl As TaskControl
    Friend WithEvents MessageLogView As SeldaRio.Forms.MessageLogView
    Friend WithEvents ToolStripMenuItemBlocks As ToolStripMenuItem
    Friend WithEvents ExportAsBinaryToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ExportAsAwlToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemSaveAs As ToolStripMenuItem
    Friend WithEvents VersionToolStripMenuItem As ToolStripMenuItem
End Class
