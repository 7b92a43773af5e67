Imports System.IO
Imports System.Net.NetworkInformation
Imports DotNetSiemensPLCToolBoxLibrary.Communication
Imports DotNetSiemensPLCToolBoxLibrary.DataTypes
Imports SeldaRio.S7Backup
Imports Xunit

''' <summary>
''' These tests drive the S7Backup library in-process against the fixture's PlcSim process:
''' processor runs, saving and loading files, the upgrade of old files, and the network scanner.
''' </summary>
Public Class S7BackupLibraryTests
    Implements IClassFixture(Of PlcSimProcess)

    Private ReadOnly _Sim As PlcSimProcess

    Public Sub New(sim As PlcSimProcess)
        _Sim = sim
    End Sub

    ''' <summary>
    ''' Gives a new backup file whose connection points at the PlcSim port on loopback. Every test
    ''' builds its own file and processor, so no run state carries over between tests.
    ''' </summary>
    Private Function NewFile() As S7BackupFile
        Dim file As New S7BackupFile
        file.PLCConnection.CpuIP = "127.0.0.1"
        file.PLCConnection.Port = _Sim.Port
        Return file
    End Function

    ''' <summary>
    ''' A GUID name in the temp folder, so files written by different tests never collide.
    ''' </summary>
    Private Shared Function TempFile() As String
        Return Path.Combine(Path.GetTempPath, Guid.NewGuid.ToString & ".s7bak")
    End Function

    <Fact>
    Public Sub UploadAllSaveAndLoadBack()
        Dim file = NewFile()
        Dim processor As New S7BackupProcessor(file)
        ' The asserts right after this call rely on the run having finished by the time UploadAll
        ' returns.
        processor.UploadAll()
        Assert.True(file.isDirty)
        ' A nonzero rate shows that bytes and elapsed time were both counted.
        Assert.True(processor.ProcessedBytesPerSecond > 0)
        Dim name = TempFile()
        file.Save(name)
        ' Save with a name both sets FileName and clears the dirty flag.
        Assert.Equal(name, file.FileName)
        Assert.False(file.isDirty)
        Dim loaded = S7BackupFile.LoadNew(name)
        ' Blocks are compared by their Base64 Data strings in order, so save and load must keep
        ' both content and order.
        Assert.Equal(file.BackupData.Blocks.Select(Function(b) b.Data), loaded.BackupData.Blocks.Select(Function(b) b.Data))
        Assert.False(loaded.isDirty)
        ' Load without an argument reads back from FileName, which Save set above, and leaves the
        ' file clean.
        file.Load()
        Assert.False(file.isDirty)
    End Sub

    <Fact>
    Public Sub DownloadChangedDataThenUploadAgainTakesTheNewData()
        Dim file = NewFile()
        Dim processor As New S7BackupProcessor(file)
        ' Four marker bytes from MB0, plus DB2.
        processor.Upload({New S7MarkerData(0, 4), New S7DataBlockData(2)})
        Dim markers = file.BackupData.Blocks(0)
        ' Data holds the block as Base64. It is decoded, byte 3 (MB3) is set to 99, and it is
        ' encoded again, so the download has a visible change to write.
        Dim changed = Convert.FromBase64String(markers.Data)
        changed(3) = 99
        markers.Data = Convert.ToBase64String(changed)
        ' Only the current values of DB2 are written; a DB the PLC lacks then fails.
        processor.Settings.DownloadOnlyCurrentDataForDatablocks = True
        ' The failing DB9 comes last, after the two blocks that must still be written.
        Dim missing As New S7DataBlockData(9) With {.Data = file.BackupData.Blocks(1).Data}
        processor.Download({markers, file.BackupData.Blocks(1), missing})
        ' A failing block does not throw from Download: its name is recorded in
        ' processor.Exception.
        Assert.Contains("DB9", processor.Exception.Message)

        ' The same marker range is uploaded again and replaces the stored entry. There are still 2
        ' blocks and 4 bytes processed, and byte 3 reads back as 99, so the marker write reached
        ' the PLC before DB9 failed.
        processor.Upload({New S7MarkerData(0, 4)})
        Assert.Equal(4, processor.ProcessedBytes)
        Assert.Equal(2, file.BackupData.Blocks.Count)
        Assert.Equal(99, Convert.FromBase64String(file.BackupData.Blocks(0).Data)(3))
    End Sub

    <Fact>
    Public Sub AbortStopsBeforeTheNextBlock()
        Dim file = NewFile()
        Dim processor As New S7BackupProcessor(file)
        ' BlockEnd is raised after each block, so an abort there lets FC1 finish and stops the run
        ' before OB1.
        AddHandler processor.BlockEnd, Sub(s, e) processor.Abort()
        processor.Upload({New S7CodeBlockData(1, PLCBlockType.FC), New S7CodeBlockData(1, PLCBlockType.OB)})
        Assert.Equal(S7BackupProcessor.RunningState.Aborted, processor.State)
        Assert.Equal({"FC1"}, file.BackupData.Blocks.Select(Function(b) b.ShortName))
        ' An aborted run still leaves the connection closed.
        Assert.False(processor.PLCConnection.Connected)

        ' The handler is still attached, so passing the same block twice lets the download abort
        ' after its first block too.
        processor.Download({file.BackupData.Blocks(0), file.BackupData.Blocks(0)})
        Assert.Equal(S7BackupProcessor.RunningState.Aborted, processor.State)
        Assert.False(processor.PLCConnection.Connected)
    End Sub

    <Fact>
    Public Sub RunStartedWhileRunningIsRefusedAndTheRunGoesOn()
        Dim file = NewFile()
        Dim processor As New S7BackupProcessor(file)
        Dim first As New S7CodeBlockData(1, PLCBlockType.FC)
        Dim refused As New List(Of Exception)
        ' The nested Upload and DownloadAll are tried while FC1 begins, in the middle of the run.
        ' Record.Exception catches what each throws so the handler goes on.
        AddHandler processor.BlockBegin, Sub(s, e) If e.S7Data Is first Then refused.AddRange({Record.Exception(Sub() processor.Upload({New S7CodeBlockData(1, PLCBlockType.OB)})), Record.Exception(Sub() processor.DownloadAll())})
        processor.Upload({first, New S7CodeBlockData(2, PLCBlockType.FC)})
        ' Both nested calls are refused with InvalidOperationException. The outer run records no
        ' error and still uploads FC2.
        Assert.Equal(2, refused.OfType(Of InvalidOperationException).Count)
        Assert.Equal(S7BackupProcessor.RunningState.Completed, processor.State)
        Assert.Null(processor.Exception)
        Assert.Equal({"FC1", "FC2"}, file.BackupData.Blocks.Select(Function(b) b.ShortName))
    End Sub

    <Fact>
    Public Sub UploadOfAMissingBlockFailsThatBlockOnly()
        Dim file = NewFile()
        Dim processor As New S7BackupProcessor(file)
        ' FC99 is not on the PLC. Its failure is recorded in Exception, the HW block after it is
        ' still uploaded, and the run ends as Completed.
        processor.Upload({New S7CodeBlockData(99, PLCBlockType.FC), New S7HWBlockData()})
        Assert.Equal(S7BackupProcessor.RunningState.Completed, processor.State)
        Assert.Contains("FC99", processor.Exception.Message)
        ' Only the HW block is stored, because the failed FC99 adds no entry.
        Assert.Equal(66, file.BackupData.Blocks.Single.Length)
    End Sub

    <Fact>
    Public Sub Version3FileIsUpgradedOnLoad()
        Dim name = TempFile()
        ' One block element: {0} takes the class name and {1} the BlockType, both filled in below.
        Dim block = "<Complex type='SeldaRio.S7Backup.{0}'><Properties><Simple name='BlockType' value='{1}'/><Simple name='BlockNumber' value='1'/></Properties></Complex>"
        ' Older files hold the timeouts as bare numbers.
        IO.File.WriteAllText(name, "<Complex name='S7Backup'><Properties><Simple name='FileVersion' value='3.0.0.0'/><Complex name='BackupData'><Properties><Collection name='Blocks'><Items>" &
            String.Format(block, "S7DataBlockData", "DB") & String.Format(block, "S7CodeBlockData", "DB") & String.Format(block, "S7CodeBlockData", "FC") &
            "</Items></Collection></Properties></Complex><Complex name='PLCConnection'><Properties><Simple name='Timeout' value='5000'/><Simple name='TimeoutIPConnect' value='5000'/></Properties></Complex></Properties></Complex>")
        Dim loaded = S7BackupFile.LoadNew(name)
        Assert.Equal("4.0.0.0", loaded.FileVersion)
        Assert.Equal({GetType(S7DataBlockData), GetType(S7CodeBlockData)}, loaded.BackupData.Blocks.Select(Function(b) b.GetType))
        Assert.Equal({"DB1", "FC1"}, loaded.BackupData.Blocks.Select(Function(b) b.ShortName))
        ' Timeout 5000 becomes 5 ms, while TimeoutIPConnect 5000 becomes 5000 ms, so the upgrade
        ' reads the two old numbers differently.
        Assert.Equal(TimeSpan.FromMilliseconds(5), loaded.PLCConnection.Timeout)
        Assert.Equal(TimeSpan.FromMilliseconds(5000), loaded.PLCConnection.TimeoutIPConnect)
    End Sub

    <Fact>
    Public Sub FileWithoutVersionFailsToLoad()
        Dim name = TempFile()
        IO.File.WriteAllText(name, "<Complex name='S7Backup'><Properties/></Complex>")
        ' A file with no FileVersion must fail to load.
        Assert.ThrowsAny(Of Exception)(Sub() S7BackupFile.LoadNew(name))
    End Sub

    <Fact>
    Public Sub FileNamedWithBracesThatFailsToLoadThrowsTheCause()
        ' The braces in the name check that the real cause still comes through: the thrown message
        ' must carry the bad CpuRack value zz.
        Dim name = Path.Combine(Path.GetTempPath, "bad{1}" & Guid.NewGuid.ToString & ".s7bak")
        IO.File.WriteAllText(name, "<Complex name='S7Backup'><Properties><Simple name='FileVersion' value='4.0.0.0'/><Complex name='PLCConnection'><Properties><Simple name='CpuRack' value='zz'/></Properties></Complex></Properties></Complex>")
        Dim ex = Assert.ThrowsAny(Of Exception)(Sub() S7BackupFile.LoadNew(name))
        Assert.Contains("zz", ex.Message)
    End Sub

    <Fact>
    Public Sub ScannerFindsTheStandInOnLoopback()
        Dim settings As New S7ReachablePLCScannerSettings With {.Port = _Sim.Port}
        For Each nic In S7ReachablePLCScanner.GetAvailableNiCs.Where(Function(n) n.NetworkInterfaceType <> NetworkInterfaceType.Loopback)
            settings.NicIdExcludeList.Add(nic.Id)
        Next
        Dim found = New S7ReachablePLCScanner(settings).Scan()
        Assert.Equal({"127.0.0.1"}, found.Select(Function(p) p.S7ConnectionSettings.CpuIP))
        Assert.Equal(_Sim.Port, found(0).S7ConnectionSettings.Port)
    End Sub
End Class
