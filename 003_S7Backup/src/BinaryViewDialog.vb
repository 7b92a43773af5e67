' Renders a byte array as a hex table in the dialog's TextBox. The table has a header of column
' offsets +0 to +9, then rows of ten bytes, each row starting with the decimal index of its first
' byte. Setting Binary or passing it to the constructor stores the array and rebuilds the whole
' text at once.
Imports System.Text

Public Class BinaryViewDialog
    Private _Binary As Byte()

    Public Property Binary As Byte()
        Set(value As Byte())
            _Binary = value
            Me.RefreshView()
        End Set
        Get
            Return Me._Binary
        End Get
    End Property

    Public Sub New()
        Me.InitializeComponent()
    End Sub

    Public Sub New(Binary As Byte())
        Me.InitializeComponent()
        Me._Binary = Binary
        Me.RefreshView()
    End Sub

    Private Sub RefreshView()
        Dim str As StringBuilder = New StringBuilder
        str.Append("Address:")
        str.Append(vbTab)
        str.Append("|")
        str.Append(vbTab)
        str.Append("+0")
        str.Append(vbTab)
        str.Append("+1")
        str.Append(vbTab)
        str.Append("+2")
        str.Append(vbTab)
        str.Append("+3")
        str.Append(vbTab)
        str.Append("+4")
        str.Append(vbTab)
        str.Append("+5")
        str.Append(vbTab)
        str.Append("+6")
        str.Append(vbTab)
        str.Append("+7")
        str.Append(vbTab)
        str.Append("+8")
        str.Append(vbTab)
        str.Append("+9")
        str.Append(vbCrLf)
        str.AppendLine("__________________________________________________________________________________________")
        ' Binary must be set before this runs. Example: with 25 bytes, rows start at 0, 10 and 20,
        ' and the last row holds five values.
        For i As Integer = 0 To Me.Binary.Length - 1
            If i Mod 10 = 0 Then
                str.Append(vbCrLf)
                str.Append(i)
                str.Append(":")
                str.Append(vbTab)
                str.Append("|")
                str.Append(vbTab)
            End If
            ' ToString("X") gives uppercase hex without padding, so 10 shows as A and 255 as FF.
            str.Append(Me.Binary(i).ToString("X"))
            str.Append(vbTab)
        Next
        Me.TextBox.Text = str.ToString
    End Sub
End Class
