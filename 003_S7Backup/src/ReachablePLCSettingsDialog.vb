' Dialog for editing a shared S7ReachablePLCScannerSettings object: it lists network adapters as
' checkable rows and edits a timeout value. On load, RefreshView fills the list from
' S7ReachablePLCScanner.GetAvailableNiCs, checks every adapter whose Id is not in
' NicIdExcludeList, and shows CheckTimeout. Check and timeout changes are written straight into
' Settings, so Settings must be assigned before the form loads. The _refresh flag keeps the checks
' set while filling from being written back.
Imports SeldaRio.Commons
Imports SeldaRio.S7Backup
Imports System.Net.NetworkInformation
Imports System.Net.Sockets

Public Class ReachablePLCSettingsDialog
    Private _Settings As S7ReachablePLCScannerSettings
    ''' <summary>
    ''' True only while RefreshView fills the list, so ItemChecked ignores check changes made by
    ''' code.
    ''' </summary>
    Private _refresh As Boolean = False
    Public Property Settings As S7ReachablePLCScannerSettings
        Get
            Return _Settings
        End Get
        Set(ByVal value As S7ReachablePLCScannerSettings)
            _Settings = value
        End Set
    End Property
    Sub New()
        InitializeComponent()
    End Sub
    Sub New(ByVal settings As S7ReachablePLCScannerSettings)
        InitializeComponent()
        _Settings = settings
    End Sub
    Private Sub RefreshView()
        _refresh = True
        ListViewNICs.Items.Clear()
        Dim Adapters As List(Of NetworkInterface)
        Adapters = S7ReachablePLCScanner.GetAvailableNiCs
        For Each NIC As NetworkInterface In Adapters
            Dim NicItem As ListViewItem
            NicItem = ListViewNICs.Items.Add(NIC.NetworkInterfaceType.ToString)
            NicItem.SubItems.Add(NIC.Name)
            NicItem.SubItems.Add(NIC.OperationalStatus.ToString)
            ' The adapter object is kept on the row so ItemChecked can read its Id.
            NicItem.Tag = NIC
            Dim ips = ""
            For Each Adress As UnicastIPAddressInformation In NIC.GetIPProperties.UnicastAddresses
                If (Adress.Address.AddressFamily = AddressFamily.InterNetwork) Then
                    ips &= Adress.Address.ToString & "; "
                End If
            Next
            ips = ips.TrimEnd(" "c).Trim(";"c)
            NicItem.SubItems.Add(ips)
            ' A checked row means the adapter is not excluded.
            NicItem.Checked = Not Settings.NicIdExcludeList.Contains(NIC.Id)
            If (NIC.OperationalStatus <> OperationalStatus.Up) Then
                NicItem.ForeColor = Color.Gray
            End If

            ' The first matching test wins, and name tests come before type tests, so a loopback
            ' adapter gets "Virtual"; unmatched types fall back to "Ethernet".
            If (NIC.Name.ToLower.Contains("loopback") Or NIC.Name.ToLower.Contains("vmware")) Then
                NicItem.ImageKey = "Virtual"
            ElseIf (NIC.Name.ToLower.Contains("bluetooth")) Then
                NicItem.ImageKey = "Bluetooth"
            ElseIf (NIC.NetworkInterfaceType.ToString.ToLower.Contains("ethernet")) Then
                NicItem.ImageKey = "Ethernet"
            ElseIf (NIC.NetworkInterfaceType.ToString.ToLower.Contains("wifi") Or NIC.NetworkInterfaceType.ToString.ToLower.Contains("wireless")) Then
                NicItem.ImageKey = "Wifi"
            Else
                NicItem.ImageKey = "Ethernet"
            End If

        Next
        ' Setting Value also raises ValueChanged, which writes the same timeout back to Settings.
        NumericUpDownTimeout.Value = CDec(Settings.CheckTimeout.TotalMilliseconds)
        _refresh = False
    End Sub
    Private Sub ListViewNICs_ItemChecked(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckedEventArgs) Handles ListViewNICs.ItemChecked
        If (_refresh) Then
            Return
        End If
        Dim NIC As NetworkInterface
        NIC = CType(e.Item.Tag, NetworkInterface)
        If (e.Item.Checked) Then
            If (Settings.NicIdExcludeList.Contains(NIC.Id)) Then
                Settings.NicIdExcludeList.Remove(NIC.Id)
            End If
        Else
            Settings.NicIdExcludeList.Add(NIC.Id)
        End If
    End Sub

    Private Sub ReachablePLCSettingsDialog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        RefreshView()
    End Sub

    Private Sub NumericUpDownTimeout_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NumericUpDownTimeout.ValueChanged
        ' The control holds milliseconds, e.g. 500 becomes a half-second TimeSpan.
        Settings.CheckTimeout = TimeSpan.FromMilliseconds(CDbl(NumericUpDownTimeout.Value))
    End Sub
End Class
