' Lets a user edit the IP address and port of a PLC connection configuration through two-way data
' bindings. Assigning SelectedSettings removes the old bindings before binding the new object, so
' only one configuration is edited at a time. Assigning Nothing disables the control and leaves it
' unbound.
Imports DotNetSiemensPLCToolBoxLibrary.Communication
Imports SeldaRio.Localization

Public Class TcpSettingsControl

    Private _SelectedSettings As PLCConnectionConfiguration
    Public Property SelectedSettings As PLCConnectionConfiguration
        Get
            Return _SelectedSettings
        End Get
        Set(ByVal value As PLCConnectionConfiguration)
            ' Bindings must be cleared first, because WinForms throws when a second binding
            ' targets the same control property.
            Detach()
            _SelectedSettings = value
            Attach()
        End Set
    End Property

    Private Sub Attach()
        Me.Enabled = _SelectedSettings IsNot Nothing
        If (_SelectedSettings Is Nothing) Then Exit Sub

        ' OnPropertyChanged writes each change to the settings object at once, rather than waiting
        ' for validation when focus leaves.
        TextBoxIPAdress.DataBindings.Add(New Binding("Text", _SelectedSettings, "CpuIP", False, DataSourceUpdateMode.OnPropertyChanged))
        NumericUpDownPort.DataBindings.Add(New Binding("Value", _SelectedSettings, "Port", False, DataSourceUpdateMode.OnPropertyChanged))
    End Sub

    Private Sub Detach()
        TextBoxIPAdress.DataBindings.Clear()
        NumericUpDownPort.DataBindings.Clear()

        If (_SelectedSettings Is Nothing) Then
            Exit Sub
        End If
    End Sub
    
    Private Sub NumericUpDownPort_Leave(sender As Object, e As EventArgs) Handles NumericUpDownPort.Leave
        ' Mono's NumericUpDown can miss a typed change and keep its old Value; validating the text
        ' sets the Value, and its binding writes it.
        GetType(UpDownBase).GetMethod("ValidateEditText", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(sender, Nothing)
    End Sub

    Private Sub TcpSettingsControl_Load(sender As Object, e As EventArgs) Handles Me.Load
        InitView()
        SetupTooltipes()
    End Sub

    Public Sub New()
        InitializeComponent()
        ' Hints are rebuilt whenever the interface language changes, until the control is disposed.
        Dim cultureChanged As EventHandler = Sub(a, e) SetupTooltipes()
        AddHandler UICultureChanger.UICultureChanged, cultureChanged
        AddHandler Disposed, Sub(a, e) RemoveHandler UICultureChanger.UICultureChanged, cultureChanged
    End Sub
    Private Sub InitView()

    End Sub

    ''' <summary>
    ''' Runs on load and on every culture change, so each run replaces both hints.
    ''' </summary>
    Private Sub SetupTooltipes()
        ToolTip.SetToolTip(TextBoxIPAdress, TtAdress.ToString)
        ToolTip.SetToolTip(NumericUpDownPort, TtPort.ToString)
    End Sub
End Class
