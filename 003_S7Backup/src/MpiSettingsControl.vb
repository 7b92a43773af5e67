' Lets the user edit the serial MPI settings of a PLCConnectionConfiguration inside a WinForms
' user control. Assigning SelectedSettings clears the bindings to the old object and then attaches
' the new one. COM port, parity and both MPI addresses are data-bound and write back on each
' change, while bus speed is copied by hand through wrapper items. The constructor fills the
' choice lists before any settings can be attached, so Attach can find a matching speed item.
Imports DotNetSiemensPLCToolBoxLibrary.Communication

Public Class MpiSettingsControl

    ''' <summary>
    ''' Pairs a bus speed with its display label; ComboBox shows items through ToString, so only
    ''' Text appears in the list.
    ''' </summary>
    Private Class ConnectionSpeedComboBoxItem
        Public Property Speed As LibNodaveConnectionBusSpeed
        Public Property Text As String

        Public Overrides Function ToString() As String
            Return Text
        End Function
    End Class

    Private _SelectedSettings As PLCConnectionConfiguration

    Public Property SelectedSettings As PLCConnectionConfiguration
        Get
            Return _SelectedSettings
        End Get
        Set(value As PLCConnectionConfiguration)
            ' Bindings must be cleared before the swap, since WinForms rejects a second binding to
            ' the same control property.
            Detach()
            _SelectedSettings = value
            Attach()
        End Set
    End Property

    Private Sub Attach()
        ' With no settings the control is disabled and no bindings are added, so the fields stay
        ' empty of links to any object.
        Me.Enabled = _SelectedSettings IsNot Nothing
        If _SelectedSettings Is Nothing Then Return

        ' If no item matches the configured speed, SelectedIndex keeps its earlier value. Setting
        ' it raises SelectedIndexChanged, which writes that same speed back to the settings.
        For Each item As ConnectionSpeedComboBoxItem In ComboBoxComPortSpeed.Items
            If item.Speed = SelectedSettings.BusSpeed Then ComboBoxComPortSpeed.SelectedIndex = ComboBoxComPortSpeed.Items.IndexOf(item)
        Next
        ComboBoxComPort.DataBindings.Add(New Binding("Text", _SelectedSettings, "COMPort", False, DataSourceUpdateMode.OnPropertyChanged))
        ' SelectedItem can only match because InitView adds the parity values as the enum values
        ' themselves.
        ComboBoxParity.DataBindings.Add(New Binding("SelectedItem", _SelectedSettings, "ComPortParity", False, DataSourceUpdateMode.OnPropertyChanged))
        NumericUpDownLoaclMPI.DataBindings.Add(New Binding("Value", _SelectedSettings, "LokalMPI", False, DataSourceUpdateMode.OnPropertyChanged))
        NumericUpDownPlcMPI.DataBindings.Add(New Binding("Value", _SelectedSettings, "CpuMPI", False, DataSourceUpdateMode.OnPropertyChanged))
    End Sub

    Private Sub Detach()
        ComboBoxComPort.DataBindings.Clear()
        ComboBoxParity.DataBindings.Clear()
        NumericUpDownLoaclMPI.DataBindings.Clear()
        NumericUpDownPlcMPI.DataBindings.Clear()

        If _SelectedSettings Is Nothing Then Return
    End Sub

    ''' <summary>
    ''' Called once from the constructor, so the speed, parity and port lists are fixed at that
    ''' point.
    ''' </summary>
    Private Sub InitView()
        ComboBoxComPortSpeed.Items.Add(New ConnectionSpeedComboBoxItem With {.Speed = LibNodaveConnectionBusSpeed.Speed9k, .Text = "9.6 kbps"})
        ComboBoxComPortSpeed.Items.Add(New ConnectionSpeedComboBoxItem With {.Speed = LibNodaveConnectionBusSpeed.Speed19k, .Text = "19.2 kbps"})
        ComboBoxComPortSpeed.Items.Add(New ConnectionSpeedComboBoxItem With {.Speed = LibNodaveConnectionBusSpeed.Speed45k, .Text = "45.45 kbps"})
        ComboBoxComPortSpeed.Items.Add(New ConnectionSpeedComboBoxItem With {.Speed = LibNodaveConnectionBusSpeed.Speed93k, .Text = "93.75 kbps"})
        ComboBoxComPortSpeed.Items.Add(New ConnectionSpeedComboBoxItem With {.Speed = LibNodaveConnectionBusSpeed.Speed187k, .Text = "187.5 kbps"})
        ComboBoxComPortSpeed.Items.Add(New ConnectionSpeedComboBoxItem With {.Speed = LibNodaveConnectionBusSpeed.Speed500k, .Text = "500 kbps"})
        ComboBoxComPortSpeed.Items.Add(New ConnectionSpeedComboBoxItem With {.Speed = LibNodaveConnectionBusSpeed.Speed1500k, .Text = "1.5 Mbps"})

        ComboBoxParity.Items.Add(LibNodaveConnectionBusParity.Even)
        ComboBoxParity.Items.Add(LibNodaveConnectionBusParity.Odd)
        ComboBoxParity.Items.Add(LibNodaveConnectionBusParity.None)

        ' Ports that appear after construction are not offered in the list.
        For Each sName As String In IO.Ports.SerialPort.GetPortNames
            ComboBoxComPort.Items.Add(sName)
        Next
    End Sub

    Private Sub ComboBoxComPortSpeed_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxComPortSpeed.SelectedIndexChanged
        Dim item As ConnectionSpeedComboBoxItem = CType(ComboBoxComPortSpeed.SelectedItem, ConnectionSpeedComboBoxItem)
        ' Guards against a cleared selection and against changes made while no settings are
        ' attached.
        If item Is Nothing OrElse _SelectedSettings Is Nothing Then Return
        _SelectedSettings.BusSpeed = item.Speed
    End Sub

    Private Sub ComboBoxParity_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxParity.SelectedIndexChanged
        ' Mono's ComboBox raises no change event for SelectedItem, so its binding is written here.
        For Each parityBinding As Binding In ComboBoxParity.DataBindings
            ' The loop is empty while no settings are attached, so nothing is written then.
            parityBinding.WriteValue()
        Next
    End Sub

    ''' <summary>
    ''' Sender is one of the two MPI NumericUpDown controls; the non-public method is reached
    ''' through reflection on UpDownBase.
    ''' </summary>
    Private Sub NumericUpDown_Leave(sender As Object, e As EventArgs) Handles NumericUpDownLoaclMPI.Leave, NumericUpDownPlcMPI.Leave
        ' Mono's NumericUpDown can miss a typed change and keep its old Value; validating the text
        ' sets the Value, and its binding writes it.
        GetType(UpDownBase).GetMethod("ValidateEditText", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(sender, Nothing)
    End Sub

    Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        InitView()

        SetUpToolTips()
        ' The lambda is kept in a variable so the same delegate can be removed on Disposed;
        ' otherwise the shared event would keep this control alive.
        Dim cultureChanged As EventHandler = Sub(s, e) SetUpToolTips()
        AddHandler SeldaRio.Localization.UICultureChanger.UICultureChanged, cultureChanged
        AddHandler Disposed, Sub(s, e) RemoveHandler SeldaRio.Localization.UICultureChanger.UICultureChanged, cultureChanged
    End Sub

    ''' <summary>
    ''' Runs at construction and on each UI culture change; speed and parity share one tip text, and
    ''' both MPI fields share another.
    ''' </summary>
    Public Sub SetUpToolTips()
        ToolTip.SetToolTip(ComboBoxComPort, TtComPort.ToString)
        ToolTip.SetToolTip(ComboBoxComPortSpeed, TtComParameters.ToString)
        ToolTip.SetToolTip(ComboBoxParity, TtComParameters.ToString)
        ToolTip.SetToolTip(NumericUpDownLoaclMPI, TtMpiAdress.ToString)
        ToolTip.SetToolTip(NumericUpDownPlcMPI, TtMpiAdress.ToString)
    End Sub

End Class
