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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ReachablePlcDialog))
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
        resources.ApplyResources(Me.ListBoxPlcs, "ListBoxPlcs")
        Me.ListBoxPlcs.Name = "ListBoxPlcs"
        '
        'ButtonSearch
        '
        resources.ApplyResources(Me.ButtonSearch, "ButtonSearch")
        Me.ButtonSearch.Name = "ButtonSearch"
        '
        'ButtonSettings
        '
        resources.ApplyResources(Me.ButtonSettings, "ButtonSettings")
        Me.ButtonSettings.Name = "ButtonSettings"
        '
        'LabelState
        '
        resources.ApplyResources(Me.LabelState, "LabelState")
        Me.LabelState.Name = "LabelState"
        '
        'ButtonOK
        '
        Me.ButtonOK.DialogResult = System.Windows.Forms.DialogResult.OK
        resources.ApplyResources(Me.ButtonOK, "ButtonOK")
        Me.ButtonOK.Name = "ButtonOK"
        '
        'ButtonCancel
        '
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        resources.ApplyResources(Me.ButtonCancel, "ButtonCancel")
        Me.ButtonCancel.Name = "ButtonCancel"
        '
        'ReachablePlcDialog
        '
        Me.AcceptButton = Me.ButtonOK
        Me.CancelButton = Me.ButtonCancel
        resources.ApplyResources(Me, "$this")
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
