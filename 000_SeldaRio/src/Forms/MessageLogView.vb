Imports SeldaRio.Logging

Namespace Forms

    ''' <summary>
    ''' Shows logged messages, newest last, each row in its level's colour. The toolbar shows or
    ''' hides the list, filters the levels, shows the details of the selected message, clears the
    ''' list, counts the messages and shows the last one in its level's toolbar colour.
    ''' </summary>
    Public Class MessageLogView
        Inherits UserControl

        ''' <summary>
        ''' Rows are added through AddMessage only; Messages keeps the same items, including those
        ''' the filter hides.
        ''' </summary>
        Private ReadOnly Toolbar As New ToolStrip With {.GripStyle = ToolStripGripStyle.Hidden, .Dock = DockStyle.Top}
        Private WithEvents ButtonShowHide As New ToolStripButton("Hide")
        Private ReadOnly ButtonFilter As New ToolStripDropDownButton("Filter")
        Private WithEvents ButtonDetails As New ToolStripButton("Details") With {.CheckOnClick = True}
        Private WithEvents ButtonClear As New ToolStripButton("Clear")
        Private ReadOnly LabelCount As New ToolStripLabel
        Private ReadOnly LabelMessage As New ToolStripLabel
        Private WithEvents List As New ListView With {.View = View.Details, .FullRowSelect = True, .HideSelection = False, .Dock = DockStyle.Fill}
        Private ReadOnly Details As New TextBox With {.Multiline = True, .ReadOnly = True, .ScrollBars = ScrollBars.Both, .WordWrap = False, .Dock = DockStyle.Bottom, .Height = 150, .Visible = False}
        ''' <summary>Every message kept, shown or filtered out; Tag holds the whole text.</summary>
        Private ReadOnly Messages As New List(Of ListViewItem)
        ''' <summary>
        ''' Height of the view when it was last hidden, restored by Show.
        ''' </summary>
        Private ExpandedHeight As Integer
        Private _ToolbarVisible As Boolean = True
        Private _DetailsVisible As Boolean

        ''' <summary>
        ''' These five colours and the five toolbar colours are picked from arrays indexed by the
        ''' LogLevel value. The levels must therefore be 0 to 4, in the order Debug, Info, Success,
        ''' Warning, Error.
        ''' </summary>
        Public Property DebugColor As Color = Color.LightBlue
        Public Property InfoColor As Color = Color.White
        Public Property SuccessColor As Color = Color.LightGreen
        Public Property WarningColor As Color = Color.Gold
        Public Property ErrorColor As Color = Color.Salmon
        Public Property ToolbarDebugColor As Color = Color.Blue
        Public Property ToolbarInfoColor As Color = Color.Black
        Public Property ToolbarSuccessColor As Color = Color.Green
        Public Property ToolbarWarningColor As Color = Color.Yellow
        Public Property ToolbarErrorColor As Color = Color.Red
        ''' <summary>
        ''' Counts every kept message, filtered or not. When the count passes it, the oldest
        ''' messages go first.
        ''' </summary>
        Public Property MaxMessageCount As Integer = 10000
        ''' <summary>
        ''' True puts the row's time before the last message in the toolbar.
        ''' </summary>
        Public Property ShowTimeStampInToolbar As Boolean

        Public Sub New()
            List.Columns.Add("Time", 90)
            List.Columns.Add("Level", 70)
            List.Columns.Add("Message", 900)
            ' One menu item per LogLevel, all checked at first. Its Tag holds the level for
            ' IsShown. Each check change rebuilds the list.
            For Each level As LogLevel In [Enum].GetValues(GetType(LogLevel))
                Dim item As New ToolStripMenuItem(level.ToString) With {.Checked = True, .CheckOnClick = True, .Tag = level}
                AddHandler item.CheckedChanged, Sub(s, e) FillList()
                ButtonFilter.DropDownItems.Add(item)
            Next
            Toolbar.Items.AddRange({ButtonShowHide, ButtonFilter, ButtonDetails, ButtonClear, LabelCount, New ToolStripSeparator, LabelMessage})
            ' Docking runs from the last control to the first. The toolbar takes the top, the
            ' details box the bottom, and the list fills the rest.
            Controls.AddRange({List, Details, Toolbar})
            RefreshCount()
        End Sub

        ''' <summary>
        ''' Adds a message; may be called from any thread.
        ''' </summary>
        Public Sub AddMessage(level As LogLevel, message As String)
            ' From another thread the call is queued to the UI thread and returns at once, before
            ' the message is shown.
            If InvokeRequired Then
                BeginInvoke(New Action(Of LogLevel, String)(AddressOf AddMessage), level, message)
                Return
            End If
            ' Splitting on either CR or LF keeps only the first line, so "Copy failed\r\nat …"
            ' shows "Copy failed". Tag keeps the whole text for Details.
            Dim firstLine = message.Split({ControlChars.Cr, ControlChars.Lf})(0)
            ' The Level column holds level.ToString, which FillList parses back into the level.
            Dim item As New ListViewItem({Date.Now.ToString("HH:mm:ss"), level.ToString, firstLine}) With {.Tag = message, .BackColor = {DebugColor, InfoColor, SuccessColor, WarningColor, ErrorColor}(level)}
            Messages.Add(item)
            ' A message whose level is unchecked is kept in Messages but not listed; the list
            ' scrolls only to shown ones.
            If IsShown(level) Then List.Items.Add(item).EnsureVisible()
            While Messages.Count > MaxMessageCount
                ' Remove takes the item out of the ListView if it is listed there. Messages(0) is
                ' the oldest, since messages are only ever appended.
                Messages(0).Remove()
                Messages.RemoveAt(0)
            End While
            ' item.Text is the first column, the time. With the time stamp on, the toolbar reads,
            ' for example, "12:30:05 Copy done".
            LabelMessage.Text = If(ShowTimeStampInToolbar, item.Text & " ", "") & firstLine
            LabelMessage.ForeColor = {ToolbarDebugColor, ToolbarInfoColor, ToolbarSuccessColor, ToolbarWarningColor, ToolbarErrorColor}(level)
            RefreshCount()
        End Sub

        ''' <summary>
        ''' Also reached through the Clear button. It empties the kept messages as well as the
        ''' visible rows.
        ''' </summary>
        Public Sub ClearMessages()
            Messages.Clear()
            List.Items.Clear()
            Details.Clear()
            LabelMessage.Text = ""
            RefreshCount()
        End Sub

        Private Function IsShown(level As LogLevel) As Boolean
            ' A level is shown only while the menu item tagged with it is checked.
            Return ButtonFilter.DropDownItems.OfType(Of ToolStripMenuItem).Any(Function(i) i.Checked AndAlso CType(i.Tag, LogLevel) = level)
        End Function

        ''' <summary>
        ''' Rebuilds the rows from Messages in their stored order. BeginUpdate and EndUpdate hold
        ''' back redrawing until all rows are in.
        ''' </summary>
        Private Sub FillList()
            List.BeginUpdate()
            List.Items.Clear()
            List.Items.AddRange(Messages.Where(Function(m) IsShown(CType([Enum].Parse(GetType(LogLevel), m.SubItems(1).Text), LogLevel))).ToArray)
            List.EndUpdate()
            RefreshCount()
        End Sub

        Private Sub RefreshCount()
            ' With 3 of 10 messages shown, the label reads "3 of 10 messages". When all are shown,
            ' it reads "10 messages".
            LabelCount.Text = If(List.Items.Count = Messages.Count, "", List.Items.Count & " of ") & Messages.Count & " messages"
        End Sub

        Private Sub List_SelectedIndexChanged(sender As Object, e As EventArgs) Handles List.SelectedIndexChanged
            ' When the selection is cleared, the last details stay in the box.
            If List.SelectedItems.Count = 0 Then Return
            Details.Text = CStr(List.SelectedItems(0).Tag).Replace(vbCrLf, vbLf).Replace(vbLf, vbCrLf)
        End Sub

        Private Sub ButtonShowHide_Click(sender As Object, e As EventArgs) Handles ButtonShowHide.Click
            ' Hidden, only the toolbar stays; shown again, the view gets its former height back.
            If List.Visible Then ExpandedHeight = Height
            List.Visible = Not List.Visible
            ' The details box follows the list, but DetailsVisible is kept, so Show brings the
            ' details back as they were.
            Details.Visible = List.Visible AndAlso DetailsVisible
            Height = If(List.Visible, ExpandedHeight, Toolbar.Height)
            ButtonShowHide.Text = If(List.Visible, "Hide", "Show")
        End Sub

        Private Sub ButtonDetails_CheckedChanged(sender As Object, e As EventArgs) Handles ButtonDetails.CheckedChanged
            ' The setter sets Checked again; the value is the same, so this handler is not raised
            ' a second time.
            DetailsVisible = ButtonDetails.Checked
        End Sub

        Private Sub ButtonClear_Click(sender As Object, e As EventArgs) Handles ButtonClear.Click
            ClearMessages()
        End Sub

        Public Property ToolbarVisible As Boolean
            Get
                Return _ToolbarVisible
            End Get
            Set(value As Boolean)
                _ToolbarVisible = value
                Toolbar.Visible = value
            End Set
        End Property

        Public Property DetailsVisible As Boolean
            Get
                Return _DetailsVisible
            End Get
            Set(value As Boolean)
                _DetailsVisible = value
                ButtonDetails.Checked = value
                ' The box is shown only while the list is shown, so hiding the list also hides the
                ' details.
                Details.Visible = value AndAlso List.Visible
            End Set
        End Property

        Public Property DetailViewHeigth As Integer
            Get
                Return Details.Height
            End Get
            Set(value As Integer)
                Details.Height = value
            End Set
        End Property

        Public Property ShowHideControlVisible As Boolean
            Get
                Return ButtonShowHide.Available
            End Get
            Set(value As Boolean)
                ' Available, unlike Visible, reads the item's own setting even while the toolbar
                ' is hidden. It also removes the item from the layout, so the other items close
                ' up.
                ButtonShowHide.Available = value
            End Set
        End Property

        Public Property FilterOptionsControlVisible As Boolean
            Get
                Return ButtonFilter.Available
            End Get
            Set(value As Boolean)
                ButtonFilter.Available = value
            End Set
        End Property

        Public Property ClearMessagesControlVisible As Boolean
            Get
                Return ButtonClear.Available
            End Get
            Set(value As Boolean)
                ButtonClear.Available = value
            End Set
        End Property

        Public Property MessageCountVisible As Boolean
            Get
                Return LabelCount.Available
            End Get
            Set(value As Boolean)
                LabelCount.Available = value
            End Set
        End Property

        Public Property ToolbarMessageVisible As Boolean
            Get
                Return LabelMessage.Available
            End Get
            Set(value As Boolean)
                LabelMessage.Available = value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Hands every traced line to a MessageLogView, with the level its category names.
    ''' </summary>
    Public Class MessageLogViewTraceListener
        Inherits TraceListener

        ''' <summary>
        ''' Every trace line goes to this view, from whatever thread wrote it.
        ''' </summary>
        Private ReadOnly View As MessageLogView

        Public Sub New(view As MessageLogView)
            Me.View = view
        End Sub

        Public Overrides Sub Write(message As String)
            ' A Write is handled as a whole line, so text written in pieces arrives as separate
            ' messages.
            WriteLine(message, Nothing)
        End Sub

        Public Overrides Sub WriteLine(message As String)
            WriteLine(message, Nothing)
        End Sub

        Public Overrides Sub WriteLine(message As String, category As String)
            ' Once the view is disposed, messages are dropped instead of reaching a dead control.
            If View.IsDisposed Then Return
            Try
                View.AddMessage(Logger.ParseLevel(category), message)
            Catch ex As InvalidOperationException
                ' The view's window is being closed; the message is dropped.
            End Try
        End Sub

    End Class

End Namespace
