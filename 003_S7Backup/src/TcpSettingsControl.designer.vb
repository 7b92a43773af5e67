Imports SeldaRio.Localization

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TcpSettingsControl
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TcpSettingsControl))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.NumericUpDownPort = New System.Windows.Forms.NumericUpDown()
        Me.TextBoxIPAdress = New System.Windows.Forms.TextBox()
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.TtAdress = New SeldaRio.Localization.LocalizedText()
        Me.TtPort = New SeldaRio.Localization.LocalizedText()
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.NumericUpDownPort, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        resources.ApplyResources(Me.TableLayoutPanel1, "TableLayoutPanel1")
        Me.TableLayoutPanel1.Controls.Add(Me.Label1, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Label2, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.NumericUpDownPort, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.TextBoxIPAdress, 1, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'NumericUpDownPort
        '
        resources.ApplyResources(Me.NumericUpDownPort, "NumericUpDownPort")
        Me.NumericUpDownPort.Maximum = New Decimal(New Integer() {65535, 0, 0, 0})
        Me.NumericUpDownPort.Name = "NumericUpDownPort"
        '
        'TextBoxIPAdress
        '
        resources.ApplyResources(Me.TextBoxIPAdress, "TextBoxIPAdress")
        Me.TextBoxIPAdress.Name = "TextBoxIPAdress"
        '
        'ToolTip
        '
        Me.ToolTip.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info
        Me.ToolTip.ToolTipTitle = "Description"
        '
        'TtAdress
        '
        resources.ApplyResources(Me.TtAdress, "TtAdress")
        '
        'TtPort
        '
        resources.ApplyResources(Me.TtPort, "TtPort")
        '
        'TcpSettingsControl
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Name = "TcpSettingsControl"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        CType(Me.NumericUpDownPort, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents NumericUpDownPort As NumericUpDown
    Friend WithEvents TextBoxIPAdress As TextBox
    Friend WithEvents ToolTip As ToolTip
    Friend WithEvents TtAdress As LocalizedText
    Friend WithEvents TtPort As LocalizedText
End Class
