Namespace Forms

    ''' <summary>
    ''' A grid whose first column is a tree: each row is a TreeGridNode, indented by its level, with
    ''' an expand glyph (click it, or double-click the row) and its image from the ImageList; the
    ''' node's SubItems cells fill the other columns. Rows follow node changes on the next message
    ''' loop turn.
    ''' </summary>
    Public Class TreeGridView
        Inherits UserControl

        Public Enum EnumAutosize
            None
            ByHeader
        End Enum

        Private Const Indent As Integer = 16
        Private WithEvents Grid As New DataGridView With {.Dock = DockStyle.Fill, .AllowUserToAddRows = False, .AllowUserToDeleteRows = False, .AllowUserToResizeRows = False,
            .RowHeadersVisible = False, .BackgroundColor = SystemColors.Window, .SelectionMode = DataGridViewSelectionMode.FullRowSelect, .MultiSelect = False}
        Private ReadOnly TreeColumn As New DataGridViewTextBoxColumn With {.Name = "Name", .HeaderText = "Name", .ReadOnly = True, .Width = 200, .MinimumWidth = 150}
        Private RefreshPending As Boolean

        Public ReadOnly Property Nodes As TreeGridNodeCollection
        Public Property ImageList As ImageList

        Public Sub New()
            _Nodes = New TreeGridNodeCollection(Me, Nothing)
            Grid.Columns.Add(TreeColumn)
            Controls.Add(Grid)
        End Sub

        Public ReadOnly Property Columns As DataGridViewColumnCollection
            Get
                Return Grid.Columns
            End Get
        End Property

        Public Property FullRowSelect As Boolean
            Get
                Return Grid.SelectionMode = DataGridViewSelectionMode.FullRowSelect
            End Get
            Set(value As Boolean)
                Grid.SelectionMode = If(value, DataGridViewSelectionMode.FullRowSelect, DataGridViewSelectionMode.CellSelect)
            End Set
        End Property

        Public Property [ReadOnly] As Boolean
            Get
                Return Grid.ReadOnly
            End Get
            Set(value As Boolean)
                Grid.ReadOnly = value
            End Set
        End Property

        Public Property RowHeight As Integer
            Get
                Return Grid.RowTemplate.Height
            End Get
            Set(value As Integer)
                Grid.RowTemplate.Height = value
            End Set
        End Property

        Public Property TreeColumnAutosizeMode As EnumAutosize
            Get
                Return If(TreeColumn.AutoSizeMode = DataGridViewAutoSizeColumnMode.ColumnHeader, EnumAutosize.ByHeader, EnumAutosize.None)
            End Get
            Set(value As EnumAutosize)
                TreeColumn.AutoSizeMode = If(value = EnumAutosize.ByHeader, DataGridViewAutoSizeColumnMode.ColumnHeader, DataGridViewAutoSizeColumnMode.NotSet)
            End Set
        End Property

        Public Property SelectedNode As TreeGridNode
            Get
                Return If(Grid.CurrentRow Is Nothing, Nothing, CType(Grid.CurrentRow.Tag, TreeGridNode))
            End Get
            Set(value As TreeGridNode)
                Dim row = Grid.Rows.Cast(Of DataGridViewRow).FirstOrDefault(Function(r) value IsNot Nothing AndAlso r.Tag Is value)
                If row Is Nothing Then Grid.ClearSelection() Else Grid.CurrentCell = row.Cells(0)
            End Set
        End Property

        Public Sub ExpandAll()
            ExpandAll(Nodes)
        End Sub

        Private Sub ExpandAll(nodes As TreeGridNodeCollection)
            For Each node In nodes
                node.IsExpanded = True
                ExpandAll(node.Nodes)
            Next
        End Sub

        Friend Sub RequestRefresh()
            If RefreshPending Then Return
            RefreshPending = True
            If IsHandleCreated Then BeginInvoke(New MethodInvoker(AddressOf RefreshRows))
        End Sub

        Protected Overrides Sub OnHandleCreated(e As EventArgs)
            MyBase.OnHandleCreated(e)
            If RefreshPending Then RefreshRows()
        End Sub

        Private Sub RefreshRows()
            RefreshPending = False
            Dim selected = SelectedNode
            Grid.Rows.Clear()
            AddRows(Nodes)
            SelectedNode = selected
        End Sub

        Private Sub AddRows(nodes As TreeGridNodeCollection)
            For Each node In nodes
                Dim row As New DataGridViewRow With {.Tag = node, .Height = RowHeight}
                row.CreateCells(Grid)
                row.Cells(0).Value = node.Text
                For i = 0 To Math.Min(node.SubItems.Cells.Count, row.Cells.Count - 1) - 1
                    row.Cells(i + 1).Value = node.SubItems.Cells(i).Value
                Next
                Grid.Rows.Add(row)
                If node.IsExpanded Then AddRows(node.Nodes)
            Next
        End Sub

        Private Sub Grid_CellPainting(sender As Object, e As DataGridViewCellPaintingEventArgs) Handles Grid.CellPainting
            If e.RowIndex < 0 OrElse e.ColumnIndex <> 0 Then Return
            Dim node = CType(Grid.Rows(e.RowIndex).Tag, TreeGridNode)
            Dim selected = (e.State And DataGridViewElementStates.Selected) <> 0
            e.Paint(e.ClipBounds, DataGridViewPaintParts.All And Not DataGridViewPaintParts.ContentForeground)
            Dim x = e.CellBounds.X + node.Level * Indent
            Dim middle = e.CellBounds.Y + e.CellBounds.Height \ 2
            If node.Nodes.Count > 0 Then
                Dim box As New Rectangle(x + 4, middle - 4, 8, 8)
                e.Graphics.DrawRectangle(Pens.Gray, box)
                e.Graphics.DrawLine(Pens.Black, box.Left + 2, middle, box.Right - 2, middle)
                If Not node.IsExpanded Then e.Graphics.DrawLine(Pens.Black, box.Left + 4, box.Top + 2, box.Left + 4, box.Bottom - 2)
            End If
            x += Indent
            Dim key = If(selected, node.SelectedImageKey, node.ImageKey)
            If ImageList IsNot Nothing AndAlso key IsNot Nothing AndAlso ImageList.Images.ContainsKey(key) Then
                e.Graphics.DrawImage(ImageList.Images(key), x, middle - ImageList.ImageSize.Height \ 2)
                x += ImageList.ImageSize.Width + 2
            End If
            TextRenderer.DrawText(e.Graphics, node.Text, e.CellStyle.Font, New Rectangle(x, e.CellBounds.Y, e.CellBounds.Right - x, e.CellBounds.Height),
                                  If(selected, e.CellStyle.SelectionForeColor, e.CellStyle.ForeColor), TextFormatFlags.VerticalCenter Or TextFormatFlags.EndEllipsis)
            e.Handled = True
        End Sub

        Private Sub Grid_CellMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles Grid.CellMouseClick
            If e.RowIndex < 0 OrElse e.ColumnIndex <> 0 Then Return
            Dim node = CType(Grid.Rows(e.RowIndex).Tag, TreeGridNode)
            If e.X >= node.Level * Indent AndAlso e.X < (node.Level + 1) * Indent Then node.IsExpanded = Not node.IsExpanded
        End Sub

        Private Sub Grid_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles Grid.CellDoubleClick
            If e.RowIndex < 0 Then Return
            Dim node = CType(Grid.Rows(e.RowIndex).Tag, TreeGridNode)
            node.IsExpanded = Not node.IsExpanded
        End Sub

    End Class

    Public Class TreeGridNode

        Private _IsExpanded As Boolean
        Private _Parent As TreeGridNode
        Friend View As TreeGridView

        Public Property Text As String
        Public Property ImageKey As String
        Public Property SelectedImageKey As String
        ''' <summary>The cells of the columns after the tree column, in column order.</summary>
        Public ReadOnly Property SubItems As New DataGridViewRow
        Public ReadOnly Property Nodes As TreeGridNodeCollection

        Public Sub New(text As String)
            Me.Text = text
            _Nodes = New TreeGridNodeCollection(Nothing, Me)
        End Sub

        Public Property Parent As TreeGridNode
            Get
                Return _Parent
            End Get
            Friend Set(value As TreeGridNode)
                _Parent = value
            End Set
        End Property

        Public ReadOnly Property TreeGridView As TreeGridView
            Get
                Return If(Parent Is Nothing, View, Parent.TreeGridView)
            End Get
        End Property

        Public ReadOnly Property Level As Integer
            Get
                Return If(Parent Is Nothing, 0, Parent.Level + 1)
            End Get
        End Property

        Public Property IsExpanded As Boolean
            Get
                Return _IsExpanded
            End Get
            Set(value As Boolean)
                _IsExpanded = value
                TreeGridView?.RequestRefresh()
            End Set
        End Property

    End Class

    Public Class TreeGridNodeCollection
        Inherits ObjectModel.Collection(Of TreeGridNode)

        Private ReadOnly View As TreeGridView
        Private ReadOnly Owner As TreeGridNode

        Friend Sub New(view As TreeGridView, owner As TreeGridNode)
            Me.View = view
            Me.Owner = owner
        End Sub

        Protected Overrides Sub InsertItem(index As Integer, item As TreeGridNode)
            item.Parent = Owner
            item.View = View
            MyBase.InsertItem(index, item)
            Changed()
        End Sub

        Protected Overrides Sub RemoveItem(index As Integer)
            MyBase.RemoveItem(index)
            Changed()
        End Sub

        Protected Overrides Sub ClearItems()
            MyBase.ClearItems()
            Changed()
        End Sub

        Private Sub Changed()
            Dim target = If(Owner Is Nothing, View, Owner.TreeGridView)
            target?.RequestRefresh()
        End Sub

    End Class

End Namespace
