<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class ReachablePlcDialog
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.ListBoxPlcs = New System.Windows.Forms.ListBox()
        Me.ButtonSearch = New System.Windows.Forms.Button()
        Me.ButtonSettings = New System.Windows.Forms.Button()
        Me.LabelState = New System.Windows.Forms.Label()
        Me.ButtonOK = New System.Windows.Forms.Button()
        Me.ButtonCancel = New System.Windows.Forms.Button()
        Me.BackgroundWorkerScan = New System.ComponentModel.BackgroundWorker()
        Me.SuspendLayout()
        '
        'ListBoxPlcs
        '
        Me.ListBoxPlcs.Location = New System.Drawing.Point(12, 44)
        Me.ListBoxPlcs.Name = "ListBoxPlcs"
        Me.ListBoxPlcs.Size = New System.Drawing.Size(356, 160)
        '
        'ButtonSearch
        '
        Me.ButtonSearch.Location = New System.Drawing.Point(12, 10)
        Me.ButtonSearch.Name = "ButtonSearch"
        Me.ButtonSearch.Size = New System.Drawing.Size(100, 28)
        Me.ButtonSearch.Text = "Search"
        '
        'ButtonSettings
        '
        Me.ButtonSettings.Location = New System.Drawing.Point(118, 10)
        Me.ButtonSettings.Name = "ButtonSettings"
        Me.ButtonSettings.Size = New System.Drawing.Size(100, 28)
        Me.ButtonSettings.Text = "Settings..."
        '
        'LabelState
        '
        Me.LabelState.Location = New System.Drawing.Point(12, 214)
        Me.LabelState.Name = "LabelState"
        Me.LabelState.Size = New System.Drawing.Size(180, 28)
        Me.LabelState.Text = "Choose the adapters, then Search."
        '
        'ButtonOK
        '
        Me.ButtonOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.ButtonOK.Location = New System.Drawing.Point(202, 214)
        Me.ButtonOK.Name = "ButtonOK"
        Me.ButtonOK.Size = New System.Drawing.Size(80, 28)
        Me.ButtonOK.Text = "OK"
        '
        'ButtonCancel
        '
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.Location = New System.Drawing.Point(288, 214)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(80, 28)
        Me.ButtonCancel.Text = "Cancel"
        '
        'ReachablePlcDialog
        '
        Me.AcceptButton = Me.ButtonOK
        Me.CancelButton = Me.ButtonCancel
        Me.ClientSize = New System.Drawing.Size(380, 254)
        Me.Controls.Add(Me.ListBoxPlcs)
        Me.Controls.Add(Me.ButtonSearch)
        Me.Controls.Add(Me.ButtonSettings)
        Me.Controls.Add(Me.LabelState)
        Me.Controls.Add(Me.ButtonOK)
        Me.Controls.Add(Me.ButtonCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ReachablePlcDialog"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Find PLCs"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents ListBoxPlcs As ListBox
    Friend WithEvents ButtonSearch As Button
    Friend WithEvents ButtonSettings As Button
    Friend WithEvents LabelState As Label
    Friend WithEvents ButtonOK As Button
    Friend WithEvents ButtonCancel As Button
    Friend WithEvents BackgroundWorkerScan As System.ComponentModel.BackgroundWorker
End Class
