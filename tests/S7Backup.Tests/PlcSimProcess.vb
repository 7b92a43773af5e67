Imports System.IO
Imports System.Net
Imports System.Net.Sockets

''' <summary>
''' Runs the PLC stand-in (stubs/PlcSim) on a free loopback port while a test class runs.
''' </summary>
Public Class PlcSimProcess
    Implements IDisposable

    Public ReadOnly Property Port As Integer
    Private ReadOnly _Process As Process

    Public Shared Function FreePort() As Integer
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        FreePort = CType(listener.LocalEndpoint, IPEndPoint).Port
        listener.Stop()
    End Function

    Public Sub New()
        _Port = FreePort()
        Dim folder = New DirectoryInfo(AppContext.BaseDirectory)
        Do Until Directory.Exists(Path.Combine(folder.FullName, "stubs", "PlcSim", "Blocks"))
            folder = folder.Parent
        Loop
        _Process = Process.Start(New ProcessStartInfo("mono", String.Format("""{0}"" {1} ""{2}""", Path.Combine(AppContext.BaseDirectory, "PlcSim.exe"), Port, Path.Combine(folder.FullName, "stubs", "PlcSim", "Blocks"))) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        ' The stand-in writes its first line once it listens.
        _Process.StandardOutput.ReadLine()
        _Process.StandardOutput.ReadToEndAsync()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _Process.Kill()
        _Process.Dispose()
    End Sub
End Class
