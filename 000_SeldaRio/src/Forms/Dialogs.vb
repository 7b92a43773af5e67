Namespace Forms

    ''' <summary>
    ''' Shared layout for the dialogs in this document and for CultureSelectionDialog.
    ''' </summary>
    Friend Module DialogLayout

        ''' <summary>
        ''' Sets the dialog's size and adds its content (filling) and a bar of buttons at the bottom
        ''' right; the first button accepts, the last cancels.
        ''' </summary>
        Friend Sub Arrange(dialog As Form, title As String, size As Size, content As Control, ParamArray buttons() As Button)
            dialog.Text = title
            ' The size is given to the client area, so the title bar and borders come on top of
            ' it.
            dialog.ClientSize = size
            dialog.StartPosition = FormStartPosition.CenterParent
            dialog.ShowInTaskbar = False
            dialog.MinimizeBox = False
            dialog.MaximizeBox = False
            Dim bar As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .FlowDirection = FlowDirection.RightToLeft, .Height = 36, .Padding = New Padding(4)}
            ' A RightToLeft flow places the first control added at the right edge. Reversing keeps
            ' the given order from left to right. For (OK, Cancel), Cancel is added first and ends
            ' at the far right, with OK to its left.
            bar.Controls.AddRange(buttons.Reverse.ToArray)
            content.Dock = DockStyle.Fill
            ' Docking runs from the last control in the collection to the first. The bar takes the
            ' bottom strip first, and the content then fills what is left instead of lying under
            ' the bar.
            dialog.Controls.AddRange({content, bar})
            ' With a single button it is both accept and cancel, so Enter and Esc both close the
            ' dialog. With no buttons, First throws.
            dialog.AcceptButton = buttons.First
            dialog.CancelButton = buttons.Last
        End Sub

        Friend Function DialogButton(text As String, result As DialogResult) As Button
            ' A DialogResult on the button closes a modally shown dialog with that result, without
            ' a Click handler.
            Return New Button With {.Text = text, .DialogResult = result}
        End Function

    End Module

    ''' <summary>
    ''' Shows an exception's message and, below it, its full text.
    ''' </summary>
    Public Class ExceptionDialog
        Inherits Form

        Public Sub New(ex As Exception)
            ' The details box is read-only, so the text can be selected and copied but not
            ' changed.
            Dim details As New TextBox With {.Multiline = True, .ReadOnly = True, .ScrollBars = ScrollBars.Both, .WordWrap = False,
                .Text = ex.ToString.Replace(vbCrLf, vbLf).Replace(vbLf, vbCrLf)}
            ' Bold version of the form's own font.
            Dim message As New Label With {.Dock = DockStyle.Top, .Height = 48, .Padding = New Padding(8), .Text = ex.Message, .Font = New Font(Font, FontStyle.Bold)}
            Arrange(Me, "Error", New Size(600, 340), details, DialogButton("OK", DialogResult.OK))
            ' Added after Arrange, so it is last in the collection and docks first. It takes the
            ' top, the bar takes the bottom, and the details fill the middle.
            Controls.Add(message)
        End Sub

    End Class

    ''' <summary>
    ''' Shows an object's properties in a property grid; edits go straight to the object.
    ''' </summary>
    Public Class PropertyGridDialog
        Inherits Form

        ''' <summary>
        ''' Protected so that ReadOnlyPropertyGridDialog can swap the selected object after this
        ''' constructor ran.
        ''' </summary>
        Protected ReadOnly PropertyGrid As New PropertyGrid

        Public Sub New(obj As Object)
            Dim closeButton = DialogButton("Close", DialogResult.OK)
            ' Nothing gives the title "Properties"; otherwise the type's name is used.
            Arrange(Me, If(obj Is Nothing, "Properties", obj.GetType.Name), New Size(460, 520), PropertyGrid, closeButton)
            ' A DialogResult closes only a dialog shown modal; View properties shows this one modeless.
            AddHandler closeButton.Click, Sub(s, e) Close()
            ' Must come after Arrange, which turns the maximize box off.
            MaximizeBox = True
            ' The grid edits obj itself, so changes take effect at once; there is no copy to
            ' accept or discard.
            PropertyGrid.SelectedObject = obj
        End Sub

    End Class

    ''' <summary>
    ''' Shows an object's properties, none of them editable.
    ''' </summary>
    Public Class ReadOnlyPropertyGridDialog
        Inherits PropertyGridDialog

        Public Sub New(obj As Object)
            MyBase.New(obj)
            ' The base constructor has already selected obj; the wrapper replaces it. A Nothing
            ' object stays as the base set it.
            If obj IsNot Nothing Then PropertyGrid.SelectedObject = New ReadOnlyView(obj)
        End Sub

        ''' <summary>
        ''' Shows the object's properties, each as read-only.
        ''' </summary>
        Private Class ReadOnlyView
            Inherits CustomTypeDescriptor

            Public Sub New(obj As Object)
                ' The descriptor comes from the object's TypeDescriptor provider, so properties
                ' that the provider adds beyond the declared ones are shown too.
                MyBase.New(TypeDescriptor.GetProvider(obj).GetTypeDescriptor(obj))
            End Sub

            Public Overrides Function GetProperties(attributes() As Attribute) As PropertyDescriptorCollection
                ' Each property the base descriptor reports, after the grid's attribute filter, is
                ' wrapped, so none of them stays writable.
                Return New PropertyDescriptorCollection(MyBase.GetProperties(attributes).Cast(Of PropertyDescriptor).Select(Function(p) New ReadOnlyProperty(p)).ToArray)
            End Function

            Public Overrides Function GetProperties() As PropertyDescriptorCollection
                ' Routes the parameterless overload through the filtered one, so whichever
                ' overload the grid calls, it gets wrapped properties.
                Return GetProperties(Nothing)
            End Function
        End Class

        Private Class ReadOnlyProperty
            Inherits PropertyDescriptor

            Private ReadOnly Inner As PropertyDescriptor

            Public Sub New(inner As PropertyDescriptor)
                ' The base constructor copies the name and attributes, so the grid shows the same
                ' name, category and description as for the plain property.
                MyBase.New(inner)
                Me.Inner = inner
            End Sub

            Public Overrides ReadOnly Property IsReadOnly As Boolean
                Get
                    ' True makes the grid show the value greyed and refuse edits.
                    Return True
                End Get
            End Property

            Public Overrides ReadOnly Property ComponentType As Type
                Get
                    Return Inner.ComponentType
                End Get
            End Property

            Public Overrides ReadOnly Property PropertyType As Type
                Get
                    Return Inner.PropertyType
                End Get
            End Property

            Public Overrides Function CanResetValue(component As Object) As Boolean
                ' With False, the grid's Reset command stays disabled.
                Return False
            End Function

            Public Overrides Function GetValue(component As Object) As Object
                Return Inner.GetValue(component)
            End Function

            Public Overrides Sub ResetValue(component As Object)
            End Sub

            ''' <summary>
            ''' Empty, so even a direct call changes nothing.
            ''' </summary>
            Public Overrides Sub SetValue(component As Object, value As Object)
            End Sub

            Public Overrides Function ShouldSerializeValue(component As Object) As Boolean
                ' Delegated so the grid still shows non-default values in bold.
                Return Inner.ShouldSerializeValue(component)
            End Function
        End Class

    End Class

End Namespace
