' Shows two block lists for the selected backup task: an offline list read from the task's backup
' file, and an online list read from the controller by a background worker. Users move blocks
' between the lists with buttons, menu items or drag-and-drop. Offline to online is a download
' guarded by confirmation prompts, and online to offline is an upload; each transfer rebuilds the
' list on the receiving side. Both lists are built by one routine that groups items by block kind
' and drops those the filter menu turns off. Offline blocks can also be sorted, viewed, inspected
' and exported.
Imports DotNetSiemensPLCToolBoxLibrary
Imports DotNetSiemensPLCToolBoxLibrary.DataTypes
Imports DotNetSiemensPLCToolBoxLibrary.PLCs.S7_xxx.MC7
Imports SeldaRio.Forms
Imports SeldaRio.S7Backup

''' <summary>
''' Each item in both lists carries its S7Data in Tag, set when the list is built. Every selection
''' helper, drag payload and viewer reads the blocks back from there.
''' </summary>
Public Class TaskBlockSelection

    ''' <summary>
    ''' OnlineSelection and OfflineSelection are separate types so a drop target can tell which list
    ''' a drag came from. GetData returns Nothing for the other type, which blocks drops onto the
    ''' list the drag started in.
    ''' </summary>
    Private Class OnlineSelection
        Public Property Data As List(Of S7Data)
    End Class

    Private Class OfflineSelection
        Public Property Data As List(Of S7Data)
    End Class

    ''' <summary>
    ''' Sorts list items by the text of one column. Block names such as FC2 and FC10 are compared by
    ''' block type and then by number, so FC2 comes before FC10. Plain string order would put FC10
    ''' first, because "FC1" is less than "FC2".
    ''' </summary>
    Private Class ListViewItemComparer
        Implements IComparer
        ''' <summary>
        ''' Index into SubItems, where 0 is the short name, 1 the long name and 2 the backup date as
        ''' set by RefreshList. The parameterless constructor uses column 0, ascending.
        ''' </summary>
        Private col As Integer
        Private order As SortOrder
        Public Sub New()
            col = 0
            order = SortOrder.Ascending
        End Sub
        Public Sub New(ByVal column As Integer, ByVal order As SortOrder)
            col = column
            Me.order = order
        End Sub
        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
            Dim returnVal As Integer = -1
            Dim Xtext As String = DirectCast(x, ListViewItem).SubItems(col).Text
            Dim Ytext As String = DirectCast(y, ListViewItem).SubItems(col).Text

            ' If either text starts with "m" in any case, both are compared as plain strings and
            ' not parsed as block names.
            If Xtext.ToLower.StartsWith("m") Or Ytext.ToLower.StartsWith("m") Then
                returnVal = String.Compare(Xtext, Ytext)
            Else
                ' Text that PLCBlockName cannot parse, such as a long name or a date, throws here
                ' and falls back to ordinal-culture String.Compare in the Catch.
                Try
                    Dim Xblock As New DotNetSiemensPLCToolBoxLibrary.DataTypes.PLCBlockName(Xtext)
                    Dim Yblock As New DotNetSiemensPLCToolBoxLibrary.DataTypes.PLCBlockName(Ytext)
                    returnVal = Xblock.BlockType.CompareTo(Yblock.BlockType)
                    If returnVal = 0 Then

                        returnVal = Xblock.BlockNumber.CompareTo(Yblock.BlockNumber)

                    End If
                Catch ex As Exception
                    returnVal = String.Compare(Xtext, Ytext)
                End Try
            End If

            ' Determine whether the sort order is descending.
            If order = SortOrder.Descending Then
                ' Invert the value returned by String.Compare.
                returnVal *= -1
            End If
            Return returnVal
        End Function
    End Class

    ''' <summary>
    ''' Setting a task clears the online list, because it belonged to the previous task, and
    ''' rebuilds the offline list from the new backup file. No controller read is started here.
    ''' Setting Nothing leaves both lists as they are.
    ''' </summary>
    Public Property SelectedTask As TaskVM
        Get
            Return _SelectedTask
        End Get
        Set(value As TaskVM)
            _SelectedTask = value

            If Not _SelectedTask Is Nothing Then
                Me.ListViewOnlineBlocks.Items.Clear()
                RefreshList(_SelectedTask.BackupFile.BackupData.Blocks, Me.ListViewOfflineBlocks)
            End If
        End Set
    End Property

    Dim _SelectedTask As TaskVM

    ''' <summary>
    ''' Returns the Tag of each selected offline item in selection order, or an empty list when
    ''' nothing is selected.
    ''' </summary>
    Public ReadOnly Property SelectedOfflineBlocks As IEnumerable(Of S7Data)
        Get
            Dim returnValue As New List(Of S7Data)
            For Each Lvi As ListViewItem In Me.ListViewOfflineBlocks.SelectedItems
                returnValue.Add(Lvi.Tag)
            Next
            Return returnValue
        End Get
    End Property

    Public ReadOnly Property SelectedOnlineBlocks As IEnumerable(Of S7Data)
        Get
            Dim returnValue As New List(Of S7Data)
            For Each Lvi As ListViewItem In Me.ListViewOnlineBlocks.SelectedItems
                returnValue.Add(Lvi.Tag)
            Next
            Return returnValue
        End Get
    End Property

    ''' <summary>
    ''' Only one controller read runs at a time. The refresh button stays disabled until
    ''' RunWorkerCompleted turns it back on.
    ''' </summary>
    Private Sub RefreshOnlineList()
        If Me.BackgroundWorkerOnlineList.IsBusy Then Exit Sub

        Me.ToolStripButtonRefresh.Enabled = False
        Me.BackgroundWorkerOnlineList.RunWorkerAsync()
    End Sub

    Private Sub RefreshOfflineList()
        If _SelectedTask Is Nothing Then Exit Sub
        RefreshList(_SelectedTask.BackupFile.BackupData.Blocks, Me.ListViewOfflineBlocks)
    End Sub

    ''' <summary>
    ''' Rebuilds the given list from scratch. Groups are added in a fixed order: OB, FB, FC and DB,
    ''' then Hardware, Markers and System Blocks. Any other code block type gets a group named after
    ''' its enum value when it first appears. A Nothing block list leaves the list empty, which is
    ''' also what a failed online read shows.
    ''' </summary>
    Private Sub RefreshList(blocks As IList(Of S7Data), Lv As ListView)
        Lv.Items.Clear()
        Lv.Groups.Clear()

        Dim CodeGroups As New Dictionary(Of DataTypes.PLCBlockType, ListViewGroup)

        Dim HardwareGroup As New ListViewGroup("Hardware")
        Dim MarkerGroup As New ListViewGroup("Markers")
        Dim SysBlocksGroup As New ListViewGroup("System Blocks")

        CodeGroups.Add(DataTypes.PLCBlockType.OB, New ListViewGroup("OB"))
        CodeGroups.Add(DataTypes.PLCBlockType.FB, New ListViewGroup("FB"))
        CodeGroups.Add(DataTypes.PLCBlockType.FC, New ListViewGroup("FC"))
        CodeGroups.Add(DataTypes.PLCBlockType.DB, New ListViewGroup("DB"))

        For Each grp As ListViewGroup In CodeGroups.Values
            Lv.Groups.Add(grp)
        Next

        Lv.Groups.Add(HardwareGroup)
        Lv.Groups.Add(MarkerGroup)
        Lv.Groups.Add(SysBlocksGroup)

        ' BeginUpdate is matched by EndUpdate on both exit paths, including the early exit when
        ' blocks is Nothing.
        Lv.BeginUpdate()

        If blocks Is Nothing Then
            Lv.EndUpdate()
            Exit Sub
        End If

        For Each block As S7Data In blocks
            ' isFiltered returns True when the block should be shown, so a False result skips the
            ' block.
            If Not isFiltered(block) Then
                'don't show it'
            Else
                Dim item As ListViewItem = Lv.Items.Add(block.ShortName)
                item.Tag = block
                item.SubItems.Add(block.LongName)
                item.SubItems.Add(block.BackupDate.ToString)
                ' These checks compare exact runtime types, unlike the TypeOf tests in isFiltered.
                ' A data block is cast to S7CodeBlockData to read its BlockType. An item of any
                ' other type is still listed, but with no group or image.
                If block.GetType = GetType(S7CodeBlockData) Or block.GetType = GetType(S7DataBlockData) Then
                    Dim BlockType As DataTypes.PLCBlockType = DirectCast(block, S7CodeBlockData).BlockType
                    If Not CodeGroups.ContainsKey(BlockType) Then
                        Dim Grp As New ListViewGroup(BlockType.ToString)
                        Lv.Groups.Add(Grp)
                        CodeGroups.Add(BlockType, Grp)
                    End If
                    item.Group = CodeGroups(BlockType)
                    ' The image key is the enum text, for example "OB" or "DB", so the image list
                    ' needs entries under those names.
                    item.ImageKey = BlockType.ToString
                ElseIf block.GetType = GetType(S7MarkerData) Then
                    item.Group = MarkerGroup
                    item.ImageKey = "Marker"
                ElseIf block.GetType = GetType(S7HWBlockData) Then
                    item.Group = HardwareGroup
                    item.ImageKey = "HW"
                End If
            End If

        Next

        Lv.EndUpdate()
    End Sub

    ''' <summary>
    ''' The parameterless overloads check the current offline selection. The overloads that take a
    ''' list check a given list, such as a drag payload.
    ''' </summary>
    Private Function IsOfflineHardwareSelected() As Boolean
        For Each Lvi As ListViewItem In Me.ListViewOfflineBlocks.SelectedItems
            If TypeOf Lvi.Tag Is S7HWBlockData Then Return True
        Next
        Return False
    End Function

    Private Function IsOfflineHardwareSelected(blocks As List(Of S7Data)) As Boolean
        For Each block As S7Data In blocks
            If TypeOf block Is S7HWBlockData Then Return True
        Next
        Return False
    End Function

    Private Function IsOfflineDataBlockSelected() As Boolean
        For Each Lvi As ListViewItem In Me.ListViewOfflineBlocks.SelectedItems
            If TypeOf Lvi.Tag Is S7DataBlockData Then Return True
        Next
        Return False
    End Function

    Private Function IsOfflineDataBlockSelected(blocks As List(Of S7Data)) As Boolean
        For Each block As S7Data In blocks
            If TypeOf block Is S7DataBlockData Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Scans the whole backup file and not the selection. Download-all uses this to decide whether
    ''' to show the hardware prompt.
    ''' </summary>
    Private Function IsBackupFileContainsHardware() As Boolean
        If _SelectedTask Is Nothing Then Return False

        For Each block As S7Data In _SelectedTask.BackupFile.BackupData.Blocks
            If TypeOf block Is S7HWBlockData Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Same content as SelectedOfflineBlocks but typed as List, which the upload, download and drag
    ''' code take.
    ''' </summary>
    Private Function GetOfflineSelectedBlocks() As List(Of S7Data)
        Dim returnValue As New List(Of S7Data)
        For Each Lvi As ListViewItem In Me.ListViewOfflineBlocks.SelectedItems
            returnValue.Add(Lvi.Tag)
        Next
        Return returnValue
    End Function

    Private Function GetOnlineSelectedBlocks() As List(Of S7Data)
        Dim returnValue As New List(Of S7Data)
        For Each Lvi As ListViewItem In Me.ListViewOnlineBlocks.SelectedItems
            returnValue.Add(Lvi.Tag)
        Next
        Return returnValue
    End Function

    ''' <summary>
    ''' Runs on the worker thread. With no task, or when GetOnlineBlocks throws, e.Result stays
    ''' Nothing, and the completed handler then shows an empty online list.
    ''' </summary>
    Private Sub BackgroundWorkerOnlineList_DoWork(sender As Object, e As ComponentModel.DoWorkEventArgs) Handles BackgroundWorkerOnlineList.DoWork
        If _SelectedTask Is Nothing Then Exit Sub
        Try
            e.Result = _SelectedTask.GetOnlineBlocks
        Catch ex As Exception
            e.Result = Nothing
        End Try
    End Sub

    Private Sub BackgroundWorkerOnlineList_RunWorkerCompleted(sender As Object, e As ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorkerOnlineList.RunWorkerCompleted
        ' e.Result is passed as the block list, so whatever DoWork stored, including Nothing,
        ' decides the contents.
        RefreshList(e.Result, Me.ListViewOnlineBlocks)
        Me.ToolStripButtonRefresh.Enabled = True
    End Sub

    Private Sub UploadSelectedBlocks()
        UploadSelectedBlocks(GetOnlineSelectedBlocks)
    End Sub

    ''' <summary>
    ''' After the upload, the backup file's block list is re-read so the offline view shows the new
    ''' contents.
    ''' </summary>
    Private Sub UploadSelectedBlocks(blocks As List(Of S7Data))
        _SelectedTask.DoUpload(blocks)

        RefreshOfflineList()
    End Sub

    Private Sub DownloadSelecteBlocks()
        DownloadSelecteBlocks(GetOfflineSelectedBlocks)
    End Sub

    ''' <summary>
    ''' The prompts run in order: a general warning, then a hardware warning if any hardware block
    ''' is included, then a data-block choice if any data block is included. Declining any of them
    ''' cancels the whole download. The data-block choice is written into the task's settings and
    ''' stays there for later downloads. The online list is re-read afterwards in the background.
    ''' </summary>
    Private Sub DownloadSelecteBlocks(blocks As List(Of S7Data))
        If Not MsgBox(LocalizedTextDownloadWarning.ToString, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            Exit Sub
        End If
        If IsOfflineHardwareSelected(blocks) Then
            If Not MsgBox(LocalizedTextHWDownload.ToString, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                Exit Sub
            End If
        End If

        If IsOfflineDataBlockSelected(blocks) Then
            Dim Dlg As New DataBlockDownloadTypeDialog
            If Not Dlg.ShowDialog = DialogResult.Yes Then Exit Sub
            _SelectedTask.BackupProcessorSettings.DownloadOnlyCurrentDataForDatablocks = Dlg.DataOnly
        End If

        _SelectedTask.DoDownload(blocks)

        RefreshOnlineList()

    End Sub

    ''' <summary>
    ''' Only the first selected block is shown. Block.Data holds Base64 text. A data block is tested
    ''' before a code block so it opens in the DB view and not as AWL text. Any other type is shown
    ''' as raw bytes. Decode or parse errors appear in a modal exception dialog.
    ''' </summary>
    Private Sub ViewSelectedOfflineBlock()
        Try
            Dim selectedblocks As IEnumerable(Of S7Data) = Me.SelectedOfflineBlocks
            If selectedblocks.Count = 0 Then Exit Sub
            Dim Block As S7Data = selectedblocks(0)


            If TypeOf Block Is S7DataBlockData Then
                Dim Dlg As New DBViewDialog
                Dlg.DataBlock = MC7Converter.GetAWLBlock(Convert.FromBase64String(Block.Data), 0)
                Dlg.Show()
            ElseIf TypeOf Block Is S7CodeBlockData Then
                Dim Dlg As New AwlViewDialog
                Dlg.Awl = MC7Converter.GetAWLBlock(Convert.FromBase64String(Block.Data), 0).ToString
                Dlg.Show()
            Else
                Dim Dlg As New BinaryViewDialog
                Dlg.Binary = Convert.FromBase64String(Block.Data)
                Dlg.Show()
            End If
        Catch ex As Exception
            Dim Dlg As New ExceptionDialog(ex)
            Dlg.ShowDialog(Me)
        End Try


    End Sub

    ''' <summary>
    ''' Only code blocks, data blocks included, get a property grid. Any other selected type does
    ''' nothing.
    ''' </summary>
    Private Sub ViewPropertiesSelectedOfflineBlock()
        Try
            Dim selectedblocks As IEnumerable(Of S7Data) = Me.SelectedOfflineBlocks
            If selectedblocks.Count = 0 Then Exit Sub
            Dim Block As S7Data = selectedblocks(0)

            If TypeOf Block Is S7CodeBlockData Then
                Dim PlcBlock As DataTypes.Blocks.Step7V5.S7Block = MC7Converter.GetAWLBlock(Convert.FromBase64String(Block.Data), 0)
                Dim dlg As New ReadOnlyPropertyGridDialog(PlcBlock)
                dlg.Show(Me)
            End If
        Catch ex As Exception
            Dim Dlg As New ExceptionDialog(ex)
            Dlg.ShowDialog(Me)
        End Try


    End Sub

    ''' <summary>
    ''' Dropping online blocks onto the offline list uploads them. A payload of any other type is
    ''' ignored.
    ''' </summary>
    Private Sub ListViewOfflineBlocks_DragDrop(sender As Object, e As DragEventArgs) Handles ListViewOfflineBlocks.DragDrop
        Dim Data As OnlineSelection = e.Data.GetData(GetType(OnlineSelection))
        If Data Is Nothing Then Exit Sub
        UploadSelectedBlocks(Data.Data)
    End Sub

    ''' <summary>
    ''' Dropping offline blocks onto the online list downloads them, going through the same prompts
    ''' as the Download button.
    ''' </summary>
    Private Sub ListViewOnlineBlocks_DragDrop(sender As Object, e As DragEventArgs) Handles ListViewOnlineBlocks.DragDrop
        Dim Data As OfflineSelection = e.Data.GetData(GetType(OfflineSelection))
        If Data Is Nothing Then Exit Sub
        DownloadSelecteBlocks(Data.Data)
    End Sub

    ''' <summary>
    ''' Shows the copy cursor only for a drag that started in the online list. Any other drag gets
    ''' None, so no drop happens.
    ''' </summary>
    Private Sub ListViewOfflineBlocks_DragOver(sender As Object, e As DragEventArgs) Handles ListViewOfflineBlocks.DragOver
        Dim Data As OnlineSelection = e.Data.GetData(GetType(OnlineSelection))
        If Data Is Nothing Then
            e.Effect = DragDropEffects.None
            Exit Sub
        End If
        e.Effect = DragDropEffects.Copy
    End Sub

    Private Sub ListViewOnlineBlocks_DragOver(sender As Object, e As DragEventArgs) Handles ListViewOnlineBlocks.DragOver
        Dim Data As OfflineSelection = e.Data.GetData(GetType(OfflineSelection))
        If Data Is Nothing Then
            e.Effect = DragDropEffects.None
            Exit Sub
        End If
        e.Effect = DragDropEffects.Copy
    End Sub

    ''' <summary>
    ''' The payload is taken from the selection when the drag starts, so later selection changes do
    ''' not affect it.
    ''' </summary>
    Private Sub ListViewOfflineBlocks_ItemDrag(sender As Object, e As ItemDragEventArgs) Handles ListViewOfflineBlocks.ItemDrag
        Dim drag As New OfflineSelection With {.Data = GetOfflineSelectedBlocks()}
        Me.DoDragDrop(drag, DragDropEffects.Copy)
    End Sub

    Private Sub ListViewOnlineBlocks_ItemDrag(sender As Object, e As ItemDragEventArgs) Handles ListViewOnlineBlocks.ItemDrag
        Dim drag As New OnlineSelection With {.Data = GetOnlineSelectedBlocks()}
        Me.DoDragDrop(drag, DragDropEffects.Copy)
    End Sub

    Private Sub ToolStripButtonRefresh_Click(sender As Object, e As EventArgs) Handles ToolStripButtonRefresh.Click
        ' While a controller read is running, the click does nothing, so the offline list is not
        ' rebuilt either.
        If Me.BackgroundWorkerOnlineList.IsBusy Then Exit Sub

        RefreshOnlineList()
        RefreshOfflineList()
    End Sub

    Private Sub ButtonUpload_Click(sender As Object, e As EventArgs) Handles ButtonUpload.Click
        UploadSelectedBlocks()
    End Sub

    Private Sub ButtonDownload_Click(sender As Object, e As EventArgs) Handles ButtonDownload.Click
        DownloadSelecteBlocks()
    End Sub

    Private Sub ButtonUpploadAll_Click(sender As Object, e As EventArgs) Handles ButtonUpploadAll.Click
        ' Uploads every block through the task, then re-reads the offline list from the backup
        ' file.
        _SelectedTask.DoUploadAll()
        RefreshOfflineList()
    End Sub

    Private Sub ButtonDownloadAll_Click(sender As Object, e As EventArgs) Handles ButtonDownloadAll.Click
        If Not MsgBox(LocalizedTextDownloadWarning.ToString, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            Exit Sub
        End If
        ' The hardware prompt depends on the whole backup file. No data-block prompt is shown
        ' here, so the task keeps whatever DownloadOnlyCurrentDataForDatablocks value is already
        ' stored.
        If IsBackupFileContainsHardware() Then
            If Not MsgBox(LocalizedTextHWDownload.ToString, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                Exit Sub
            End If
        End If

        _SelectedTask.DoDownloadAll()
        RefreshOnlineList()
    End Sub

    Private Sub ListViewOfflineBlocks_DoubleClick(sender As Object, e As EventArgs) Handles ListViewOfflineBlocks.DoubleClick
        ViewSelectedOfflineBlock()
    End Sub

    Private Sub UploadToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles UploadToolStripMenuItem.Click
        UploadSelectedBlocks()
    End Sub

    Private Sub DownloadToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DownloadToolStripMenuItem.Click
        DownloadSelecteBlocks()
    End Sub

    Private Sub ExportAsBinaryToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ExportAsBinaryToolStripMenuItem.Click
        Try
            Dim Dlg As New FolderBrowserDialog
            If Not Dlg.ShowDialog = DialogResult.OK Then Exit Sub

            S7BackupBlockExporter.ExportToBinaryFile(Me.SelectedOfflineBlocks, New IO.DirectoryInfo(Dlg.SelectedPath))
        Catch ex As Exception
            Dim dlgg As New ExceptionDialog(ex)
            dlgg.ShowDialog(Me)
        End Try


    End Sub

    Private Sub ExportAsAWLToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ExportAsAWLToolStripMenuItem.Click
        Try
            Dim Dlg As New FolderBrowserDialog
            If Not Dlg.ShowDialog = DialogResult.OK Then Exit Sub

            S7BackupBlockExporter.ExportToAwlFile(Me.SelectedOfflineBlocks, New IO.DirectoryInfo(Dlg.SelectedPath))
        Catch ex As Exception
            Dim dlgg As New ExceptionDialog(ex)
            dlgg.ShowDialog(Me)
        End Try
    End Sub

    Private Sub ViewToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ViewToolStripMenuItem.Click
        ViewSelectedOfflineBlock()
    End Sub

    Private Sub ViewPropertiesToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ViewPropertiesToolStripMenuItem.Click
        ViewPropertiesSelectedOfflineBlock()
    End Sub

    ''' <summary>
    ''' Each header click flips the list's single sort direction, even when a different column is
    ''' clicked. The comparer is then rebuilt for the clicked column with the new direction.
    ''' </summary>
    Private Sub ListViewOfflineBlocks_ColumnClick(sender As Object, e As ColumnClickEventArgs) Handles ListViewOfflineBlocks.ColumnClick
        If Me.ListViewOfflineBlocks.Sorting = SortOrder.Ascending Then
            Me.ListViewOfflineBlocks.Sorting = SortOrder.Descending
        Else
            Me.ListViewOfflineBlocks.Sorting = SortOrder.Ascending
        End If
        Me.ListViewOfflineBlocks.ListViewItemSorter = New ListViewItemComparer(e.Column, Me.ListViewOfflineBlocks.Sorting)
        Me.ListViewOfflineBlocks.Sort()
    End Sub

    ''' <summary>
    ''' Returns whether the block passes the filter menu. A data block is governed by the
    ''' current-data item. A code block of type DB, FB, FC, OB or SDB is governed by its own item,
    ''' with SDB sharing the hardware item. Hardware and marker blocks have their own items. Any
    ''' other type, or any other code block type, falls through with the default False and is
    ''' hidden.
    ''' </summary>
    Private Function isFiltered(Block As S7Data) As Boolean
        ' A data block is also a code block, so it is tested first.
        If TypeOf Block Is S7DataBlockData Then
            Return Me.DatablockCurrentDataToolStripMenuItem.Checked
        ElseIf TypeOf Block Is S7CodeBlockData Then
            Dim CB As S7CodeBlockData = DirectCast(Block, S7CodeBlockData)

            Select Case CB.BlockType
                Case Is = DataTypes.PLCBlockType.DB
                    Return Me.DatablocksDBToolStripMenuItem.Checked
                Case DataTypes.PLCBlockType.FB
                    Return Me.FunctionBlocksFBToolStripMenuItem.Checked
                Case DataTypes.PLCBlockType.FC
                    Return Me.FunctionsFCToolStripMenuItem.Checked
                Case DataTypes.PLCBlockType.OB
                    Return Me.OrganizationBlocksOBToolStripMenuItem.Checked
                Case DataTypes.PLCBlockType.SDB
                    Return Me.HardwareConfigurationToolStripMenuItem.Checked
            End Select

        ElseIf TypeOf Block Is S7HWBlockData Then
            Return Me.HardwareConfigurationToolStripMenuItem.Checked
        ElseIf TypeOf Block Is S7MarkerData Then
            Return Me.MarkerToolStripMenuItem.Checked
        End If

    End Function

    ''' <summary>
    ''' Any filter change rebuilds both lists, and this starts a new controller read. An item's Click
    ''' comes once its check has flipped; the drop-down's item click comes before that.
    ''' </summary>
    Private Sub FilterToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles OrganizationBlocksOBToolStripMenuItem.Click, FunctionBlocksFBToolStripMenuItem.Click, FunctionsFCToolStripMenuItem.Click, DatablocksDBToolStripMenuItem.Click, DatablockCurrentDataToolStripMenuItem.Click, HardwareConfigurationToolStripMenuItem.Click, MarkerToolStripMenuItem.Click
        ' If a read is already running, RefreshOnlineList returns at once. That read's completion
        ' calls isFiltered when it rebuilds the list, so the new filter still applies to the
        ' online list.
        RefreshOfflineList()
        RefreshOnlineList()
    End Sub

End Class
