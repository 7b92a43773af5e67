<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DataBlockDownloadTypeDialog
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DataBlockDownloadTypeDialog))
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.ButtonCancel = New System.Windows.Forms.Button()
        Me.ButtonAll = New System.Windows.Forms.Button()
        Me.ButtonOnlyCurrData = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'TextBox1
        '
        Me.TextBox1.BorderStyle = System.Windows.Forms.BorderStyle.None
        resources.ApplyResources(Me.TextBox1, "TextBox1")
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.ReadOnly = True
        '
        'ButtonCancel
        '
        resources.ApplyResources(Me.ButtonCancel, "ButtonCancel")
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.UseVisualStyleBackColor = True
        '
        'ButtonAll
        '
        resources.ApplyResources(Me.ButtonAll, "ButtonAll")
        Me.ButtonAll.Name = "ButtonAll"
        Me.ButtonAll.UseVisualStyleBackColor = True
        '
        'ButtonOnlyCurrData
        '
        resources.ApplyResources(Me.ButtonOnlyCurrData, "ButtonOnlyCurrData")
        Me.ButtonOnlyCurrData.Name = "ButtonOnlyCurrData"
        Me.ButtonOnlyCurrData.UseVisualStyleBackColor = True
        '
        'DataBlockDownloadTypeDialog
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ControlBox = False
        Me.Controls.Add(Me.ButtonOnlyCurrData)
        Me.Controls.Add(Me.ButtonAll)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.TextBox1)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DataBlockDownloadTypeDialogvb"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TextBox1 As TextBox
    Friend WithEvents ButtonCancel As Button
    Friend WithEvents ButtonAll As Button
    Friend WithEvents ButtonOnlyCurrData As Button
End Class
