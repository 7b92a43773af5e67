''' <summary>
''' Turns each button into a dialog result: Save gives Yes, don't save gives No, Cancel gives
''' Cancel; setting the result closes the modal dialog.
''' </summary>
Public Class UnsavedChangesDialog

    Private Sub ButtonCancel_Click(sender As Object, e As EventArgs) Handles ButtonCancel.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub

    Private Sub ButtonNoSave_Click(sender As Object, e As EventArgs) Handles ButtonNoSave.Click
        Me.DialogResult = DialogResult.No
    End Sub

    Private Sub ButtonSave_Click(sender As Object, e As EventArgs) Handles ButtonSave.Click
        Me.DialogResult = DialogResult.Yes
    End Sub
End Class
