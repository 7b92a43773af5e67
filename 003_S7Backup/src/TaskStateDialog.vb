Imports System.ComponentModel
Imports SeldaRio.S7Backup

''' <summary>
''' Modal progress of one upload or download run of a processor, with Abort. The processor raises
''' PropertyChanged on its worker threads; the view is refreshed on the UI thread, and the dialog
''' closes once the run has ended (Completed or Aborted), also when it ended before the dialog was
''' shown.
''' </summary>
Public Class TaskStateDialog

    Private ReadOnly _Processor As S7BackupProcessor
    Private _Ended As Boolean

    Public Sub New(ByVal processor As S7BackupProcessor)
        InitializeComponent()
        _Processor = processor
        ' Subscribed before the run is started, so every change of the run is seen here.
        AddHandler _Processor.PropertyChanged, AddressOf Processor_PropertyChanged
    End Sub

    Private Sub Processor_PropertyChanged(sender As Object, e As PropertyChangedEventArgs)
        ' A run starts by setting Running, so a change seen at Completed or Aborted is its end.
        If _Processor.State = S7BackupProcessor.RunningState.Completed OrElse _Processor.State = S7BackupProcessor.RunningState.Aborted Then _Ended = True
        ' Before the window exists, Shown picks the state up.
        If IsHandleCreated Then BeginInvoke(New MethodInvoker(AddressOf RefreshView))
    End Sub

    Private Sub RefreshView()
        If IsDisposed Then Return
        Dim block = _Processor.CurrentBlock
        If block IsNot Nothing Then LabelBlock.Text = block.ShortName
        ProgressBar.Value = CInt(Math.Max(0, Math.Min(100, _Processor.ProgressPercent)))
        LabelBytes.Text = _Processor.ProcessedBytes & " bytes"
        LabelSpeed.Text = _Processor.ProcessedBytesPerSecond & " bytes/s"
        LabelTime.Text = _Processor.ElapsedTime.ToString("hh\:mm\:ss")
        If _Ended Then Close()
    End Sub

    Private Sub TaskStateDialog_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        RefreshView()
    End Sub

    Private Sub TimerElapsed_Tick(sender As Object, e As EventArgs) Handles TimerElapsed.Tick
        RefreshView()
    End Sub

    Private Sub ButtonAbort_Click(sender As Object, e As EventArgs) Handles ButtonAbort.Click
        ' Abort only flags a running processor; the run stops when the next block begins.
        If _Processor.isRunning Then _Processor.Abort()
    End Sub

    Private Sub TaskStateDialog_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        TimerElapsed.Stop()
        RemoveHandler _Processor.PropertyChanged, AddressOf Processor_PropertyChanged
    End Sub
End Class
