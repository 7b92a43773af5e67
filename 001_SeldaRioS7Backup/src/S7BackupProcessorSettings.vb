Public Class S7BackupProcessorSettings
    ''' <summary>
    ''' When set, a data block's current data is written into the block on the PLC instead of
    ''' downloading the whole block.
    ''' </summary>
    Public Property DownloadOnlyCurrentDataForDatablocks As Boolean
End Class
