' Shows one selected task and keeps its child views bound to it. Setting the task rebinds the
' settings view, the block selection and the PLC panel, and subscribes to the task's backup engine
' so the tabs lock while the task is active. Toolbar buttons open dialogs to check the PLC
' connection, pick a reachable PLC or edit connection settings, then rebind the settings view.
' Handlers must come off the current engine before the task or engine is replaced and go back on
' afterwards.
Imports System.ComponentModel
Imports SeldaRio.Logging

Public Class TaskControl
    Dim Log As New Logger("TaskControl")
    Private _SelectedTask As TaskVM

    Public Property SelectedTask As TaskVM
        Set(value As TaskVM)
            ' Unsubscribe from the outgoing task's engine first; otherwise its State changes would
            ' keep toggling this panel's tabs.
            RemoveHAndlers()

            _SelectedTask = value

            AddHandlers()

            If (_SelectedTask IsNot Nothing) Then
                TaskSettingsControl.S7BackupFile = _SelectedTask.BackupFile

            Else
                TaskSettingsControl.S7BackupFile = Nothing

            End If

            TaskBlockSelection.SelectedTask = _SelectedTask
            PlcControl.SelectedTask = _SelectedTask
            EnableControls()
        End Set
        Get
            Return _SelectedTask
        End Get
    End Property


    Private Sub ErrorHandler(ex As Exception)
        Log.Error(ex)
        Dim ExceptionDialog As New SeldaRio.Forms.ExceptionDialog(ex)
        ExceptionDialog.ShowDialog(Me)
    End Sub

    Private Sub ErrorHandler(Message As String)
        MsgBox(Message)
    End Sub

    Private Sub EnableControls()
        ' PropertyChanged may arrive off the UI thread, so the call is queued onto the UI thread
        ' and this one returns.
        If InvokeRequired Then
            BeginInvoke(New MethodInvoker(AddressOf EnableControls))
            Return
        End If

        If _SelectedTask Is Nothing Then
            TabPageSettings.Enabled = False
            TabPageBackup.Enabled = False
        Else
            ' Editing is locked while a run is active, e.g. isActive True disables both tabs.
            TabPageSettings.Enabled = Not _SelectedTask.isActive
            TabPageBackup.Enabled = Not _SelectedTask.isActive

        End If
    End Sub


    Private Sub AddHandlers()
        ' With no task or no engine nothing is subscribed; RemoveHAndlers makes the same checks so
        ' the two stay paired.
        If _SelectedTask Is Nothing Then Return
        If _SelectedTask.S7BackupEngine Is Nothing Then Return
        AddHandler _SelectedTask.S7BackupEngine.PropertyChanged, AddressOf OnSelectedBackupStatusChanged
    End Sub
    Private Sub RemoveHAndlers()
        If _SelectedTask Is Nothing Then Return
        If _SelectedTask.S7BackupEngine Is Nothing Then Return
        RemoveHandler _SelectedTask.S7BackupEngine.PropertyChanged, AddressOf OnSelectedBackupStatusChanged
    End Sub

    Public Sub ShowSettingsPage()
        TabControlMain.SelectedIndex = 1
    End Sub

    Public Sub ShowBlocksPage()
        TabControlMain.SelectedIndex = 0
    End Sub
    Private Sub OnSelectedBackupStatusChanged(sender As Object, e As PropertyChangedEventArgs)
        ' Only State changes affect whether the tabs are enabled, so other property changes are
        ' ignored.
        If (e.PropertyName = "State") Then EnableControls()

    End Sub


    Private Sub ToolStripButtonCheckPLC_Click(sender As Object, e As EventArgs) Handles ToolStripButtonCheckPLC.Click
        Try

            ' With no task selected this access throws, and the catch shows it in the exception
            ' dialog.
            Dim CheckPlcConnection As New CheckPLCConnection(_SelectedTask.BackupFile.PLCConnection)
            CheckPlcConnection.ShowDialog(Me)

        Catch ex As Exception
            ErrorHandler(ex)
        End Try
    End Sub

    Private Sub ToolStripButtonFind_Click(sender As Object, e As EventArgs) Handles ToolStripButtonFind.Click
        Dim dialog As New ReachablePlcDialog
        If dialog.ShowDialog(Me) = DialogResult.OK Then
            ' Pressing OK without choosing a PLC leaves the task unchanged.
            If (dialog.SelectedPlc Is Nothing) Then Return
            ' The task rebuilds its engine, so the panel moves its handler to the new one.
            RemoveHAndlers()
            SelectedTask.S7ConnectionSettings = dialog.SelectedPlc.S7ConnectionSettings
            AddHandlers()
            TaskSettingsControl.S7BackupFile = SelectedTask.BackupFile
        End If
    End Sub

    Private Sub ToolStripButtonAdvSettings_Click(sender As Object, e As EventArgs) Handles ToolStripButtonAdvSettings.Click

        Dim propertyGridDialog As New SeldaRio.Forms.PropertyGridDialog(Me.SelectedTask.S7ConnectionSettings)
        propertyGridDialog.ShowDialog(Me)
        ' The grid edits the connection directly; rebinding shows its new values in the settings view.
        TaskSettingsControl.S7BackupFile = SelectedTask.BackupFile

    End Sub
End Class
