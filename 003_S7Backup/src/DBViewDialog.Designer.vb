<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DBViewDialog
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DBViewDialog))
        Me.TreeGridView = New SeldaRio.Forms.TreeGridView()
        Me.DataGridViewColumnType = New System.Windows.Forms.DataGridViewColumn()
        Me.DataGridViewColumnCurrentValue = New System.Windows.Forms.DataGridViewColumn()
        Me.DataGridViewColumnInitalValue = New System.Windows.Forms.DataGridViewColumn()
        Me.ImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.SuspendLayout()
        '
        'TreeGridView
        '
        resources.ApplyResources(Me.TreeGridView, "TreeGridView")
        Me.TreeGridView.AutoValidate = System.Windows.Forms.AutoValidate.EnablePreventFocusChange
        Me.TreeGridView.BackColor = System.Drawing.SystemColors.Window
        Me.TreeGridView.FullRowSelect = True
        Me.TreeGridView.ImageList = Me.ImageList
        Me.TreeGridView.Name = "TreeGridView"
        Me.TreeGridView.ReadOnly = False
        Me.TreeGridView.RowHeight = 16
        Me.TreeGridView.SelectedNode = Nothing
        Me.TreeGridView.TreeColumnAutosizeMode = SeldaRio.Forms.TreeGridView.EnumAutosize.ByHeader
        '
        'DataGridViewColumnType
        '
        resources.ApplyResources(Me.DataGridViewColumnType, "DataGridViewColumnType")
        Me.DataGridViewColumnType.Name = "DataGridViewColumnType"
        '
        'DataGridViewColumnCurrentValue
        '
        resources.ApplyResources(Me.DataGridViewColumnCurrentValue, "DataGridViewColumnCurrentValue")
        Me.DataGridViewColumnCurrentValue.Name = "DataGridViewColumnCurrentValue"
        '
        'DataGridViewColumnInitalValue
        '
        resources.ApplyResources(Me.DataGridViewColumnInitalValue, "DataGridViewColumnInitalValue")
        Me.DataGridViewColumnInitalValue.Name = "DataGridViewColumnInitalValue"
        '
        'ImageList
        '
        Me.ImageList.ImageStream = CType(resources.GetObject("ImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList.Images.SetKeyName(0, "Generic")
        Me.ImageList.Images.SetKeyName(1, "Bool")
        Me.ImageList.Images.SetKeyName(2, "Int")
        Me.ImageList.Images.SetKeyName(3, "Dint")
        Me.ImageList.Images.SetKeyName(4, "Real")
        Me.ImageList.Images.SetKeyName(5, "SFB")
        Me.ImageList.Images.SetKeyName(6, "String")
        Me.ImageList.Images.SetKeyName(7, "Time")
        Me.ImageList.Images.SetKeyName(8, "Struct")
        Me.ImageList.Images.SetKeyName(9, "Pointer")
        '
        'DBViewDialog
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.TreeGridView)
        Me.Name = "DBViewDialog"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TreeGridView As SeldaRio.Forms.TreeGridView
    Friend WithEvents DataGridViewColumnType As DataGridViewColumn
    Friend WithEvents DataGridViewColumnCurrentValue As DataGridViewColumn
    Friend WithEvents DataGridViewColumnInitalValue As DataGridViewColumn
    Friend WithEvents ImageList As ImageList
End Class
