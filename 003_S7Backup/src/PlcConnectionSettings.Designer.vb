<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PlcConnectionSettings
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PlcConnectionSettings))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.ComboBoxConnectinType = New System.Windows.Forms.ComboBox()
        Me.TextBoxConnectionName = New System.Windows.Forms.TextBox()
        Me.NumericUpDownCPURack = New System.Windows.Forms.NumericUpDown()
        Me.NumericUpDownCPUSlot = New System.Windows.Forms.NumericUpDown()
        Me.NumericUpDownTimeout = New System.Windows.Forms.NumericUpDown()
        Me.GroupBoxConnectionSettings = New System.Windows.Forms.GroupBox()
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.TtConnectionType = New SeldaRio.Localization.LocalizedText()
        Me.TtConnectionName = New SeldaRio.Localization.LocalizedText()
        Me.TtCpuRack = New SeldaRio.Localization.LocalizedText()
        Me.TtCpuSlot = New SeldaRio.Localization.LocalizedText()
        Me.TtTimeout = New SeldaRio.Localization.LocalizedText()
        Me.TtSimulation = New SeldaRio.Localization.LocalizedText()
        Me.TtMonitoring = New SeldaRio.Localization.LocalizedText()
        Me.TtMonitoringInterval = New SeldaRio.Localization.LocalizedText()
        Me.LtEthernet = New SeldaRio.Localization.LocalizedText()
        Me.LtMPI = New SeldaRio.Localization.LocalizedText()
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.NumericUpDownCPURack, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDownCPUSlot, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDownTimeout, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        resources.ApplyResources(Me.TableLayoutPanel1, "TableLayoutPanel1")
        Me.TableLayoutPanel1.Controls.Add(Me.Label1, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Label2, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.Label3, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.Label4, 0, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.Label5, 0, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.ComboBoxConnectinType, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.TextBoxConnectionName, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.NumericUpDownCPURack, 1, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.NumericUpDownCPUSlot, 1, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.NumericUpDownTimeout, 1, 4)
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
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Name = "Label5"
        '
        'ComboBoxConnectinType
        '
        resources.ApplyResources(Me.ComboBoxConnectinType, "ComboBoxConnectinType")
        Me.ComboBoxConnectinType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxConnectinType.FormattingEnabled = True
        Me.ComboBoxConnectinType.Name = "ComboBoxConnectinType"
        '
        'TextBoxConnectionName
        '
        resources.ApplyResources(Me.TextBoxConnectionName, "TextBoxConnectionName")
        Me.TextBoxConnectionName.Name = "TextBoxConnectionName"
        '
        'NumericUpDownCPURack
        '
        resources.ApplyResources(Me.NumericUpDownCPURack, "NumericUpDownCPURack")
        Me.NumericUpDownCPURack.Maximum = New Decimal(New Integer() {16, 0, 0, 0})
        Me.NumericUpDownCPURack.Name = "NumericUpDownCPURack"
        '
        'NumericUpDownCPUSlot
        '
        resources.ApplyResources(Me.NumericUpDownCPUSlot, "NumericUpDownCPUSlot")
        Me.NumericUpDownCPUSlot.Maximum = New Decimal(New Integer() {32, 0, 0, 0})
        Me.NumericUpDownCPUSlot.Name = "NumericUpDownCPUSlot"
        '
        'NumericUpDownTimeout
        '
        resources.ApplyResources(Me.NumericUpDownTimeout, "NumericUpDownTimeout")
        Me.NumericUpDownTimeout.Increment = New Decimal(New Integer() {100, 0, 0, 0})
        Me.NumericUpDownTimeout.Maximum = New Decimal(New Integer() {1000000000, 0, 0, 0})
        Me.NumericUpDownTimeout.Minimum = New Decimal(New Integer() {100, 0, 0, 0})
        Me.NumericUpDownTimeout.Name = "NumericUpDownTimeout"
        Me.NumericUpDownTimeout.Value = New Decimal(New Integer() {1000, 0, 0, 0})
        '
        'GroupBoxConnectionSettings
        '
        resources.ApplyResources(Me.GroupBoxConnectionSettings, "GroupBoxConnectionSettings")
        Me.GroupBoxConnectionSettings.Name = "GroupBoxConnectionSettings"
        Me.GroupBoxConnectionSettings.TabStop = False
        '
        'ToolTip
        '
        Me.ToolTip.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info
        Me.ToolTip.ToolTipTitle = "Description"
        '
        'TtConnectionType
        '
        resources.ApplyResources(Me.TtConnectionType, "TtConnectionType")
        '
        'TtConnectionName
        '
        resources.ApplyResources(Me.TtConnectionName, "TtConnectionName")
        '
        'TtCpuRack
        '
        resources.ApplyResources(Me.TtCpuRack, "TtCpuRack")
        '
        'TtCpuSlot
        '
        resources.ApplyResources(Me.TtCpuSlot, "TtCpuSlot")
        '
        'TtTimeout
        '
        resources.ApplyResources(Me.TtTimeout, "TtTimeout")
        '
        'TtSimulation
        '
        resources.ApplyResources(Me.TtSimulation, "TtSimulation")
        '
        'TtMonitoring
        '
        resources.ApplyResources(Me.TtMonitoring, "TtMonitoring")
        '
        'TtMonitoringInterval
        '
        resources.ApplyResources(Me.TtMonitoringInterval, "TtMonitoringInterval")
        '
        'LtEthernet
        '
        resources.ApplyResources(Me.LtEthernet, "LtEthernet")
        '
        'LtMPI
        '
        resources.ApplyResources(Me.LtMPI, "LtMPI")
        '
        'PlcConnectionSettings
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.GroupBoxConnectionSettings)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Name = "PlcConnectionSettings"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        CType(Me.NumericUpDownCPURack, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDownCPUSlot, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDownTimeout, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents ComboBoxConnectinType As ComboBox
    Friend WithEvents Label1 As Label
    Friend WithEvents GroupBoxConnectionSettings As GroupBox
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents NumericUpDownCPUSlot As NumericUpDown
    Friend WithEvents NumericUpDownCPURack As NumericUpDown
    Friend WithEvents TextBoxConnectionName As TextBox
    Friend WithEvents Label5 As Label
    Friend WithEvents NumericUpDownTimeout As NumericUpDown
    Friend WithEvents ToolTip As ToolTip
    Friend WithEvents TtConnectionType As SeldaRio.Localization.LocalizedText
    Friend WithEvents TtConnectionName As SeldaRio.Localization.LocalizedText
    Friend WithEvents TtCpuRack As SeldaRio.Localization.LocalizedText
    Friend WithEvents TtCpuSlot As SeldaRio.Localization.LocalizedText
    Friend WithEvents TtTimeout As SeldaRio.Localization.LocalizedText
    Friend WithEvents TtSimulation As SeldaRio.Localization.LocalizedText
    Friend WithEvents TtMonitoring As SeldaRio.Localization.LocalizedText
    Friend WithEvents TtMonitoringInterval As SeldaRio.Localization.LocalizedText
    Friend WithEvents LtEthernet As SeldaRio.Localization.LocalizedText
    Friend WithEvents LtMPI As SeldaRio.Localization.LocalizedText
End Class
