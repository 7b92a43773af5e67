Imports System.Collections.Concurrent
Imports System.Net.NetworkInformation
Imports System.Net.Sockets
Imports DotNetSiemensPLCToolBoxLibrary.Communication

Public Class S7ReachablePLCScannerSettings
    ''' <summary>
    ''' Ids of the network adapters not to scan.
    ''' </summary>
    Public Property NicIdExcludeList As New List(Of String)
    ''' <summary>
    ''' How long to wait for each host to answer.
    ''' </summary>
    Public Property CheckTimeout As TimeSpan = TimeSpan.FromMilliseconds(200)
    ''' <summary>
    ''' The TCP port a PLC answers on.
    ''' </summary>
    Public Property Port As Integer = 102
End Class

''' <summary>
''' A PLC found by the scanner, with the settings to connect to it.
''' </summary>
Public Class S7ReachablePLC
    Public ReadOnly Property S7ConnectionSettings As PLCConnectionConfiguration

    Public Sub New(ByVal settings As PLCConnectionConfiguration)
        _S7ConnectionSettings = settings
    End Sub

    Public Overrides Function ToString() As String
        Return S7ConnectionSettings.CpuIP
    End Function
End Class

''' <summary>
''' Finds PLCs by trying the PLC port on every host of the /24 network of each IPv4 address of
''' the adapters that are not excluded.
''' </summary>
Public Class S7ReachablePLCScanner
    Public Property Settings As S7ReachablePLCScannerSettings

    Public Sub New(ByVal settings As S7ReachablePLCScannerSettings)
        Me.Settings = settings
    End Sub

    Public Shared Function GetAvailableNiCs() As List(Of NetworkInterface)
        Return NetworkInterface.GetAllNetworkInterfaces().ToList
    End Function

    Public Function Scan() As List(Of S7ReachablePLC)
        Dim hosts As New List(Of String)
        For Each nic In GetAvailableNiCs()
            If Settings.NicIdExcludeList.Contains(nic.Id) Then Continue For
            For Each address In nic.GetIPProperties.UnicastAddresses
                If address.Address.AddressFamily <> AddressFamily.InterNetwork Then Continue For
                Dim b = address.Address.GetAddressBytes
                For host As Integer = 1 To 254
                    hosts.Add(String.Format("{0}.{1}.{2}.{3}", b(0), b(1), b(2), host))
                Next
            Next
        Next

        Dim found As New ConcurrentBag(Of String)
        Parallel.ForEach(hosts.Distinct, New ParallelOptions With {.MaxDegreeOfParallelism = 32},
                         Sub(host)
                             If IsReachable(host) Then found.Add(host)
                         End Sub)

        Return found.OrderBy(Function(h) hosts.IndexOf(h)).Select(
            Function(h) New S7ReachablePLC(New PLCConnectionConfiguration With {.ConnectionName = h, .CpuIP = h, .Port = Settings.Port})).ToList
    End Function

    Private Function IsReachable(ByVal host As String) As Boolean
        Using client As New Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp) With {.Blocking = False}
            Try
                client.Connect(Net.IPAddress.Parse(host), Settings.Port)
            Catch ex As SocketException When ex.SocketErrorCode = SocketError.WouldBlock OrElse ex.SocketErrorCode = SocketError.InProgress
            Catch ex As SocketException
                Return False
            End Try
            ' Writable within the timeout means connected; a refused connection shows as an error.
            Return client.Poll(CInt(Settings.CheckTimeout.TotalMilliseconds * 1000), SelectMode.SelectWrite) AndAlso
                Not client.Poll(0, SelectMode.SelectError)
        End Using
    End Function
End Class
