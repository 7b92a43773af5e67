<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PLCControl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PLCControl))
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.ButtonStartPlc = New System.Windows.Forms.Button()
        Me.ButtonStopPlc = New System.Windows.Forms.Button()
        Me.ButtonCompressMemory = New System.Windows.Forms.Button()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.LabelPLCState = New System.Windows.Forms.Label()
        Me.BackgroundWorkerStartPlc = New System.ComponentModel.BackgroundWorker()
        Me.BackgroundWorkerStopPlc = New System.ComponentModel.BackgroundWorker()
        Me.BackgroundWorkerMemComPlc = New System.ComponentModel.BackgroundWorker()
        Me.ltStopPlc = New SeldaRio.Localization.LocalizedText()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.ButtonStartPlc)
        Me.Panel1.Controls.Add(Me.ButtonStopPlc)
        Me.Panel1.Controls.Add(Me.ButtonCompressMemory)
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.Name = "Panel1"
        '
        'ButtonStartPlc
        '
        resources.ApplyResources(Me.ButtonStartPlc, "ButtonStartPlc")
        Me.ButtonStartPlc.Name = "ButtonStartPlc"
        Me.ButtonStartPlc.UseVisualStyleBackColor = True
        '
        'ButtonStopPlc
        '
        resources.ApplyResources(Me.ButtonStopPlc, "ButtonStopPlc")
        Me.ButtonStopPlc.Name = "ButtonStopPlc"
        Me.ButtonStopPlc.UseVisualStyleBackColor = True
        '
        'ButtonCompressMemory
        '
        resources.ApplyResources(Me.ButtonCompressMemory, "ButtonCompressMemory")
        Me.ButtonCompressMemory.Name = "ButtonCompressMemory"
        Me.ButtonCompressMemory.UseVisualStyleBackColor = True
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.LabelPLCState)
        resources.ApplyResources(Me.Panel2, "Panel2")
        Me.Panel2.Name = "Panel2"
        '
        'LabelPLCState
        '
        resources.ApplyResources(Me.LabelPLCState, "LabelPLCState")
        Me.LabelPLCState.Name = "LabelPLCState"
        '
        'BackgroundWorkerStartPlc
        '
        '
        'BackgroundWorkerStopPlc
        '
        '
        'BackgroundWorkerMemComPlc
        '
        '
        'ltStopPlc
        '
        resources.ApplyResources(Me.ltStopPlc, "ltStopPlc")
        '
        'PLCControl
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.Name = "PLCControl"
        Me.Panel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panel1 As Panel
    Friend WithEvents ButtonCompressMemory As Button
    Friend WithEvents ButtonStartPlc As Button
    Friend WithEvents ButtonStopPlc As Button
    Friend WithEvents Panel2 As Panel
    Friend WithEvents LabelPLCState As Label
    Friend WithEvents BackgroundWorkerStartPlc As System.ComponentModel.BackgroundWorker
    Friend WithEvents BackgroundWorkerStopPlc As System.ComponentModel.BackgroundWorker
    Friend WithEvents BackgroundWorkerMemComPlc As System.ComponentModel.BackgroundWorker
    Friend WithEvents ltStopPlc As SeldaRio.Localization.LocalizedText
End Class
