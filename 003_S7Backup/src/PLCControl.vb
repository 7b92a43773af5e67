' A user control that shows the CPU status of the selected task's PLC and lets the user start or
' stop the PLC or compress its memory. A one-shot timer polls the status off the UI thread. It
' rearms itself only after a successful read and only while the control is visible. Showing the
' control or assigning a task starts polling, and hiding the control stops it. Each button runs
' its action on its own BackgroundWorker, which disables Panel1 meanwhile and passes any exception
' back as its result, so the completed handler can re-enable the panel and show the error.
Imports System.ComponentModel
Imports SeldaRio.Forms
Imports SeldaRio.Localization
Imports SeldaRio.Logging

Public Class PLCControl
    Private log As New Logger("PLC Controll")

    Private _SelectedTask As TaskVM

    ''' <summary>
    ''' With AutoReset off, Elapsed fires once per Start, so status reads never overlap. With no
    ''' SynchronizingObject set, the handler runs on a thread-pool thread.
    ''' </summary>
    Private WithEvents TimerRefreshStatus As New Timers.Timer() With { _
                                           .Interval = 1000, _
                                           .AutoReset = False _
    }

    ''' <summary>
    ''' The timer is stopped only when there was a previous task. It restarts only when the new
    ''' value is not Nothing and the control is visible.
    ''' </summary>
    Public Property SelectedTask As TaskVM
        Get
            Return _SelectedTask
        End Get
        Set(value As TaskVM)
            RemoveHandlers()
            _SelectedTask = value
            AddHandlers()
        End Set
    End Property

    Private Sub AddHandlers()
        If _SelectedTask Is Nothing Then Return

        If Me.Visible Then
            TimerRefreshStatus.Start()
        End If
    End Sub

    Private Sub RemoveHandlers()
        If _SelectedTask Is Nothing Then Return

        TimerRefreshStatus.Stop()
    End Sub

    Private Sub TimerRefreshStatus_Tick(sender As Object, e As EventArgs) Handles TimerRefreshStatus.Elapsed
        Try
            ' Read once: the UI thread may swap the task while this runs.
            Dim task = _SelectedTask
            If task Is Nothing Then Return

            ' This blocking read runs on the timer thread; RefreshStatus hands the text to the UI
            ' thread.
            RefreshStatus(task.GetCpuStatus.ToString)

            ' Reached only after a successful read; after an exception or with no task, the timer
            ' stays stopped until visibility changes or a task is assigned. It restarts on the UI
            ' thread and only while visible, so a Stop made there during the read holds.
            Me.Invoke(New Action(Sub() If Me.Visible Then TimerRefreshStatus.Start()))
        Catch ex As Exception
            log.Error(ex)
            ' The label shows the error text in place of a status.
            RefreshStatus(ex.Message)
        End Try
    End Sub

    Private Sub RefreshStatus(status As String)
        ' Invoke runs this same method again on the UI thread and waits for it. The IsDisposed
        ' check covers a control that has already closed.
        If Me.InvokeRequired Then
            Me.Invoke(New Action(Of String)(AddressOf RefreshStatus), status)
            Exit Sub
        End If
        If Me.IsDisposed Then Exit Sub

        LabelPLCState.Text = status
    End Sub

    Private Sub BackgroundWorkerMemComPlc_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorkerMemComPlc.DoWork
        Try
            ' Without a task no result is set, so the completed handler only re-enables the panel.
            If _SelectedTask Is Nothing Then Return

            ' Disabling the buttons first keeps a second click from calling RunWorkerAsync on a
            ' busy worker, which would throw.
            DisableControlls()

            _SelectedTask.CompressMemPlc()
        Catch ex As Exception
            ' The exception is stored instead of rethrown. The completed handler finds it with a
            ' TypeOf check on Result, not through e.Error.
            e.Result = ex
        End Try
    End Sub

    Private Sub BackgroundWorkerStopPlc_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorkerStopPlc.DoWork
        Try
            If _SelectedTask Is Nothing Then Return

            DisableControlls()

            _SelectedTask.StopPlc()
        Catch ex As Exception
            e.Result = ex
        End Try
    End Sub

    Private Sub BackgroundWorkerStartPlc_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorkerStartPlc.DoWork
        Try
            If _SelectedTask Is Nothing Then Return

            DisableControlls()

            _SelectedTask.StartPlc()
        Catch ex As Exception
            e.Result = ex
        End Try
    End Sub


    Private Sub BackgroundWorkerStartPlc_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) _
        Handles BackgroundWorkerStartPlc.RunWorkerCompleted
        EnableControlls()

        ' Result holds an Exception only when DoWork caught one; a successful call leaves it
        ' Nothing.
        If TypeOf e.Result Is Exception Then
            Dim FHError As New ExceptionDialog(e.Result)
            FHError.ShowDialog(Me)
        End If
    End Sub
    
    Private Sub BackgroundWorkerStopPlc_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) _
        Handles BackgroundWorkerStopPlc.RunWorkerCompleted
        EnableControlls()

        If TypeOf e.Result Is Exception Then
            Dim FHError As New ExceptionDialog(e.Result)
            FHError.ShowDialog(Me)
        End If
    End Sub

    Private Sub BackgroundWorkerMemComPlc_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) _
        Handles BackgroundWorkerMemComPlc.RunWorkerCompleted
        EnableControlls()

        If TypeOf e.Result Is Exception Then
            Dim FHError As New ExceptionDialog(e.Result)
            FHError.ShowDialog(Me)
        End If
    End Sub

    Private Sub DisableControlls()
        If Me.InvokeRequired Then
            Me.Invoke(New Action(AddressOf DisableControlls))
            Exit Sub
        End If
        If Me.IsDisposed Then Exit Sub

        Panel1.Enabled = False
    End Sub

    Private Sub EnableControlls()
        If Me.InvokeRequired Then
            Me.Invoke(New Action(AddressOf EnableControlls))
            Exit Sub
        End If
        If Me.IsDisposed Then Exit Sub

        Panel1.Enabled = True
    End Sub

    Private Sub ButtonStopPlc_Click(sender As Object, e As EventArgs) Handles ButtonStopPlc.Click
        ' Only stopping needs a Yes confirmation; starting and compressing run at once.
        If MsgBox(ltStopPlc.ToString(), MsgBoxStyle.YesNo) <> MsgBoxResult.Yes Then Return
        BackgroundWorkerStopPlc.RunWorkerAsync()
    End Sub

    Private Sub ButtonStartPlc_Click(sender As Object, e As EventArgs) Handles ButtonStartPlc.Click
        BackgroundWorkerStartPlc.RunWorkerAsync()
    End Sub

    Private Sub ButtonCompressMemory_Click(sender As Object, e As EventArgs) Handles ButtonCompressMemory.Click
        BackgroundWorkerMemComPlc.RunWorkerAsync()
    End Sub

    ''' <summary>
    ''' Polling follows visibility, so a hidden control makes no PLC reads.
    ''' </summary>
    Private Sub PLCControl_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        If Me.Visible Then
            TimerRefreshStatus.Start()
        Else
            TimerRefreshStatus.Stop()
        End If
    End Sub

End Class
