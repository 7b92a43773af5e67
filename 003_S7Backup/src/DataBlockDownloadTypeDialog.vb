' Asks whether to download only a data block's current data or all of it. Both download buttons
' return Yes, and DataOnly tells them apart, since only the current-data button sets it to True.
Imports System.Windows.Forms

Public Class DataBlockDownloadTypeDialog

    Public Property DataOnly As Boolean

    Private Sub ButtonCancel_Click(sender As Object, e As EventArgs) Handles ButtonCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub ButtonOnlyCurrData_Click(sender As Object, e As EventArgs) Handles ButtonOnlyCurrData.Click
        Me.DataOnly = True
        Me.DialogResult = Windows.Forms.DialogResult.Yes
        Me.Close()
    End Sub

    Private Sub ButtonAll_Click(sender As Object, e As EventArgs) Handles ButtonAll.Click
        Me.DialogResult = DialogResult.Yes
        Me.Close()
    End Sub
End Class
