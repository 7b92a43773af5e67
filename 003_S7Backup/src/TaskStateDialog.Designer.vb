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
        Me.Label1.Location = New System.Drawing.Point(12, 12)
        Me.Label1.Size = New System.Drawing.Size(90, 20)
        Me.Label1.Text = "Block:"
        '
        'LabelBlock
        '
        Me.LabelBlock.Location = New System.Drawing.Point(108, 12)
        Me.LabelBlock.Name = "LabelBlock"
        Me.LabelBlock.Size = New System.Drawing.Size(260, 20)
        '
        'ProgressBar
        '
        Me.ProgressBar.Location = New System.Drawing.Point(12, 38)
        Me.ProgressBar.Name = "ProgressBar"
        Me.ProgressBar.Size = New System.Drawing.Size(356, 20)
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(12, 66)
        Me.Label2.Size = New System.Drawing.Size(90, 20)
        Me.Label2.Text = "Transferred:"
        '
        'LabelBytes
        '
        Me.LabelBytes.Location = New System.Drawing.Point(108, 66)
        Me.LabelBytes.Name = "LabelBytes"
        Me.LabelBytes.Size = New System.Drawing.Size(260, 20)
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(12, 88)
        Me.Label3.Size = New System.Drawing.Size(90, 20)
        Me.Label3.Text = "Speed:"
        '
        'LabelSpeed
        '
        Me.LabelSpeed.Location = New System.Drawing.Point(108, 88)
        Me.LabelSpeed.Name = "LabelSpeed"
        Me.LabelSpeed.Size = New System.Drawing.Size(260, 20)
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(12, 110)
        Me.Label4.Size = New System.Drawing.Size(90, 20)
        Me.Label4.Text = "Time:"
        '
        'LabelTime
        '
        Me.LabelTime.Location = New System.Drawing.Point(108, 110)
        Me.LabelTime.Name = "LabelTime"
        Me.LabelTime.Size = New System.Drawing.Size(260, 20)
        '
        'ButtonAbort
        '
        Me.ButtonAbort.Location = New System.Drawing.Point(288, 138)
        Me.ButtonAbort.Name = "ButtonAbort"
        Me.ButtonAbort.Size = New System.Drawing.Size(80, 28)
        Me.ButtonAbort.Text = "Abort"
        '
        'TimerElapsed
        '
        Me.TimerElapsed.Enabled = True
        Me.TimerElapsed.Interval = 500
        '
        'TaskStateDialog
        '
        Me.ClientSize = New System.Drawing.Size(380, 190)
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
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Transfer"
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
