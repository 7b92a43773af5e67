Imports System.IO
Imports DotNetSiemensPLCToolBoxLibrary.PLCs.S7_xxx.MC7

''' <summary>
''' Writes backed-up blocks to a folder, one file per block named after the block.
''' </summary>
Public Class S7BackupBlockExporter

    Public Shared Sub ExportToBinaryFile(ByVal blocks As IEnumerable(Of S7Data), ByVal folder As DirectoryInfo)
        For Each block In blocks
            File.WriteAllBytes(Path.Combine(folder.FullName, block.ShortName & ".bin"), Convert.FromBase64String(block.Data))
        Next
    End Sub

    ''' <summary>
    ''' Only blocks that have an AWL form (code and data blocks) are written.
    ''' </summary>
    Public Shared Sub ExportToAwlFile(ByVal blocks As IEnumerable(Of S7Data), ByVal folder As DirectoryInfo)
        For Each block In blocks.OfType(Of S7CodeBlockData)()
            Dim awl As String = MC7Converter.GetAWLBlock(Convert.FromBase64String(block.Data), 0).ToString
            File.WriteAllText(Path.Combine(folder.FullName, block.ShortName & ".awl"), awl)
        Next
    End Sub

End Class
