Imports System.IO
Imports DotNetSiemensPLCToolBoxLibrary.Communication
Imports SeldaRio.S7Backup
Imports Xunit

''' <summary>
''' Each test runs S7BackupCmd.exe as its own Mono process against one PlcSim process. The class
''' fixture starts that process once for all tests of the class, and xUnit passes it into the
''' constructor, so every test reads the same Port.
''' </summary>
Public Class S7BackupCmdTests
    Implements IClassFixture(Of PlcSimProcess)

    Private ReadOnly _Sim As PlcSimProcess

    Public Sub New(sim As PlcSimProcess)
        _Sim = sim
    End Sub

    ''' <summary>
    ''' Runs S7BackupCmd.exe with Mono as a user does; gives its exit code as the console sees it.
    ''' mpiAdapter (host:port) says where the MPI adapter listens.
    ''' </summary>
    Private Shared Function Run(arguments As String, Optional ByRef output As String = Nothing, Optional mpiAdapter As String = Nothing) As Integer
        ' The exe path is quoted so that a base directory with spaces stays one argument. The
        ' arguments are appended as they are, so every space in them splits them just as a console
        ' would.
        Dim info As New ProcessStartInfo("mono", """" & Path.Combine(AppContext.BaseDirectory, "S7BackupCmd.exe") & """ " & arguments) With {
            .UseShellExecute = False, .RedirectStandardOutput = True}
        ' The variable is set only on this start info, so it reaches the child process alone and
        ' not the test process. Its name is the library's own constant.
        If mpiAdapter IsNot Nothing Then info.EnvironmentVariables(PLCConnection.MpiAdapterVariable) = mpiAdapter
        Using p = Process.Start(info)
            ' Standard output is read to its end before WaitForExit. Waiting first could hang once
            ' the pipe buffer fills, because the child would block while writing.
            output = p.StandardOutput.ReadToEnd
            p.WaitForExit()
            ' On Mono under Unix an exit code arrives as 0 to 255. Subtracting 256 from anything
            ' above 127 restores a negative code: 253 becomes -3 and 255 becomes -1, the values
            ' ArgumentErrors expects.
            Return If(p.ExitCode > 127, p.ExitCode - 256, p.ExitCode)
        End Using
    End Function

    ''' <summary>
    ''' Each upload goes to a fresh temp file so no two runs share a destination. The helper asserts
    ''' exit code 0 and the confirmation line, then loads the written backup. The value in more is
    ''' passed through unchanged as extra switches.
    ''' </summary>
    Private Function Upload(blocks As String, Optional more As String = "") As S7BackupFile
        Dim dest = Path.Combine(Path.GetTempPath, Guid.NewGuid.ToString & ".s7bak")
        Dim output As String = Nothing
        Assert.Equal(0, Run(String.Format("-Tcp=127.0.0.1 -Port={0} -Upload -Blocks={1} -DestFile={2} {3}", _Sim.Port, blocks, dest, more), output))
        Assert.Contains("File saved at: " & dest, output)
        Return S7BackupFile.LoadNew(dest)
    End Function

    <Fact>
    Public Sub UploadAllWritesTheBackup()
        ' -Comment and -PlcName end up as the backup's comment and connection name, and the -Port
        ' value is kept in the stored connection settings.
        Dim file = Upload("All", "-Comment=nightly -PlcName=Press")
        Assert.Equal(11, file.BackupData.Blocks.Count)
        Assert.Equal("nightly", file.BackupData.Comment)
        Assert.Equal("Press", file.PLCConnection.ConnectionName)
        Assert.Equal(_Sim.Port, file.BackupData.ConnectionSettings.Port)
    End Sub

    <Fact>
    Public Sub SelectedBlocksWithKeywords()
        ' The expected names show how the list expands. The element "DB1;hw" adds a second DB1,
        ' asserted below to be a data-block entry, and HW. The keyword M adds the marker range
        ' MB0-MB254.
        Dim file = Upload("FC1,DB1;hw,M")
        Assert.Equal({"FC1", "DB1", "DB1", "HW", "MB0-MB254"}, file.BackupData.Blocks.Select(Function(b) b.ShortName))
        Assert.IsType(GetType(S7DataBlockData), file.BackupData.Blocks(2))

        ' The connection is taken from the file just written.
        Dim dest = Path.Combine(Path.GetTempPath, Guid.NewGuid.ToString & ".s7bak")
        ' The file written here supplies the connection for the -ConfigFile run below. -U is the
        ' short form of -Upload.
        Dim source = Upload("OB1").FileName
        Assert.Equal(0, Run(String.Format("-ConfigFile={0} -U -Blocks=FC2 -DestFile={1} -Comment=again -PlcName=Line2", source, dest)))
        Dim again = S7BackupFile.LoadNew(dest)
        ' The new file holds FC2 and then OB1, so the blocks already in the config file are kept
        ' behind the newly uploaded one.
        Assert.Equal({"FC2", "OB1"}, again.BackupData.Blocks.Select(Function(b) b.ShortName))
        ' The comment and name come from this run's switches, not from the config file.
        Assert.Equal({"again", "Line2"}, {again.BackupData.Comment, again.PLCConnection.ConnectionName})
    End Sub

    <Fact>
    Public Sub UploadOverTheMpiAdapter()
        Dim dest = Path.Combine(Path.GetTempPath, Guid.NewGuid.ToString & ".s7bak")
        ' The environment variable points the MPI adapter at the PlcSim port as host:port. -Port
        ' is read as the serial port here, and COM1 is what gets stored.
        Assert.Equal(0, Run("-Mpi=2 -Port=COM1 -Upload -Blocks=All -DestFile=" & dest, mpiAdapter:="127.0.0.1:" & _Sim.Port))
        Dim file = S7BackupFile.LoadNew(dest)
        Assert.Equal(11, file.BackupData.Blocks.Count)
        Assert.Equal(LibNodaveConnectionTypes.MPI_über_Serial_Adapter, file.PLCConnection.ConnectionType)
        Assert.Equal(2, file.PLCConnection.CpuMpi)
        Assert.Equal("COM1", file.PLCConnection.ComPort)

        ' Without -Port the adapter is taken on COM1.
        Assert.Equal(0, Run("-Mpi=2 -Upload -Blocks=FC1 -DestFile=" & dest, mpiAdapter:="127.0.0.1:" & _Sim.Port))
        ' The second run overwrote dest, so this reads the file written without -Port.
        Assert.Equal("COM1", S7BackupFile.LoadNew(dest).PLCConnection.ComPort)
    End Sub

    ''' <summary>
    ''' Each case gives an exit code and a piece of the printed output. -3 comes for help and for
    ''' argument errors found while parsing. -1 comes for failures raised later, such as converting
    ''' "x" to the port or the unsupported download (-D).
    ''' </summary>
    <Theory>
    <InlineData("-help", -3, "Information")>
    <InlineData("-Tcp=127.0.0.1 -Blocks=All -DestFile=x.s7bak", -3, "No action specified")>
    <InlineData("-Tcp=127.0.0.1 -U -DestFile=x.s7bak", -3, "No blocks to load specified")>
    <InlineData("-Tcp=127.0.0.1 -U -Blocks=All -Bogus", -3, "Unknown argument '-Bogus'")>
    <InlineData("-Mpi=two -U -Blocks=All -DestFile=x.s7bak", -3, "Invalid value 'two' for argument '-Mpi'")>
    <InlineData("-Tcp=127.0.0.1 -Port=x -U -Blocks=All -DestFile=x.s7bak", -1, "Conversion from string ""x"" to type 'Integer' is not valid")>
    <InlineData("-Tcp=127.0.0.1 -D -Blocks=All -DestFile=x.s7bak", -1, "not supported")>
    Public Sub ArgumentErrors(arguments As String, exitCode As Integer, message As String)
        Dim output As String = Nothing
        Assert.Equal(exitCode, Run(arguments, output))
        Assert.Contains(message, output)
    End Sub

    <Fact>
    Public Sub NoPlcListeningFails()
        Dim dest = Path.Combine(Path.GetTempPath, Guid.NewGuid.ToString & ".s7bak")
        ' FreePort hands back a port that was just released, so nothing listens there. The
        ' connection fails with -1, and no file may be left behind.
        Assert.Equal(-1, Run(String.Format("-Tcp=127.0.0.1 -Port={0} -U -Blocks=FC1 -DestFile={1}", PlcSimProcess.FreePort, dest)))
        Assert.False(File.Exists(dest))
    End Sub
End Class
