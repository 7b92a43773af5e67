Imports System.Globalization
Imports System.IO
Imports System.Net.Sockets
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports DotNetSiemensPLCToolBoxLibrary.DataTypes
Imports DotNetSiemensPLCToolBoxLibrary.DataTypes.Blocks.Step7V5
Imports DotNetSiemensPLCToolBoxLibrary.PLCs.S7_xxx.MC7
Imports S7_Backup
Imports SeldaRio.Localization
Imports SeldaRio.Logging
Imports SeldaRio.S7Backup
Imports Xunit

''' <summary>
''' The window program's classes (003) against the PLC stand-in, under Xvfb.
''' </summary>
Public Class S7BackupWindowTests
    Implements IClassFixture(Of PlcSimProcess)

    ''' <summary>
    ''' This is the PlcSim process shared by the class. Every connection made here points at its
    ''' Port unless a test switches it.
    ''' </summary>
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

    ''' <summary>
    ''' Gives a TaskVM whose backup file connects to the PlcSim port on loopback. Each call returns
    ''' an independent task, and several tests use a second one to read back what another task wrote
    ''' to the PLC.
    ''' </summary>
    Private Function NewTask() As TaskVM
        Dim task As New TaskVM
        task.BackupFile.PLCConnection.CpuIP = "127.0.0.1"
        task.BackupFile.PLCConnection.Port = _Sim.Port
        Return task
    End Function

    ''' <summary>
    ''' Puts the control, docked to fill, on a shown 900x600 form, so its handle and layout exist as
    ''' in the program. Disposing the returned form in Using disposes the control with it.
    ''' </summary>
    Private Shared Function Host(control As Control) As Form
        Dim form As New Form With {.Size = New Drawing.Size(900, 600)}
        control.Dock = DockStyle.Fill
        form.Controls.Add(control)
        form.Show()
        Return form
    End Function

    ''' <summary>
    ''' Item texts in display order, so the asserts see the sorting and filtering the user sees.
    ''' </summary>
    Private Shared Function Names(list As ListView) As List(Of String)
        Return list.Items.Cast(Of ListViewItem).Select(Function(i) i.Text).ToList
    End Function

    ''' <summary>
    ''' Pumps this thread's message queue every 10 ms for up to 10 s, so BeginInvoke calls, timers
    ''' and UI updates can run. The final assert fails the test if the condition never became true.
    ''' </summary>
    Private Shared Sub WaitUntil(condition As Func(Of Boolean))
        Dim timeout = Date.Now.AddSeconds(10)
        Do Until condition() OrElse Date.Now > timeout
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop
        Assert.True(condition())
    End Sub

    ''' <summary>
    ''' Runs the action while a timer on this thread hands the dialog on top to answer, as its user
    ''' would work it.
    ''' </summary>
    Private Shared Sub Answering(answer As Action(Of Form), action As Action)
        ' A Windows Forms timer ticks on this thread's message loop. While action blocks inside
        ' ShowDialog, that dialog's modal loop keeps pumping, so the ticks still arrive.
        Using timer As New Timer With {.Interval = 100}
            AddHandler timer.Tick, Sub()
                                       ' The last open form that is modal and visible is taken as
                                       ' the dialog on top.
                                       Dim dialog = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(f) f.Modal AndAlso f.Visible)
                                       ' Answered after the tick: an answer may open a dialog of its own.
                                       If dialog IsNot Nothing Then dialog.BeginInvoke(answer, dialog)
                                   End Sub
            timer.Start()
            ' Ticks keep answering every dialog that action shows, nested ones included, until
            ' action returns. Using then stops and disposes the timer.
            action()
        End Using
    End Sub

    <Fact>
    Public Sub OpenArgumentShowsTheFilesBlocksAndDroppedFileOpens()
        ' All blocks are uploaded and saved, so there is a real file to open.
        Dim task = NewTask()
        task.S7BackupEngine.UploadAll()
        Dim name = Path.Combine(Path.GetTempPath, Guid.NewGuid.ToString & ".s7bak")
        task.Save(name)
        ' The command line and the trace listeners are process-wide, so their current state is
        ' kept and restored in Finally.
        Dim args = Environment.GetCommandLineArgs
        Dim listeners = Trace.Listeners.Cast(Of TraceListener).ToList
        ' The arguments are set before New Main, because the asserts right after construction
        ' expect the file to be open already.
        mono_runtime_set_main_args(2, {"S7 Backup.exe", "-open=" & name})
        Try
            Using window As New Main
                Assert.Equal("S7 Backup (" & name & ")", window.Text)
                ' No PLC was read, so the online list stays empty. The offline list shows the
                ' file's blocks in the order given.
                Assert.Empty(window.TaskControl.TaskBlockSelection.ListViewOnlineBlocks.Items)
                Assert.Equal({"DB1", "DB2", "FB1", "FC1", "FC10", "FC2", "OB1", "SDB0", "SDB1", "SDB7", "MB0-MB255"}, Names(window.TaskControl.TaskBlockSelection.ListViewOfflineBlocks))

                ' New empties the window; a file dropped on it opens again.
                window.NewToolStripMenuItem.PerformClick()
                Assert.Equal("S7 Backup", window.Text)
                Assert.Empty(window.TaskControl.TaskBlockSelection.ListViewOfflineBlocks.Items)
                Dim drop As New DragEventArgs(New DataObject(DataFormats.FileDrop, {name}), 0, 0, 0, DragDropEffects.Copy, DragDropEffects.None)
                ' OnDragDrop is protected, so reflection calls it with a file-drop payload, the
                ' way a drop on the window raises it.
                GetType(Form).GetMethod("OnDragDrop", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(window, {drop})
                Assert.Equal("S7 Backup (" & name & ")", window.Text)
                Assert.Equal(11, window.TaskControl.TaskBlockSelection.ListViewOfflineBlocks.Items.Count)
            End Using
        Finally
            ' The real arguments are restored, and every listener added during the test is removed
            ' so it stops receiving trace output from other tests.
            mono_runtime_set_main_args(args.Length, args)
            For Each listener In Trace.Listeners.Cast(Of TraceListener).Except(listeners).ToList
                Trace.Listeners.Remove(listener)
            Next
        End Try
    End Sub

    <Fact>
    Public Sub SaveRemembersTheOpenedFile()
        Dim name = Path.Combine(Path.GetTempPath, Guid.NewGuid.ToString & ".s7bak")
        NewTask().Save(name)
        ' LastConfigFile is a user setting of the whole process. Its value is kept and put back in
        ' Finally.
        Dim last = S7_Backup.My.MySettings.Default.LastConfigFile
        Try
            Using window As New Main
                Dim drop As New DragEventArgs(New DataObject(DataFormats.FileDrop, {name}), 0, 0, 0, DragDropEffects.Copy, DragDropEffects.None)
                GetType(Form).GetMethod("OnDragDrop", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(window, {drop})
                window.SaveToolStripMenuItem.PerformClick()
                ' Saving a file opened by drop must record that file as the last one.
                Assert.Equal(name, S7_Backup.My.MySettings.Default.LastConfigFile)
            End Using
        Finally
            S7_Backup.My.MySettings.Default.LastConfigFile = last
        End Try
    End Sub

    <Fact>
    Public Sub UploadSelectedOnlineBlockThroughTheProgressDialog()
        Dim selection As New TaskBlockSelection With {.SelectedTask = NewTask()}
        Using Host(selection)
            ' Refresh reads the online blocks in the background and stays disabled until the read
            ' ends, so waiting for Enabled waits for the list.
            selection.ToolStripButtonRefresh.PerformClick()
            WaitUntil(Function() selection.ToolStripButtonRefresh.Enabled)
            Assert.Contains("FC10", Names(selection.ListViewOnlineBlocks))
            For Each item As ListViewItem In selection.ListViewOnlineBlocks.Items
                ' Exactly FC10 and DB1 end up selected, and every other item is deselected.
                item.Selected = item.Text = "FC10" OrElse item.Text = "DB1"
            Next
            ' The button returns once the progress dialog has closed at the end of the run.
            selection.ButtonUpload.PerformClick()
            Assert.Equal(S7BackupProcessor.RunningState.Completed, selection.SelectedTask.S7BackupEngine.State)
            ' The offline order is not asserted, so the names are sorted descending first: "FC10"
            ' comes before "DB1".
            Assert.Equal({"FC10", "DB1"}, Names(selection.ListViewOfflineBlocks).OrderByDescending(Function(n) n))
        End Using
    End Sub

    <Fact>
    Public Sub DownloadAllWritesTheChangedBackupToThePlc()
        Dim task = NewTask()
        Using Host(New TaskControl With {.SelectedTask = task})
            ' Eight marker bytes and FC1 are uploaded through the task while the TaskControl is
            ' shown.
            task.DoUpload({New S7MarkerData(0, 8), New S7CodeBlockData(1, PLCBlockType.FC)})
            Dim markers = task.GetOfflineBlocks.OfType(Of S7MarkerData).Single
            Dim bytes = Convert.FromBase64String(markers.Data)
            ' Byte 5 (MB5) is set to 77, so the download writes a visible change.
            bytes(5) = 77
            markers.Data = Convert.ToBase64String(bytes)
            task.DoDownloadAll()
            Assert.Equal(S7BackupProcessor.RunningState.Completed, task.S7BackupEngine.State)

            ' A separate task reads the markers back from the PLC, so the check proves the write
            ' and not the local copy.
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
            ' Clicking turns the check off. That hides the data blocks from the offline list,
            ' while code blocks such as FC1 stay.
            selection.DatablockCurrentDataToolStripMenuItem.PerformClick()
            Assert.False(selection.DatablockCurrentDataToolStripMenuItem.Checked)
            Assert.DoesNotContain("DB1", Names(selection.ListViewOfflineBlocks))
            Assert.Contains("FC1", Names(selection.ListViewOfflineBlocks))

            ' OnColumnClick is protected, so reflection raises it. Column 0 sorts by name with
            ' numbers in order, giving FC1, FC2, FC10 where plain string order would give FC1,
            ' FC10, FC2.
            GetType(ListView).GetMethod("OnColumnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(selection.ListViewOfflineBlocks, {New ColumnClickEventArgs(0)})
            Dim functions = Names(selection.ListViewOfflineBlocks).Where(Function(n) n.StartsWith("FC")).ToList
            Assert.Equal({"FC1", "FC2", "FC10"}, functions)
        End Using
    End Sub

    <Fact>
    Public Sub FilterClickedBeforeATaskIsAssignedFlipsItsCheck()
        Dim selection As New TaskBlockSelection
        Using Host(selection)
            ' With no task assigned there is nothing to filter, but the click must still flip the
            ' check.
            selection.DatablockCurrentDataToolStripMenuItem.PerformClick()
            Assert.False(selection.DatablockCurrentDataToolStripMenuItem.Checked)
        End Using
    End Sub

    <Fact>
    Public Sub ViewShowsDataBlockRowsCodeBlockAwlAndOtherBlocksAsBytes()
        Dim task = NewTask()
        ' One data block, one code block and the HW block, each of which opens a different viewer.
        task.S7BackupEngine.Upload({New S7DataBlockData(1), New S7CodeBlockData(1, PLCBlockType.FC), New S7HWBlockData(0)})
        ' The raw bytes of each block in upload order, used to build the expected views
        ' independently of the dialogs.
        Dim bytes = task.GetOfflineBlocks.Select(Function(b) Convert.FromBase64String(b.Data)).ToList
        Dim selection As New TaskBlockSelection With {.SelectedTask = task}
        Using Host(selection)
            ' Viewing one item at a time opens one dialog per block. The item is deselected again
            ' so that the next click views only the next block.
            For Each item As ListViewItem In selection.ListViewOfflineBlocks.Items
                item.Selected = True
                selection.ViewToolStripMenuItem.PerformClick()
                item.Selected = False
            Next
            ' Single proves that each viewer opened exactly once, and Using closes all three.
            Using db = Application.OpenForms.OfType(Of DBViewDialog).Single, awl = Application.OpenForms.OfType(Of AwlViewDialog).Single, binary = Application.OpenForms.OfType(Of BinaryViewDialog).Single
                ' The TreeGridView holds a DataGridView whose rows appear later, so the code waits
                ' for rows beyond the first two.
                Dim grid = db.TreeGridView.Controls.OfType(Of DataGridView).Single
                WaitUntil(Function() grid.Rows.Count > 2)
                ' Below the block and its STRUCT: name, type, current and initial value of each row.
                Dim rows = CType(MC7Converter.GetAWLBlock(bytes(0), 0), S7DataBlock).Structure.Children.Cast(Of S7DataRow)
                ' Each expected row is compared with the first four cell values of its grid row,
                ' in order.
                Assert.Equal(rows.Select(Function(r) New Object() {r.Name, r.DataTypeAsString, r.Value, r.StartValue}),
                             grid.Rows.Cast(Of DataGridViewRow).Skip(2).Select(Function(r) r.Cells.Cast(Of DataGridViewCell).Take(4).Select(Function(c) c.Value).ToArray))
                ' The code-block viewer must show exactly the text the converter gives for the
                ' block's bytes.
                Assert.Equal(MC7Converter.GetAWLBlock(bytes(1), 0).ToString, awl.Awl)
                ' The binary view writes bytes as hex without leading zeros, separated by tabs,
                ' after the offset "0:" and a bar. A byte 0x0A, for example, shows as "A". The
                ' first 10 bytes of the HW block are checked.
                Assert.Contains("0:" & vbTab & "|" & vbTab & String.Join(vbTab, bytes(2).Take(10).Select(Function(b) b.ToString("X"))), binary.TextBox.Text)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub DataBlockViewMadeWithTheBlockShowsItsColumnsReadOnly()
        Dim task = NewTask()
        task.S7BackupEngine.Upload({New S7DataBlockData(1)})
        ' The view is built straight from the parsed DB1, without the selection control.
        Using db As New DBViewDialog(CType(MC7Converter.GetAWLBlock(Convert.FromBase64String(task.GetOfflineBlocks.Single.Data), 0), S7DataBlock))
            db.Show()
            Dim grid = db.TreeGridView.Controls.OfType(Of DataGridView).Single
            WaitUntil(Function() grid.Rows.Count > 2)
            ' Five columns in this order, and the whole grid is read-only.
            Assert.Equal({"Name", "Type", "Current", "Initial", "Address"}, grid.Columns.Cast(Of DataGridViewColumn).Select(Function(c) c.HeaderText))
            Assert.True(grid.ReadOnly)
        End Using
    End Sub

    <Fact>
    Public Sub CheckPlcConnectionReportsOkOrTheFailureWithItsException()
        Dim control As New TaskControl With {.SelectedTask = NewTask()}
        Using Host(control)
            Dim messages As New List(Of String)
            Dim failure As Object = Nothing
            Dim details As Form = Nothing
            ' One answer handles every dialog. A form that is not a CheckPLCConnection is the
            ' details window, so its PropertyGrid object is taken and it is closed. A failure
            ' opens the details once, and OK records the shown message.
            Dim answer = Sub(dialog As Form)
                             Dim check = TryCast(dialog, CheckPLCConnection)
                             If check Is Nothing Then
                                 ' The details of the failure.
                                 failure = dialog.Controls.OfType(Of PropertyGrid).Single.SelectedObject
                                 details = dialog
                                 dialog.Close()
                             ElseIf check.ButtonDetail.Visible AndAlso failure Is Nothing Then
                                 check.ButtonDetail.PerformClick()
                             ElseIf check.ButtonOK.Visible Then
                                 messages.Add(check.TextBoxMessage.Text)
                                 check.ButtonOK.PerformClick()
                             End If
                         End Sub
            ' The first check runs against the PlcSim port and succeeds.
            Answering(answer, AddressOf control.ToolStripButtonCheckPLC.PerformClick)
            ' The second check uses a port nothing listens on, so it fails.
            control.SelectedTask.BackupFile.PLCConnection.Port = PlcSimProcess.FreePort
            Answering(answer, AddressOf control.ToolStripButtonCheckPLC.PerformClick)
            Assert.Equal({"The connection to the PLC is OK.", "The connection to the PLC failed."}, messages)
            ' The details window shows the exception object itself, here the SocketException of
            ' the refused connection.
            Assert.IsType(Of SocketException)(failure)
            ' The details window must be disposed once closed, not only hidden.
            Assert.True(details.IsDisposed)
        End Using
    End Sub

    <Fact>
    Public Sub FoundPlcChosenTakesOverTheConnectionAndItsRunsLockTheSettings()
        ' Settings is shared by every find dialog of the process, so it is set before the dialog
        ' opens: the PlcSim port, with every non-loopback adapter excluded.
        ReachablePlcDialog.Settings = New S7ReachablePLCScannerSettings With {.Port = _Sim.Port}
        For Each nic In S7ReachablePLCScanner.GetAvailableNiCs.Where(Function(n) n.NetworkInterfaceType <> Net.NetworkInformation.NetworkInterfaceType.Loopback)
            ReachablePlcDialog.Settings.NicIdExcludeList.Add(nic.Id)
        Next
        Dim control As New TaskControl With {.SelectedTask = NewTask()}
        ' The task starts on a wrong port, so taking over the found PLC's port can be seen.
        control.SelectedTask.BackupFile.PLCConnection.Port = PlcSimProcess.FreePort
        Using Host(control)
            Dim searched = False
            ' The first tick starts the search. Later ticks wait until Search is enabled again,
            ' which means the scan has ended and the first PLC is selected, and then press OK.
            Answering(Sub(dialog)
                          Dim find = CType(dialog, ReachablePlcDialog)
                          If Not searched Then
                              searched = True
                              find.ButtonSearch.PerformClick()
                          ElseIf find.ButtonSearch.Enabled Then
                              find.ButtonOK.PerformClick()
                          End If
                      End Sub, AddressOf control.ToolStripButtonFind.PerformClick)
            Assert.Equal(_Sim.Port, control.SelectedTask.BackupFile.PLCConnection.Port)
            Dim locked As New List(Of Boolean)
            ' Each processor change records whether the settings tab was disabled at that moment.
            ' At least one change during the run must have seen it locked.
            AddHandler control.SelectedTask.S7BackupEngine.PropertyChanged, Sub() locked.Add(Not control.TabPageSettings.Enabled)
            control.SelectedTask.S7BackupEngine.Upload({New S7MarkerData(0, 8)})
            Assert.Contains(True, locked)
        End Using
    End Sub

    <Fact>
    Public Sub CheckPlcConnectionAbortReturnsWithoutWaitingForThePlc()
        Dim control As New TaskControl With {.SelectedTask = NewTask()}
        ' A PLC that takes the connection but never answers: the check waits for the answer timeout.
        Dim silent As New TcpListener(Net.IPAddress.Loopback, 0)
        silent.Start()
        control.SelectedTask.BackupFile.PLCConnection.Port = CType(silent.LocalEndpoint, Net.IPEndPoint).Port
        Using Host(control)
            Dim watch = Stopwatch.StartNew
            Answering(Sub(dialog)
                          Dim check = CType(dialog, CheckPLCConnection)
                          ' Abort is pressed while the check waits, and OK once a result is shown.
                          Dim button = If(check.ButtonAbort.Visible, check.ButtonAbort, check.ButtonOK)
                          button.PerformClick()
                      End Sub, AddressOf control.ToolStripButtonCheckPLC.PerformClick)
            ' The whole check, abort included, must return within 3 s of the click.
            Assert.InRange(watch.Elapsed, TimeSpan.Zero, TimeSpan.FromSeconds(3))
        End Using
        ' The listener is stopped only after the window has closed, so the connection stays open
        ' for the whole check.
        silent.Stop()
    End Sub

    <Fact>
    Public Sub PlcTabStopsThePlcAfterYesAndStartsItAgain()
        Dim plc As New PLCControl
        Using Host(plc)
            ' Assigning the task starts the tab's state reads, and the PLC is first reported
            ' Running.
            plc.SelectedTask = NewTask()
            WaitUntil(Function() plc.LabelPLCState.Text = "Running")
            ' Stop asks for confirmation, and Yes is clicked in that question.
            Answering(Sub(question) question.Controls.OfType(Of Button).Single(Function(b) b.Text = "Yes").PerformClick(), AddressOf plc.ButtonStopPlc.PerformClick)
            ' Panel1 enabled again shows that the stop command has finished.
            WaitUntil(Function() plc.LabelPLCState.Text = "Stopped" AndAlso plc.Panel1.Enabled)
            plc.ButtonStartPlc.PerformClick()
            WaitUntil(Function() plc.LabelPLCState.Text = "Running")
        End Using
    End Sub

    <Fact>
    Public Sub PlcTabHiddenWhileAStateReadWaitsReadsNoMore()
        Dim plc As New PLCControl
        Using Host(plc)
            plc.SelectedTask = NewTask()
            WaitUntil(Function() plc.LabelPLCState.Text = "Running")
            ' The next read is done and waits for this thread to show its state.
            Threading.Thread.Sleep(1500)
            ' Once the tab is hidden it must read no more. A second task stops the PLC for 2.5 s.
            ' Had the tab read during that time, the label would show Stopped, so Running at the
            ' end shows it did not.
            plc.Hide()
            Dim other = NewTask()
            other.StopPlc()
            Dim later = Date.Now.AddSeconds(2.5)
            WaitUntil(Function() Date.Now > later)
            other.StartPlc()
            Assert.Equal("Running", plc.LabelPLCState.Text)
        End Using
    End Sub

    <Fact>
    Public Sub PlcTabShowsWhyStartFailed()
        Dim plc As New PLCControl
        Dim task = NewTask()
        ' Nothing listens at this port, so starting the PLC fails.
        task.BackupFile.PLCConnection.Port = PlcSimProcess.FreePort
        Using Host(plc)
            plc.SelectedTask = task
            Dim message As String = Nothing
            Answering(Sub(dialog)
                          ' The error dialog holds exactly one Label with the failure text, and
                          ' its AcceptButton closes it.
                          message = dialog.Controls.OfType(Of Label).Single.Text
                          CType(dialog.AcceptButton, Button).PerformClick()
                      End Sub,
                      Sub()
                          plc.ButtonStartPlc.PerformClick()
                          ' The start click returns before the error dialog appears, so the action
                          ' keeps pumping until the dialog has been answered.
                          WaitUntil(Function() message IsNot Nothing)
                      End Sub)
            ' The text shown is the socket's own error message, not a wrapped one.
            Assert.Equal("Connection refused", message)
        End Using
    End Sub

    <Fact>
    Public Sub LanguageGermanChangesTheTextsAndAboutShowsNameAndVersion()
        Dim texts As New List(Of String)
        Dim about As New List(Of String)
        ' The program runs as started, on a thread of its own: as the entry assembly, it gives the
        ' About dialog its name and version and the language dialog its languages.
        Dim program As New Threading.Thread(Sub() AppDomain.CurrentDomain.ExecuteAssembly(GetType(Main).Assembly.Location)) With {.IsBackground = True}
        program.Start()
        Try
            Dim window As Main = Nothing
            WaitUntil(Function()
                          ' The window is made on the program thread and is found once it is among
                          ' the open forms.
                          window = Application.OpenForms.OfType(Of Main).FirstOrDefault
                          Return window IsNot Nothing
                      End Function)
            ' The menu clicks and dialogs must run on the window's own thread, so the whole
            ' exchange is posted there with BeginInvoke, timer included.
            Dim done = window.BeginInvoke(Sub()
                                              Answering(Sub(dialog)
                                                            Dim cultures = TryCast(dialog, CultureSelectionDialog)
                                                            If cultures Is Nothing Then
                                                                about.AddRange(dialog.Controls.Cast(Of Control).SelectMany(Function(c) c.Controls.Cast(Of Control)).Select(Function(c) c.Text))
                                                            Else
                                                                Dim list = cultures.Controls.OfType(Of ListBox).Single
                                                                ' German ("de") is picked from the offered cultures.
                                                                ' Any other dialog is the About box, whose nested
                                                                ' control texts are collected.
                                                                list.SelectedItem = list.Items.Cast(Of CultureInfo).FirstOrDefault(Function(c) c.Name = "de")
                                                            End If
                                                            CType(dialog.AcceptButton, Button).PerformClick()
                                                        End Sub,
                                                        Sub()
                                                            ' Language comes first, then About, each answered by
                                                            ' the timer. The texts below are read after both
                                                            ' dialogs have closed.
                                                            window.LanguageToolStripMenuItem.PerformClick()
                                                            window.AboutToolStripMenuItem.PerformClick()
                                                        End Sub)
                                              texts.AddRange({window.FileToolStripMenuItem.Text, window.TaskControl.TabPageSettings.Text})
                                              window.Close()
                                          End Sub)
            ' Waits up to 30 s for the posted work. EndInvoke then rethrows any exception it
            ' raised on the program thread.
            Assert.True(done.AsyncWaitHandle.WaitOne(30000))
            window.EndInvoke(done)
            ' Closing Main ends the program's message loop, so its thread must finish.
            Assert.True(program.Join(10000))
        Finally
            ' The default UI culture is reset so that later tests do not inherit the chosen
            ' language.
            CultureInfo.DefaultThreadCurrentUICulture = Nothing
        End Try
        Assert.Equal({"&Datei", "Einstellungen"}, texts)
        Assert.Contains("S7 Backup", about)
        ' About must show "Version " followed by the assembly's full version.
        Assert.Contains("Version " & GetType(Main).Assembly.GetName.Version.ToString, about)
    End Sub

    <Fact>
    Public Sub LoggedMessageIsShownAndCountedUntilCleared()
        Using window As New Main
            window.Show()
            Dim bar = window.MessageLogView.Controls.OfType(Of ToolStrip).Single
            Dim list = window.MessageLogView.Controls.OfType(Of ListView).Single
            ' The view is cleared first, because messages logged earlier in the process may
            ' already be listed.
            Dim clear = bar.Items.Cast(Of ToolStripItem).Single(Function(i) i.Text = "Clear")
            clear.PerformClick()
            ' The message shows as the logger name, a colon and the formatted text: {0} with 3
            ' gives "PLC: Valve 3 open".
            Dim log As New Logger("PLC")
            log.Warning("Valve {0} open", 3)
            ' Single with no wait: the logged warning appears in the list at once.
            Dim item = list.Items.Cast(Of ListViewItem).Single
            Assert.Equal({"Warning", "PLC: Valve 3 open"}, {item.SubItems(1).Text, item.SubItems(2).Text})
            Assert.Contains("1 messages", bar.Items.Cast(Of ToolStripItem).Select(Function(i) i.Text))
            clear.PerformClick()
            Assert.Empty(list.Items)
            Assert.Contains("0 messages", bar.Items.Cast(Of ToolStripItem).Select(Function(i) i.Text))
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
            ' Binary export writes every selected block as NAME.bin. AWL export writes only OB1
            ' and DB2, so the marker range gets no .awl file.
            S7BackupBlockExporter.ExportToBinaryFile(selection.SelectedOfflineBlocks, folder)
            S7BackupBlockExporter.ExportToAwlFile(selection.SelectedOfflineBlocks, folder)
            ' An ordinal sort keeps the expected order the same whatever the current culture.
            Assert.Equal({"DB2.awl", "DB2.bin", "MB0-MB3.bin", "OB1.awl", "OB1.bin"}, folder.GetFiles.Select(Function(f) f.Name).OrderBy(Function(n) n, StringComparer.Ordinal))
            ' OB1 was uploaded first, so it is the first offline block.
            Dim ob1 = Convert.FromBase64String(task.GetOfflineBlocks.First.Data)
            Assert.Equal(ob1, File.ReadAllBytes(Path.Combine(folder.FullName, "OB1.bin")))
            Assert.Equal(MC7Converter.GetAWLBlock(ob1, 0).ToString, File.ReadAllText(Path.Combine(folder.FullName, "OB1.awl")))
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
            ' Text typed into the spinner's inner text box does not change its Value until the
            ' spinner validates, and moving focus triggers that.
            rack.Controls.OfType(Of TextBox).Single.Text = "1"
            settings.PlcConnectionSettings1.NumericUpDownCPUSlot.Focus()
            Dim name = Path.Combine(Path.GetTempPath, Guid.NewGuid.ToString & ".s7bak")
            task.Save(name)
            ' The typed 1 must have reached the connection by the time the file is saved.
            Assert.Equal(1, S7BackupFile.LoadNew(name).PLCConnection.CpuRack)
        End Using
    End Sub

    <Fact>
    Public Sub PortTypedAbove65535IsHeldAtTheLargestPort()
        Dim task = NewTask()
        Dim settings As New TaskSettingsControl With {.S7BackupFile = task.BackupFile}
        Using Host(settings)
            ' The TCP fields live in a TcpSettingsControl inside the connection group box.
            Dim port = settings.PlcConnectionSettings1.GroupBoxConnectionSettings.Controls.OfType(Of TcpSettingsControl).Single.NumericUpDownPort
            port.Focus()
            ' 70000 is above the spinner's maximum, so leaving the field clamps it to 65535, and
            ' that value reaches the connection.
            port.Controls.OfType(Of TextBox).Single.Text = "70000"
            settings.PlcConnectionSettings1.NumericUpDownCPUSlot.Focus()
            Assert.Equal(65535, task.BackupFile.PLCConnection.Port)
        End Using
    End Sub

    <Fact>
    Public Sub ConnectionTypeChangeReleasesTheFieldsItReplaces()
        Dim settings As New TaskSettingsControl With {.S7BackupFile = NewTask().BackupFile}
        Dim view = settings.PlcConnectionSettings1
        Dim released As New List(Of Control)
        Using Host(settings)
            ' Controls(0) is the field control shown for the first connection type, before any
            ' switch.
            released.Add(view.GroupBoxConnectionSettings.Controls(0))
            ' Index 1 swaps in the MPI fields and index 0 swaps back. Each swap must dispose the
            ' control it replaces.
            view.ComboBoxConnectinType.SelectedIndex = 1
            Dim mpi = view.GroupBoxConnectionSettings.Controls.OfType(Of MpiSettingsControl).Single
            ' The tooltip shows the MPI control was set up with its texts before it is released.
            Assert.Equal("Station address on the MPI bus", mpi.ToolTip.GetToolTip(mpi.NumericUpDownLoaclMPI))
            released.Add(mpi)
            view.ComboBoxConnectinType.SelectedIndex = 0
            Assert.All(released, Sub(c) Assert.True(c.IsDisposed))
        End Using
        ' Neither they nor the closed settings view are still called on a change of language.
        released.Add(view)
        ' The shared UICultureChanged event is read through its private backing field. Any handler
        ' whose target is a released control would keep that control alive and be called on the
        ' next language change.
        Dim handlers = CType(GetType(UICultureChanger).GetField("UICultureChangedEvent", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).GetValue(Nothing), [Delegate])
        Assert.Empty(If(handlers?.GetInvocationList, {}).Where(Function(h) released.Contains(TryCast(h.Target, Control))))
    End Sub

    <Fact>
    Public Sub TimeoutFieldStaysAfterALanguageChangeWhileHidden()
        ' TimeoutVisible set to True shows the timeout field.
        Dim view As New PlcConnectionSettings With {.TimeoutVisible = True}
        Using form = Host(view)
            form.Hide()
            ' Changing to the current culture still raises the language change while the form is
            ' hidden. The default culture is reset right after so later tests keep theirs.
            UICultureChanger.ChangeUICulture(CultureInfo.CurrentUICulture)
            CultureInfo.DefaultThreadCurrentUICulture = Nothing
            form.Show()
            ' The field must be visible again once the form is shown.
            Assert.True(view.NumericUpDownTimeout.Visible)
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
        ' A second PlcSim process on a port of its own. The task switches to it while its
        ' connection to the first is still open.
        Using other As New PlcSimProcess
            task.BackupFile.PLCConnection.Port = other.Port
            ' The download must reach the new port and not use the connection left open to the
            ' first process.
            task.S7BackupEngine.Download({markers})
            Dim check = NewTask()
            check.BackupFile.PLCConnection.Port = other.Port
            ' A separate task reads MB6 back from the second process to confirm the write landed
            ' there.
            check.S7BackupEngine.Upload({New S7MarkerData(0, 8)})
            Assert.Equal(66, Convert.FromBase64String(check.GetOfflineBlocks.Single.Data)(6))
        End Using
    End Sub
End Class
