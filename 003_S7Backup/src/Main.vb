' Main window of an S7 backup tool that works on one TaskVM at a time. The task is loaded from the
' command line, the last-used file, the open dialog or a drag and drop, and is saved through Save
' or Save As. After each load or new task, RefreshView points TaskControl at the task, updates the
' title and picks a page. The file name is stored in My.Settings.LastConfigFile on save and on
' closing, so the next start reopens that file. Closing first checks for running work and then for
' unsaved changes.
Imports System.IO
Imports SeldaRio.CommandLine
Imports SeldaRio.Forms
Imports SeldaRio.Localization
Imports SeldaRio.Logging
Imports SeldaRio.S7Backup
Imports SeldaRio.Windows

Public Class Main

#Disable Warning BC42105 ' Function ermittelt keinen Wert für alle Pfade des Programmcodes.

    ''' <summary>
    ''' The logger is named after the runtime type name of this form.
    ''' </summary>
    Private Log As New Logger(Me.GetType().Name)

    ''' <summary>
    ''' Holds the task the form works on. It is replaced, not reset, by New and by a failed start,
    ''' so RefreshView must run afterwards to repoint TaskControl.
    ''' </summary>
    Private Task As New TaskVM

    ''' <summary>
    ''' Logs the exception first, then shows a modal dialog owned by this form.
    ''' </summary>
    Private Sub ErrorHandler(ex As Exception)
        Log.Error(ex)
        Dim ed As New ExceptionDialog(ex)
        ed.ShowDialog(Me)
    End Sub

    ''' <summary>
    ''' This overload only shows the text in a message box and does not log it.
    ''' </summary>
    Private Sub ErrorHandler(message As String)
        MsgBox(message)
    End Sub


    ''' <summary>
    ''' The selected task is assigned before choosing a page, so the page shows the current task. An
    ''' empty file name means the task was never saved, so the settings page is shown; otherwise the
    ''' blocks page is shown.
    ''' </summary>
    Private Sub RefreshView()
        TaskControl.SelectedTask = Task
        RefreshFilename()
        If Task.BackupFile.FileName = "" Then
            TaskControl.ShowSettingsPage()
        Else
            TaskControl.ShowBlocksPage()
        End If
    End Sub


    ''' <summary>
    ''' For example, a file name "plant.s7bak" gives the title "S7 Backup (plant.s7bak)".
    ''' </summary>
    Private Sub RefreshFilename()
        If Task.BackupFile Is Nothing OrElse Task.BackupFile.FileName = "" Then
            Text = "S7 Backup"
        Else
            Text = "S7 Backup (" & Task.BackupFile.FileName & ")"
        End If
    End Sub

    Private Sub LoadFile()
        Try
            ' A cancelled dialog returns quietly; load errors go to ErrorHandler.
            If Not OpenFileDialog.ShowDialog() = DialogResult.OK Then Return
            LoadFile(OpenFileDialog.FileName)
        Catch ex As Exception
            ErrorHandler(ex)
        End Try
    End Sub

    ''' <summary>
    ''' This overload has no error handling, so exceptions reach the caller. The constructor relies
    ''' on this to fall back to an empty task.
    ''' </summary>
    Private Sub LoadFile(filename As String)
        Task.Load(filename)
        RefreshView()
    End Sub


    Private Sub SaveFileAs()
        Try
            If Not SaveFileDialog.ShowDialog() = DialogResult.OK Then Return
            Task.Save(SaveFileDialog.FileName)
            ' The path is remembered only after Save succeeded; an exception skips this line.
            My.Settings.LastConfigFile = SaveFileDialog.FileName
            RefreshFilename()
        Catch ex As Exception
            ErrorHandler(ex)
        End Try
    End Sub

    Private Sub SaveFile()
        Try
            ' Save without an argument writes to the file the task already has.
            Task.Save()
            My.Settings.LastConfigFile = Task.BackupFile.FileName
            RefreshFilename()
        Catch ex As Exception
            ErrorHandler(ex)
        End Try
    End Sub


    Private Function IsTaskRunning() As Boolean
        Return Task.isActive()
    End Function

    Private Sub AbortAllTasks()
        Task.AbortTask()
    End Sub

    Public Sub New()
        MyBase.New()
        Try
            InitializeComponent()
            ' Routes Trace output into MessageLogView on this form.
            Dim logger = New MessageLogViewTraceListener(MessageLogView)
            Trace.Listeners.Add(logger)
            Try
                ' An optional "open" argument, also accepted as "openarchive". When given, it
                ' takes priority over the last-used file.
                Dim OpenArgument = New FileNameCmdArgument("open")
                OpenArgument.IsOptional = True
                OpenArgument.Aliases = {"openarchive"}
                Dim cmdline = New CommandLineParser()
                cmdline.Arguments.Add(OpenArgument)
                cmdline.Parse(System.Environment.CommandLine)
                If OpenArgument.WasPresent Then
                    LoadFile(OpenArgument.Value.FullName)
                Else
                    If Not String.IsNullOrWhiteSpace(My.Settings.LastConfigFile) Then LoadFile(My.Settings.LastConfigFile)
                End If
            Catch ex As Exception
                ' Any failure here, including a bad file, is logged and replaced by a fresh task,
                ' so the window still opens.
                Log.Error("Invalid command line; {0}", ex)
                Task = New TaskVM
            End Try

            RefreshView()
            OpenFileDialog.InitialDirectory = "C:\Daten\Backup\S7\"
            SaveFileDialog.InitialDirectory = "C:\Daten\Backup\S7\"
            SaveFileDialog.FileName = "S7 Backup.s7bak"
        Catch ex As Exception
            ' After showing the error, End terminates the whole application.
            ErrorHandler(ex)
            End
        End Try
    End Sub

    Private Sub Main_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        ' If the user declines to abort, closing is cancelled and the method returns before the
        ' unsaved-changes check.
        If IsTaskRunning() Then
            If MsgBox(TasksStillRunning.ToString(), MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                AbortAllTasks()
            Else
                e.Cancel = True
                Return
            End If
        End If

        If Task.isDirty() Then
            Dim ucd As New UnsavedChangesDialog()
            ' Yes saves before closing, Cancel keeps the form open, and any other answer closes
            ' without saving.
            Select Case ucd.ShowDialog(Me)
                Case DialogResult.Yes
                    Task.Save()
                Case DialogResult.Cancel
                    e.Cancel = True
            End Select
        End If

        ' This also runs when closing was cancelled in the unsaved-changes dialog, because that
        ' branch does not return.
        If Task IsNot Nothing AndAlso Task.BackupFile IsNot Nothing Then
            My.Settings.LastConfigFile = Task.BackupFile.FileName
        End If
    End Sub


    Private Sub Main_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragDrop
        Try
            Dim files() As String
            files = e.Data.GetData(DataFormats.FileDrop)
            If files Is Nothing Then
                e.Effect = DragDropEffects.None
                Exit Sub
            End If
            If files.Length <= 0 Then
                e.Effect = DragDropEffects.None
                Exit Sub
            End If
            ' Only the first dropped file is loaded; any others are ignored.
            LoadFile(files(0))
        Catch ex As Exception
            e.Effect = DragDropEffects.None
            ErrorHandler(ex)
        End Try
    End Sub


    Private Sub Main_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragEnter
        Try
            Dim files() As String
            files = e.Data.GetData(DataFormats.FileDrop)
            If files Is Nothing Then
                e.Effect = DragDropEffects.None
                Exit Sub
            End If
            If files.Length <= 0 Then
                e.Effect = DragDropEffects.None
                Exit Sub
            End If
            ' Copy is allowed for any non-empty file drop; the file type is not checked here.
            e.Effect = DragDropEffects.Copy
        Catch ex As Exception
            e.Effect = DragDropEffects.None
        End Try
    End Sub


    Private Sub NewToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles NewToolStripMenuItem.Click
        Try
            Task = New TaskVM
            RefreshView()
        Catch ex As Exception
            ErrorHandler(ex)
        End Try
    End Sub

    Private Sub SaveToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SaveToolStripMenuItem.Click
        SaveFile()
    End Sub

    Private Sub ToolStripMenuItemSaveAs_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItemSaveAs.Click
        SaveFileAs()
    End Sub


    Private Sub LoadToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles LoadToolStripMenuItem.Click


        Try
            ' LoadFile already catches its own errors, so this handler only sees failures outside
            ' it.
            LoadFile()
        Catch ex As Exception
            ErrorHandler(ex)
        End Try
    End Sub

    Private Sub AboutToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AboutToolStripMenuItem.Click
        Try
            Dim ad As New AboutDialog()
            ad.ShowDialog(Me)
        Catch ex As Exception
            ErrorHandler(ex)
        End Try
    End Sub

    Private Sub LanguageToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles LanguageToolStripMenuItem.Click
        Try
            Dim cs As New CultureSelectionDialog()
            cs.ShowDialog(Me)
        Catch ex As Exception
            ErrorHandler(ex)
        End Try
    End Sub

    Private Sub ExportAsBinaryToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ExportAsBinaryToolStripMenuItem.Click
        Try


            Dim fb As New FolderBrowserDialog()
            If Not fb.ShowDialog() = DialogResult.OK Then Return
            ' Writes the offline blocks selected in TaskControl into the chosen folder. Failures
            ' are only logged, with no dialog.
            S7BackupBlockExporter.ExportToBinaryFile(TaskControl.TaskBlockSelection.SelectedOfflineBlocks, New DirectoryInfo(fb.SelectedPath))
        Catch ex As Exception
            Log.Error(ex)
        End Try
    End Sub


    Private Sub ExportAsAwlToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ExportAsAwlToolStripMenuItem.Click
        Try


            Dim fb As New FolderBrowserDialog()
            If Not fb.ShowDialog() = DialogResult.OK Then Return
            ' Same flow as the binary export, but writes AWL files.
            S7BackupBlockExporter.ExportToAwlFile(TaskControl.TaskBlockSelection.SelectedOfflineBlocks, New DirectoryInfo(fb.SelectedPath))
        Catch ex As Exception
            Log.Error(ex)
        End Try
    End Sub

    Private Sub VersionToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles VersionToolStripMenuItem.Click
        Try
            ' Builds the Documentation folder under the application's base directory and hands the
            ' PDF path to Process.Start. Errors are only logged.
            Dim fPdf As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Documentation") & Path.DirectorySeparatorChar
            Process.Start(fPdf & "S7Backup Release Notes.pdf")
        Catch ex As Exception
            Log.Error(ex)
        End Try
    End Sub
End Class
