Imports DotNetSiemensPLCToolBoxLibrary.Communication

Public Class PlcConnectionSettings

#Region "Inner Classes"

    Private Class ConnectionTypeComboBoxItem
        Public Property ConnectionTyp As LibNodaveConnectionTypes
        Public Property Text As SeldaRio.Localization.LocalizedText
        Public Overrides Function toString() As String
            ' Reads the text on every call, so the item follows the current language.
            Return Text.Text
        End Function
    End Class

#End Region

    Public Property SelectedSettings As PLCConnectionConfiguration
        Get
            Return Me._SelectedSettings
        End Get
        Set(value As PLCConnectionConfiguration)
            ' Bindings must be cleared before the field changes, or the old object would keep
            ' receiving edits made for the new one.
            Me.Detach()
            Me._SelectedSettings = value
            Me.Attach()
        End Set
    End Property

    ''' <summary>
    ''' The getter also switches the row to absolute sizing; a height of 0 means hidden.
    ''' </summary>
    Public Property TimeoutVisible() As Boolean
        Get
            ' Richtige Zeilenhöhe des "Timeout"-Felds holen
            Dim style As RowStyle = Me.TableLayoutPanel1.RowStyles(Me.TableLayoutPanel1.GetRow(Me.NumericUpDownTimeout))

            ' Set row height to absolute (it gets automatic saves)
            style.SizeType = SizeType.Absolute

            ' Shorter code. If the row hieght is null, the NumericUpDown is invisible
            Return (style.Height <> 0)
        End Get
        Set(ByVal value As Boolean)
            If value Then
                ' Get the correct row height of the "Timeout"-Cell
                Dim style As RowStyle = Me.TableLayoutPanel1.RowStyles(Me.TableLayoutPanel1.GetRow(Me.NumericUpDownTimeout))

                ' Set row height to absolute (it gets automatic saves)
                style.SizeType = SizeType.Absolute
                style.Height = 25

                ' make the control visible
                Me.NumericUpDownTimeout.Visible = True
            Else
                ' Get the correct row height of the "Timeout"-Cell
                Dim style As RowStyle = Me.TableLayoutPanel1.RowStyles(Me.TableLayoutPanel1.GetRow(Me.NumericUpDownTimeout))

                ' Set row height to absolute (it gets automatic saves)
                style.SizeType = SizeType.Absolute
                style.Height = 0

                ' hide the control
                Me.NumericUpDownTimeout.Visible = False
            End If
        End Set
    End Property

#Region "Private variables"

    Private _SelectedSettings As PLCConnectionConfiguration

#End Region

#Region "Private Methods"

    Private Sub Attach()
        ' With no settings the control is disabled, so the combo box cannot raise a change that
        ' would reach RefreshConnectionDetails with Nothing.
        Me.Enabled = _SelectedSettings IsNot Nothing
        Me.GroupBoxConnectionSettings.Visible = _SelectedSettings IsNot Nothing

        ' Gesetzten connectiontype laden.
        If _SelectedSettings IsNot Nothing Then
            For Each item As ConnectionTypeComboBoxItem In Me.ComboBoxConnectinType.Items
                If item.ConnectionTyp = _SelectedSettings.ConnectionType Then
                    ' Setting SelectedIndex raises SelectedIndexChanged, which already runs
                    ' RefreshConnectionDetails before the bindings below exist.
                    Me.ComboBoxConnectinType.SelectedIndex = Me.ComboBoxConnectinType.Items.IndexOf(item)
                End If
            Next
            ' If no item matches, nothing stays selected, so the settings keep their type.
            If Not Me.ComboBoxConnectinType.Items.Cast(Of ConnectionTypeComboBoxItem).Any(Function(i) i.ConnectionTyp = _SelectedSettings.ConnectionType) Then Me.ComboBoxConnectinType.SelectedIndex = -1

            Me.TextBoxConnectionName.DataBindings.Add(New Binding("Text", _SelectedSettings, "ConnectionName", False, DataSourceUpdateMode.OnPropertyChanged))

            Me.NumericUpDownCPURack.DataBindings.Add(New Binding("Value", _SelectedSettings, "CpuRack", False, DataSourceUpdateMode.OnPropertyChanged))
            Me.NumericUpDownCPUSlot.DataBindings.Add(New Binding("Value", _SelectedSettings, "CpuSlot", False, DataSourceUpdateMode.OnPropertyChanged))
            ' Mono's Binding drops the constructor's formattingEnabled; set again, a Timeout that the
            ' field cannot show is reported to BindingComplete instead of thrown.
            Me.NumericUpDownTimeout.DataBindings.Add(New Binding("Value", _SelectedSettings, "Timeout", True, DataSourceUpdateMode.OnPropertyChanged) With {.FormattingEnabled = True})

            ' Runs again even when the index did not change, so the detail control always matches
            ' the new settings object.
            Me.RefreshConnectionDetails()
        End If
    End Sub

    ''' <summary>
    ''' The combo box selection is not bound, so only these four bindings are removed.
    ''' </summary>
    Private Sub Detach()
        ' Dieses detachen.
        Me.TextBoxConnectionName.DataBindings.Clear()

        Me.NumericUpDownCPURack.DataBindings.Clear()
        Me.NumericUpDownCPUSlot.DataBindings.Clear()
        Me.NumericUpDownTimeout.DataBindings.Clear()
    End Sub

    Private Sub InitView()
        Me.Enabled = False
        Me.GroupBoxConnectionSettings.Visible = False

        ' Den Typ einfügen.
        Me.ComboBoxConnectinType.Items.Add(New ConnectionTypeComboBoxItem With {.ConnectionTyp = LibNodaveConnectionTypes.ISO_over_TCP, .Text = Me.LtEthernet})
        Me.ComboBoxConnectinType.Items.Add(New ConnectionTypeComboBoxItem With {.ConnectionTyp = LibNodaveConnectionTypes.MPI_über_Serial_Adapter, .Text = Me.LtMPI})
    End Sub

    Private Sub SetupTooltips()
        Me.ToolTip.SetToolTip(Me.ComboBoxConnectinType, Me.TtConnectionType.ToString)
        Me.ToolTip.SetToolTip(Me.TextBoxConnectionName, Me.TtConnectionName.ToString)
        Me.ToolTip.SetToolTip(Me.NumericUpDownCPURack, Me.TtCpuRack.ToString)
        Me.ToolTip.SetToolTip(Me.NumericUpDownCPUSlot, Me.TtCpuSlot.ToString)
        Me.ToolTip.SetToolTip(Me.NumericUpDownTimeout, Me.TtTimeout.ToString)
    End Sub

    Private Sub RefreshConnectionDetails()
        ' Ausgewählte Verbindungsart ermitteln
        Dim selectedConntype = CType(Me.ComboBoxConnectinType.SelectedItem, ConnectionTypeComboBoxItem)
        ' With no item of its type selected, the settings keep their own type.
        Dim libnodaveConnectionType = If(selectedConntype Is Nothing, _SelectedSettings.ConnectionType, selectedConntype.ConnectionTyp)

        ' The settings object takes its connection type from the combo box, not the other way
        ' round.
        If _SelectedSettings.ConnectionType <> libnodaveConnectionType Then
            _SelectedSettings.ConnectionType = libnodaveConnectionType
        End If

        ' Each refresh builds a fresh detail control bound to the current settings; the old one is
        ' disposed.
        For Each oldControl As Control In Me.GroupBoxConnectionSettings.Controls.Cast(Of Control).ToList
            oldControl.Dispose()
        Next
        Me.GroupBoxConnectionSettings.Controls.Clear()
        Dim connectionControl As Control

        Select Case libnodaveConnectionType
            Case LibNodaveConnectionTypes.ISO_over_TCP
                connectionControl = New TcpSettingsControl With {.SelectedSettings = _SelectedSettings}

            Case LibNodaveConnectionTypes.MPI_über_Serial_Adapter
                connectionControl = New MpiSettingsControl With {.SelectedSettings = _SelectedSettings}

            ' Connection types without their own editor show every property in a grid.
            Case Else
                connectionControl = New PropertyGrid With {.SelectedObject = _SelectedSettings}

        End Select
        Me.GroupBoxConnectionSettings.Controls.Add(connectionControl)
        connectionControl.Visible = True
        connectionControl.Dock = DockStyle.Fill
    End Sub

