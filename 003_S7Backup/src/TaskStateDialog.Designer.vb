<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class TaskStateDialog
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TaskStateDialog))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.LabelBlock = New System.Windows.Forms.Label()
        Me.ProgressBar = New System.Windows.Forms.ProgressBar()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.LabelBytes = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.LabelSpeed = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.LabelTime = New System.Windows.Forms.Label()
        Me.ButtonAbort = New System.Windows.Forms.Button()
        Me.TimerElapsed = New System.Windows.Forms.Timer(Me.components)
        Me.SuspendLayout()
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        '
        'LabelBlock
        '
        resources.ApplyResources(Me.LabelBlock, "LabelBlock")
        Me.LabelBlock.Name = "LabelBlock"
        '
        'ProgressBar
        '
        resources.ApplyResources(Me.ProgressBar, "ProgressBar")
        Me.ProgressBar.Name = "ProgressBar"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        '
        'LabelBytes
        '
        resources.ApplyResources(Me.LabelBytes, "LabelBytes")
        Me.LabelBytes.Name = "LabelBytes"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        '
        'LabelSpeed
        '
        resources.ApplyResources(Me.LabelSpeed, "LabelSpeed")
        Me.LabelSpeed.Name = "LabelSpeed"
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        '
        'LabelTime
        '
        resources.ApplyResources(Me.LabelTime, "LabelTime")
        Me.LabelTime.Name = "LabelTime"
        '
        'ButtonAbort
        '
        resources.ApplyResources(Me.ButtonAbort, "ButtonAbort")
        Me.ButtonAbort.Name = "ButtonAbort"
        '
        'TimerElapsed
        '
        Me.TimerElapsed.Enabled = True
        Me.TimerElapsed.Interval = 500
        '
        'TaskStateDialog
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.LabelBlock)
        Me.Controls.Add(Me.ProgressBar)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.LabelBytes)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.LabelSpeed)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.LabelTime)
        Me.Controls.Add(Me.ButtonAbort)
        Me.ControlBox = False
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "TaskStateDialog"
        Me.ShowInTaskbar = False
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Label1 As Label
    Friend WithEvents LabelBlock As Label
    Friend WithEvents ProgressBar As ProgressBar
    Friend WithEvents Label2 As Label
    Friend WithEvents LabelBytes As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents LabelSpeed As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents LabelTime As Label
    Friend WithEvents ButtonAbort As Button
    Friend WithEvents TimerElapsed As System.Windows.Forms.Timer
End Class
