<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TaskSettingsControl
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TaskSettingsControl))
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.PlcConnectionSettings1 = New S7_Backup.PlcConnectionSettings()
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.TtFileName = New SeldaRio.Localization.LocalizedText()
        Me.TtAppendDate = New SeldaRio.Localization.LocalizedText()
        Me.TtIgnoreLenght = New SeldaRio.Localization.LocalizedText()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.PlcConnectionSettings1)
        resources.ApplyResources(Me.GroupBox3, "GroupBox3")
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.TabStop = False
        '
        'PlcConnectionSettings1
        '
        resources.ApplyResources(Me.PlcConnectionSettings1, "PlcConnectionSettings1")
        Me.PlcConnectionSettings1.Name = "PlcConnectionSettings1"
        Me.PlcConnectionSettings1.SelectedSettings = Nothing
        Me.PlcConnectionSettings1.TimeoutVisible = False
        '
        'ToolTip
        '
        Me.ToolTip.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info
        Me.ToolTip.ToolTipTitle = "Description"
        '
        'TtFileName
        '
        resources.ApplyResources(Me.TtFileName, "TtFileName")
        '
        'TtAppendDate
        '
        resources.ApplyResources(Me.TtAppendDate, "TtAppendDate")
        '
        'TtIgnoreLenght
        '
        resources.ApplyResources(Me.TtIgnoreLenght, "TtIgnoreLenght")
        '
        'TaskSettingsControl
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.GroupBox3)
        Me.Name = "TaskSettingsControl"
        Me.GroupBox3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents PlcConnectionSettings1 As PlcConnectionSettings
    Friend WithEvents ToolTip As ToolTip
    Friend WithEvents TtFileName As SeldaRio.Localization.LocalizedText
    Friend WithEvents TtAppendDate As SeldaRio.Localization.LocalizedText
    Friend WithEvents TtIgnoreLenght As SeldaRio.Localization.LocalizedText
End Class
