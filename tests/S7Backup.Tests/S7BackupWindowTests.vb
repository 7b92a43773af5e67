Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports DotNetSiemensPLCToolBoxLibrary.DataTypes
Imports S7_Backup
Imports SeldaRio.S7Backup
Imports Xunit

''' <summary>
''' The window program's classes (003) against the PLC stand-in, under Xvfb.
''' </summary>
Public Class S7BackupWindowTests
    Implements IClassFixture(Of PlcSimProcess)

    Private ReadOnly _Sim As PlcSimProcess

    Public Sub New(sim As PlcSimProcess)
        _Sim = sim
    End Sub

    ''' <summary>
    ''' Mono's own call to set the command line the program sees, as a start with arguments does.
    ''' </summary>
    <DllImport("__Internal")>
    Private Shared Function mono_runtime_set_main_args(argc As Integer, argv As String()) As Integer
    End Function

    Private Function NewTask() As TaskVM
        Dim task As New TaskVM
        task.BackupFile.PLCConnection.CpuIP = "127.0.0.1"
        task.BackupFile.PLCConnection.Port = _Sim.Port
        Return task
    End Function

    Private Shared Function Host(control As Control) As Form
        Dim form As New Form With {.Size = New Drawing.Size(900, 600)}
        control.Dock = DockStyle.Fill
        form.Controls.Add(control)
        form.Show()
        Return form
    End Function

    Private Shared Function Names(list As ListView) As List(Of String)
        Return list.Items.Cast(Of ListViewItem).Select(Function(i) i.Text).ToList
    End Function

    <Fact>
    Public Sub OpenArgumentShowsTheFilesBlocksAndDroppedFileOpens()
        Dim task = NewTask()
        task.S7BackupEngine.UploadAll()
        Dim name = Path.Combine(Path.GetTempPath, Guid.NewGuid.ToString & ".s7bak")
        task.Save(name)
        Dim args = Environment.GetCommandLineArgs
        Dim listeners = Trace.Listeners.Cast(Of TraceListener).ToList
        mono_runtime_set_main_args(2, {"S7 Backup.exe", "-open=" & name})
        Try
            Using window As New Main
                Assert.Equal("S7 Backup (" & name & ")", window.Text)
                Assert.Empty(window.TaskControl.TaskBlockSelection.ListViewOnlineBlocks.Items)
                Assert.Equal({"DB1", "DB2", "FB1", "FC1", "FC10", "FC2", "OB1", "SDB0", "SDB1", "SDB7", "MB0-MB255"}, Names(window.TaskControl.TaskBlockSelection.ListViewOfflineBlocks))

                ' New empties the window; a file dropped on it opens again.
                window.NewToolStripMenuItem.PerformClick()
                Assert.Equal("S7 Backup", window.Text)
                Assert.Empty(window.TaskControl.TaskBlockSelection.ListViewOfflineBlocks.Items)
                Dim drop As New DragEventArgs(New DataObject(DataFormats.FileDrop, {name}), 0, 0, 0, DragDropEffects.Copy, DragDropEffects.None)
                GetType(Form).GetMethod("OnDragDrop", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(window, {drop})
                Assert.Equal("S7 Backup (" & name & ")", window.Text)
                Assert.Equal(11, window.TaskControl.TaskBlockSelection.ListViewOfflineBlocks.Items.Count)
            End Using
        Finally
            mono_runtime_set_main_args(args.Length, args)
            For Each listener In Trace.Listeners.Cast(Of TraceListener).Except(listeners).ToList
                Trace.Listeners.Remove(listener)
            Next
        End Try
    End Sub

    <Fact>
    Public Sub UploadSelectedOnlineBlockThroughTheProgressDialog()
        Dim selection As New TaskBlockSelection With {.SelectedTask = NewTask()}
        Using Host(selection)
            selection.ToolStripButtonRefresh.PerformClick()
            Do Until selection.ToolStripButtonRefresh.Enabled
                Application.DoEvents()
            Loop
            Assert.Contains("FC10", Names(selection.ListViewOnlineBlocks))
            For Each item As ListViewItem In selection.ListViewOnlineBlocks.Items
                item.Selected = item.Text = "FC10" OrElse item.Text = "DB1"
            Next
            ' The button returns once the progress dialog has closed at the end of the run.
            selection.ButtonUpload.PerformClick()
            Assert.Equal(S7BackupProcessor.RunningState.Completed, selection.SelectedTask.S7BackupEngine.State)
            Assert.Equal({"FC10", "DB1"}, Names(selection.ListViewOfflineBlocks).OrderByDescending(Function(n) n))
        End Using
    End Sub

    <Fact>
    Public Sub DownloadAllWritesTheChangedBackupToThePlc()
        Dim task = NewTask()
        Using Host(New TaskControl With {.SelectedTask = task})
            task.DoUpload({New S7MarkerData(0, 8), New S7CodeBlockData(1, PLCBlockType.FC)})
            Dim markers = task.GetOfflineBlocks.OfType(Of S7MarkerData).Single
            Dim bytes = Convert.FromBase64String(markers.Data)
            bytes(5) = 77
            markers.Data = Convert.ToBase64String(bytes)
            task.DoDownloadAll()
            Assert.Equal(S7BackupProcessor.RunningState.Completed, task.S7BackupEngine.State)

            Dim check = NewTask()
            check.S7BackupEngine.Upload({New S7MarkerData(0, 8)})
            Assert.Equal(77, Convert.FromBase64String(check.GetOfflineBlocks.Single.Data)(5))
        End Using
    End Sub

    <Fact>
    Public Sub FilterHidesDataBlocksAndSortPutsFC2BeforeFC10()
        Dim task = NewTask()
        task.S7BackupEngine.UploadAll()
        Dim selection As New TaskBlockSelection With {.SelectedTask = task}
        Using Host(selection)
            Assert.Contains("DB1", Names(selection.ListViewOfflineBlocks))
            selection.DatablockCurrentDataToolStripMenuItem.PerformClick()
            Assert.False(selection.DatablockCurrentDataToolStripMenuItem.Checked)
            Assert.DoesNotContain("DB1", Names(selection.ListViewOfflineBlocks))
            Assert.Contains("FC1", Names(selection.ListViewOfflineBlocks))

            GetType(ListView).GetMethod("OnColumnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(selection.ListViewOfflineBlocks, {New ColumnClickEventArgs(0)})
            Dim functions = Names(selection.ListViewOfflineBlocks).Where(Function(n) n.StartsWith("FC")).ToList
            Assert.Equal({"FC1", "FC2", "FC10"}, functions)
        End Using
    End Sub

    <Fact>
    Public Sub ExportWritesTheSelectedOfflineBlocks()
        Dim task = NewTask()
        task.S7BackupEngine.Upload({New S7CodeBlockData(1, PLCBlockType.OB), New S7DataBlockData(2), New S7MarkerData(0, 4)})
        Dim selection As New TaskBlockSelection With {.SelectedTask = task}
        Using Host(selection)
            For Each item As ListViewItem In selection.ListViewOfflineBlocks.Items
                item.Selected = True
            Next
            Dim folder = Directory.CreateDirectory(Path.Combine(Path.GetTempPath, Guid.NewGuid.ToString))
            S7BackupBlockExporter.ExportToBinaryFile(selection.SelectedOfflineBlocks, folder)
            S7BackupBlockExporter.ExportToAwlFile(selection.SelectedOfflineBlocks, folder)
            Assert.Equal({"DB2.awl", "DB2.bin", "MB0-MB3.bin", "OB1.awl", "OB1.bin"}, folder.GetFiles.Select(Function(f) f.Name).OrderBy(Function(n) n, StringComparer.Ordinal))
            Assert.Equal(Convert.FromBase64String(task.GetOfflineBlocks.First.Data), File.ReadAllBytes(Path.Combine(folder.FullName, "OB1.bin")))
            Assert.StartsWith("ORGANIZATION_BLOCK OB 1", File.ReadAllText(Path.Combine(folder.FullName, "OB1.awl")))
        End Using
    End Sub

    <Fact>
    Public Sub DigitTypedInARackFieldIsInTheSavedFile()
        Dim task = NewTask()
        Dim settings As New TaskSettingsControl With {.S7BackupFile = task.BackupFile}
        Using Host(settings)
            Dim rack = settings.PlcConnectionSettings1.NumericUpDownCPURack
            ' A 1 typed over the shown 0, then the next field is entered.
            rack.Focus()
            rack.Controls.OfType(Of TextBox).Single.Text = "1"
            settings.PlcConnectionSettings1.NumericUpDownCPUSlot.Focus()
            Dim name = Path.Combine(Path.GetTempPath, Guid.NewGuid.ToString & ".s7bak")
            task.Save(name)
            Assert.Equal(1, S7BackupFile.LoadNew(name).PLCConnection.CpuRack)
        End Using
    End Sub

    <Fact>
    Public Sub DownloadAfterAPortChangeReachesThePlcAtTheNewPort()
        Dim task = NewTask()
        task.S7BackupEngine.Upload({New S7MarkerData(0, 8)})
        Dim markers = task.GetOfflineBlocks.Single
        Dim bytes = Convert.FromBase64String(markers.Data)
        bytes(6) = 66
        markers.Data = Convert.ToBase64String(bytes)
        ' The PLC tab's state read leaves the connection to the first PLC open.
        task.GetCpuStatus()
        Using other As New PlcSimProcess
            task.BackupFile.PLCConnection.Port = other.Port
            task.S7BackupEngine.Download({markers})
            Dim check = NewTask()
            check.BackupFile.PLCConnection.Port = other.Port
            check.S7BackupEngine.Upload({New S7MarkerData(0, 8)})
            Assert.Equal(66, Convert.FromBase64String(check.GetOfflineBlocks.Single.Data)(6))
        End Using
    End Sub
End Class
