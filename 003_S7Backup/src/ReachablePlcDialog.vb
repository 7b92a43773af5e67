Imports SeldaRio.S7Backup

''' <summary>
''' Find PLCs: runs the scanner over the network adapters chosen in its settings and lists the PLCs
''' that answer. OK returns the chosen one as SelectedPlc. The search starts only on Search, so the
''' adapters can be chosen first.
''' </summary>
Public Class ReachablePlcDialog

    ''' <summary>
    ''' Kept while the program runs, so the adapter choice holds for every search.
    ''' </summary>
    Public Shared Property Settings As New S7ReachablePLCScannerSettings

    Public ReadOnly Property SelectedPlc As S7ReachablePLC
        Get
            Return TryCast(ListBoxPlcs.SelectedItem, S7ReachablePLC)
        End Get
    End Property

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub ButtonSettings_Click(sender As Object, e As EventArgs) Handles ButtonSettings.Click
        Dim dialog As New ReachablePLCSettingsDialog(Settings)
        dialog.ShowDialog(Me)
    End Sub

    Private Sub ButtonSearch_Click(sender As Object, e As EventArgs) Handles ButtonSearch.Click
        If BackgroundWorkerScan.IsBusy Then Return
        ListBoxPlcs.Items.Clear()
        ButtonSearch.Enabled = False
        LabelState.Text = "Searching..."
        BackgroundWorkerScan.RunWorkerAsync(New S7ReachablePLCScanner(Settings))
    End Sub

    Private Sub BackgroundWorkerScan_DoWork(sender As Object, e As ComponentModel.DoWorkEventArgs) Handles BackgroundWorkerScan.DoWork
        e.Result = DirectCast(e.Argument, S7ReachablePLCScanner).Scan()
    End Sub

    Private Sub BackgroundWorkerScan_RunWorkerCompleted(sender As Object, e As ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorkerScan.RunWorkerCompleted
        ButtonSearch.Enabled = True
        If e.Error IsNot Nothing Then
            LabelState.Text = e.Error.Message
            Return
        End If
        For Each plc As S7ReachablePLC In DirectCast(e.Result, List(Of S7ReachablePLC))
            ListBoxPlcs.Items.Add(plc)
        Next
        LabelState.Text = ListBoxPlcs.Items.Count & " PLC(s) found"
        If ListBoxPlcs.Items.Count > 0 Then ListBoxPlcs.SelectedIndex = 0
    End Sub

    Private Sub ListBoxPlcs_DoubleClick(sender As Object, e As EventArgs) Handles ListBoxPlcs.DoubleClick
        If SelectedPlc IsNot Nothing Then DialogResult = DialogResult.OK
    End Sub
End Class
