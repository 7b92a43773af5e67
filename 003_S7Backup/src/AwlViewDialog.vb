''' <summary>
''' Wraps the dialog's TextBox as the Awl property, so the text lives only in that control.
''' </summary>
Public Class AwlViewDialog
    Public Property Awl As String
        Set(value As String)
            TextBox.Text = value
        End Set
        Get
            Return TextBox.Text
        End Get
    End Property

    Public Sub New()
        InitializeComponent()
    End Sub

    Public Sub New(awl As String)
        InitializeComponent()
        TextBox.Text = awl
    End Sub
End Class
