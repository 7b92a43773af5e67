Imports System.Reflection

Namespace Windows

    ''' <summary>
    ''' Shows the program's name, version and copyright, taken from the entry assembly.
    ''' </summary>
    Public Class AboutDialog
        Inherits Form

        ''' <summary>
        ''' Builds the dialog in its constructor: it picks the assembly, finds a title, stacks four
        ''' auto-sized labels top-down in a padded panel, and passes that panel, a caption built
        ''' from the title and an OK button to Forms.Arrange.
        ''' </summary>
        Public Sub New()
            ' GetEntryAssembly can return Nothing, so the executing assembly stands in.
            Dim program = If(Assembly.GetEntryAssembly(), Assembly.GetExecutingAssembly())
            Dim title = program.GetCustomAttribute(Of AssemblyTitleAttribute)()?.Title
            ' A missing or empty title attribute falls back to the assembly's simple name.
            If String.IsNullOrEmpty(title) Then title = program.GetName.Name
            Dim texts As New FlowLayoutPanel With {.FlowDirection = FlowDirection.TopDown, .Padding = New Padding(12)}
            texts.Controls.Add(New Label With {.Text = title, .AutoSize = True, .Font = New Font(Font.FontFamily, 14, FontStyle.Bold)})
            texts.Controls.Add(New Label With {.Text = "Version " & program.GetName.Version.ToString, .AutoSize = True})
            texts.Controls.Add(New Label With {.Text = program.GetCustomAttribute(Of AssemblyCopyrightAttribute)()?.Copyright, .AutoSize = True})
            ' A maximum width of 360 with a height of 0 makes a long description wrap while its
            ' height stays unbounded.
            texts.Controls.Add(New Label With {.Text = program.GetCustomAttribute(Of AssemblyDescriptionAttribute)()?.Description, .AutoSize = True, .MaximumSize = New Size(360, 0)})
            Forms.Arrange(Me, "About " & title, New Size(400, 200), texts, Forms.DialogButton("OK", DialogResult.OK))
        End Sub

    End Class

End Namespace
