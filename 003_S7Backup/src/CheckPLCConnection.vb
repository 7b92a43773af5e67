' Tests a PLC connection without blocking the dialog: loading the form starts a background worker
' that connects with the stored settings, records success as its result or keeps the exception,
' and disconnects in every case. On completion the loading picture is swapped for a success or
' failure state. Failure adds a detail button that shows the kept exception. InitForm puts the
' controls back into the loading state and clears the old exception.
Imports System.ComponentModel
Imports DotNetSiemensPLCToolBoxLibrary.Communication
Imports SeldaRio.Forms

Public Class CheckPLCConnection

    Private _PLCConnectionSettings As PLCConnectionConfiguration
    ''' <summary>
    ''' Written on the worker thread and read by the detail button only after the worker has
    ''' completed.
    ''' </summary>
    Private _Exception As Exception = Nothing


    Public Sub New(ByVal PLCConnectionSettings As PLCConnectionConfiguration)
        InitializeComponent()
        InitForm(PLCConnectionSettings)
    End Sub
    ''' <summary>
    ''' Only resets the settings, the stored exception and the controls; the check itself starts
    ''' from the Load handler.
    ''' </summary>
    Public Sub InitForm(ByVal PLCConnectionSettings As PLCConnectionConfiguration)
        Me._PLCConnectionSettings = PLCConnectionSettings
        Me._Exception = Nothing

        Me.ButtonAbort.Visible = True
        Me.ButtonOK.Visible = False
        Me.ButtonDetail.Visible = False
        Me.PictureBoxFailure.Visible = False
        Me.PictureBoxOK.Visible = False
        Me.PictureBoxLoading.Visible = True
        Me.TextBoxMessage.Text = Me.MessageLoading.Text
    End Sub

#Region "Background Worker"
    Private Sub BackgroundWorker_DoWork(sender As Object, e As DoWorkEventArgs) Handles BackgroundWorker.DoWork
        Dim connection As New PLCConnection(_PLCConnectionSettings)
        Try
            ' Result is False before Connect so that a throwing Connect leaves a definite failure
            ' value.
            e.Result = False
            connection.Connect()
            e.Result = True
        Catch ex As Exception
            Me._Exception = ex
        Finally
            ' Errors from Disconnect are swallowed so they cannot replace the outcome or the
            ' exception already recorded.
            Try
                connection.Disconnect()
            Catch ex As Exception
            End Try
        End Try
    End Sub

    Private Sub BackgroundWorker_RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs) Handles BackgroundWorker.RunWorkerCompleted
        Try
            ' Either outcome swaps Abort for OK; only the failure branch also shows the detail
            ' button.
            Me.ButtonAbort.Visible = False
            Me.ButtonOK.Visible = True
            Me.PictureBoxLoading.Visible = False
            If CBool(e.Result) And Not e.Cancelled Then
                Me.PictureBoxOK.Visible = True
                Me.TextBoxMessage.Text = Me.MessageOK.Text
            Else
                Me.ButtonDetail.Visible = True
                Me.PictureBoxFailure.Visible = True
                Me.TextBoxMessage.Text = Me.MessageError.Text
            End If
        Catch ex As Exception
            Dim ed As New ExceptionDialog(ex)
            ed.ShowDialog(Me)
        End Try

    End Sub

    Private Sub ButtonOK_Click(sender As Object, e As EventArgs) Handles ButtonOK.Click
        Me.Close()
    End Sub

    Private Sub ButtonAbort_Click(sender As Object, e As EventArgs) Handles ButtonAbort.Click
        Me.BackgroundWorker.CancelAsync()
        ' A blocking connect cannot be interrupted, so the dialog closes without waiting for it; the
        ' worker ends on its own and disconnects.
        Me.Close()
    End Sub

    Private Sub ButtonDetail_Click(sender As Object, e As EventArgs) Handles ButtonDetail.Click
        ' The Using block disposes the property grid dialog once it is closed.
        Using pgd As New PropertyGridDialog(Me._Exception)
            pgd.ShowDialog(Me)
        End Using
    End Sub

#End Region

    Private Sub CheckPLCConnection_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Starting from Load means each time the form is shown, one check runs.
        BackgroundWorker.RunWorkerAsync()
    End Sub
End Class
