' Shows an S7 data block as a read-only tree grid with one row per data row, giving its type,
' current value, initial value and address. The parameterless constructor sets up the columns, and
' setting DataBlock stores the block and calls RefreshView. RefreshView does nothing while the
' form is hidden, so the Shown handler rebuilds the tree once the dialog appears. RefreshView
' clears the grid, adds a root node named after the block and walks its Structure recursively
' through AddRow, with GetImageKey choosing each node's icon.
Imports DotNetSiemensPLCToolBoxLibrary.DataTypes.Blocks
Imports DotNetSiemensPLCToolBoxLibrary.DataTypes.Blocks.Step7V5
Imports System.Windows.Forms
Imports SeldaRio.Forms

Public Class DBViewDialog

    Private _DataBlock As S7DataBlock

    Public Property DataBlock As S7DataBlock
        Get
            Return _DataBlock
        End Get
        Set(value As S7DataBlock)
            _DataBlock = value
            RefreshView(value)
        End Set
    End Property


    Public Sub New()

        '  Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        Me.TreeGridView.Columns.Add("Type", "Type")
        Me.TreeGridView.Columns.Add("Current", "Current")
        Me.TreeGridView.Columns.Add("Initial", "Initial")
        Me.TreeGridView.Columns.Add("Address", "Address")
        Me.TreeGridView.ReadOnly = True

    End Sub

    Public Sub New(ByVal datablock As S7DataBlock)
        '  Dieser Aufruf ist für den Designer erforderlich und legt die Spalten und die Schreibsperre an.
        Me.New()
        ' Goes through the property so the block is stored; the form is not visible yet, so the
        ' tree is built later by the Shown handler.
        Me.DataBlock = datablock
    End Sub

    Private Sub RefreshView(block As S7DataBlock)
        If Me.Visible = False Then Exit Sub
        Me.TreeGridView.Nodes.Clear()

        Dim head As TreeGridNode = New TreeGridNode(block.BlockName)
        head.ImageKey = "Struct"
        head.SelectedImageKey = head.ImageKey
        Me.TreeGridView.Nodes.Add(head)
        AddRow(head, block.Structure)

        Me.TreeGridView.ExpandAll()

    End Sub

    ''' <summary>
    ''' Adds one node for Row under Parent, then recurses into its Children, so nested structs
    ''' become nested tree levels; a Nothing row adds nothing.
    ''' </summary>
    Private Sub AddRow(Parent As TreeGridNode, Row As IDataRow)
        If Row Is Nothing Then Exit Sub
        ' The row is cast to concrete row classes to read its type, value, start value and
        ' address; the four cells follow the column order set in the constructor.
        Dim realRow As S7DataRow = Row
        Dim node As TreeGridNode = New TreeGridNode(Row.Name)
        node.SubItems.Cells.Add(New DataGridViewTextBoxCell() With {.Value = CType(realRow, DataBlockRow).DataTypeAsString})
        node.SubItems.Cells.Add(New DataGridViewTextBoxCell() With {.Value = CType(realRow, TiaAndSTep7DataBlockRow).Value})
        node.SubItems.Cells.Add(New DataGridViewTextBoxCell() With {.Value = CType(realRow, TiaAndSTep7DataBlockRow).StartValue})
        node.SubItems.Cells.Add(New DataGridViewTextBoxCell() With {.Value = CType(realRow, TiaAndSTep7DataBlockRow).BlockAddressInDbFormat})
        node.ImageKey = GetImageKey(Row)
        node.SelectedImageKey = node.ImageKey
        Parent.Nodes.Add(node)
        For Each c As IDataRow In Row.Children
            AddRow(node, c)
        Next
    End Sub

    ''' <summary>
    ''' Groups related types under shared keys: FB and SFB use SFB, the time and date types use
    ''' Time, CHAR uses String, ANY uses Pointer, and UDT and BLOCK_DB use Struct; unlisted types
    ''' get Generic.
    ''' </summary>
    Private Function GetImageKey(Row As IDataRow) As String
        Select Case Row.DataType
            Case S7DataRowType.INT
                Return "Int"
            Case S7DataRowType.DINT
                Return "Dint"
            Case S7DataRowType.REAL
                Return "Real"
            Case S7DataRowType.SFB
                Return "SFB"
            Case S7DataRowType.FB
                Return "SFB"
            Case S7DataRowType.STRUCT
                Return "Struct"
            Case S7DataRowType.TIME
                Return "Time"
            Case S7DataRowType.TIMER
                Return "Time"
            Case S7DataRowType.TIME_OF_DAY
                Return "Time"
            Case S7DataRowType.UDT
                Return "Struct"
            Case S7DataRowType.STRING
                Return "String"
            Case S7DataRowType.S5TIME
                Return "Time"
            Case S7DataRowType.DATE_AND_TIME
                Return "Time"
            Case S7DataRowType.DATE
                Return "Time"
            Case S7DataRowType.CHAR
                Return "String"
            Case S7DataRowType.BOOL
                Return "Bool"
            Case S7DataRowType.ANY
                Return "Pointer"
            Case S7DataRowType.POINTER
                Return "Pointer"
            Case S7DataRowType.BLOCK_DB
                Return "Struct"
            Case Else
                Return "Generic"
        End Select
    End Function

    Private Sub DBViewDialog_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        RefreshView(Me.DataBlock)
    End Sub

End Class