#End Region

#Region "Events"

    Private Sub ComboBoxConnectinType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxConnectinType.SelectedIndexChanged
        Me.RefreshConnectionDetails()
    End Sub

    Private Sub NumericUpDown_Leave(sender As Object, e As EventArgs) Handles NumericUpDownCPURack.Leave, NumericUpDownCPUSlot.Leave, NumericUpDownTimeout.Leave
        ' Mono's NumericUpDown can miss a typed change and keep its old Value; validating the text
        ' sets the Value, and its binding writes it.
        GetType(UpDownBase).GetMethod("ValidateEditText", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(sender, Nothing)
    End Sub

#End Region

#Region "CTOR"

    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        Me.InitView()
        Me.SetupTooltips()

        ' Reapplies the current timeout row height after a culture change; the row keeps it while
        ' the control is hidden.
        Dim timeoutChanged As EventHandler = Sub(sender, e) Me.TimeoutVisible = Me.TimeoutVisible
        AddHandler SeldaRio.Localization.UICultureChanger.UICultureChanged, timeoutChanged
        ' Items display their LocalizedText, so they must be redrawn to pick up the new language.
        Dim itemsChanged As EventHandler = Sub(sender, e) Me.ComboBoxConnectinType.RefreshItems()
        AddHandler SeldaRio.Localization.UICultureChanger.UICultureChanged, itemsChanged
        Dim tooltipsChanged As EventHandler = Sub(a, e) Me.SetupTooltips()
        AddHandler SeldaRio.Localization.UICultureChanger.UICultureChanged, tooltipsChanged
        ' The shared event must not keep a disposed control alive.
        AddHandler Me.Disposed, Sub(sender, e)
                                    RemoveHandler SeldaRio.Localization.UICultureChanger.UICultureChanged, timeoutChanged
                                    RemoveHandler SeldaRio.Localization.UICultureChanger.UICultureChanged, itemsChanged
                                    RemoveHandler SeldaRio.Localization.UICultureChanger.UICultureChanged, tooltipsChanged
                                End Sub
    End Sub


#End Region


End Class
