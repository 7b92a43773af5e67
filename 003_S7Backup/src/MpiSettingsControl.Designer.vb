<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MpiSettingsControl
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MpiSettingsControl))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.ComboBoxComPortSpeed = New System.Windows.Forms.ComboBox()
        Me.NumericUpDownLoaclMPI = New System.Windows.Forms.NumericUpDown()
        Me.NumericUpDownPlcMPI = New System.Windows.Forms.NumericUpDown()
        Me.ComboBoxComPort = New System.Windows.Forms.ComboBox()
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.TtComPort = New SeldaRio.Localization.LocalizedText()
        Me.TtComParameters = New SeldaRio.Localization.LocalizedText()
        Me.TtMpiAdress = New SeldaRio.Localization.LocalizedText()
        Me.ComboBoxParity = New System.Windows.Forms.ComboBox()
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.NumericUpDownLoaclMPI, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDownPlcMPI, System.ComponentModel.ISupportInitialize).BeginInit()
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
        Me.TableLayoutPanel1.Controls.Add(Me.ComboBoxComPortSpeed, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.NumericUpDownLoaclMPI, 1, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.NumericUpDownPlcMPI, 1, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.ComboBoxComPort, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.ComboBoxParity, 1, 2)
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
        'ComboBoxComPortSpeed
        '
        resources.ApplyResources(Me.ComboBoxComPortSpeed, "ComboBoxComPortSpeed")
        Me.ComboBoxComPortSpeed.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxComPortSpeed.FormattingEnabled = True
        Me.ComboBoxComPortSpeed.Name = "ComboBoxComPortSpeed"
        '
        'NumericUpDownLoaclMPI
        '
        resources.ApplyResources(Me.NumericUpDownLoaclMPI, "NumericUpDownLoaclMPI")
        Me.NumericUpDownLoaclMPI.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
        Me.NumericUpDownLoaclMPI.Name = "NumericUpDownLoaclMPI"
        '
        'NumericUpDownPlcMPI
        '
        resources.ApplyResources(Me.NumericUpDownPlcMPI, "NumericUpDownPlcMPI")
        Me.NumericUpDownPlcMPI.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
        Me.NumericUpDownPlcMPI.Name = "NumericUpDownPlcMPI"
        '
        'ComboBoxComPort
        '
        resources.ApplyResources(Me.ComboBoxComPort, "ComboBoxComPort")
        Me.ComboBoxComPort.FormattingEnabled = True
        Me.ComboBoxComPort.Name = "ComboBoxComPort"
        '
        'ToolTip
        '
        Me.ToolTip.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info
        Me.ToolTip.ToolTipTitle = "Description"
        '
        'TtComPort
        '
        resources.ApplyResources(Me.TtComPort, "TtComPort")
        '
        'TtComParameters
        '
        resources.ApplyResources(Me.TtComParameters, "TtComParameters")
        '
        'TtMpiAdress
        '
        resources.ApplyResources(Me.TtMpiAdress, "TtMpiAdress")
        '
        'ComboBoxParity
        '
        resources.ApplyResources(Me.ComboBoxParity, "ComboBoxParity")
        Me.ComboBoxParity.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxParity.FormattingEnabled = True
        Me.ComboBoxParity.Name = "ComboBoxParity"
        '
        'MpiSettingsControl
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Name = "MpiSettingsControl"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        CType(Me.NumericUpDownLoaclMPI, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDownPlcMPI, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents ComboBoxComPortSpeed As ComboBox
    Friend WithEvents NumericUpDownLoaclMPI As NumericUpDown
    Friend WithEvents NumericUpDownPlcMPI As NumericUpDown
    Friend WithEvents ComboBoxComPort As ComboBox
    Friend WithEvents ToolTip As ToolTip
    Friend WithEvents TtComPort As SeldaRio.Localization.LocalizedText
    Friend WithEvents TtComParameters As SeldaRio.Localization.LocalizedText
    Friend WithEvents TtMpiAdress As SeldaRio.Localization.LocalizedText
    Friend WithEvents ComboBoxParity As ComboBox
End Class
