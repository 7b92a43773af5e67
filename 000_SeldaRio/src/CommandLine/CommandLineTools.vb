Imports System.Reflection

Namespace CommandLine

    Public NotInheritable Class CommandLineTools

        Private Sub New()
        End Sub

        ''' <summary>
        ''' Writes the program's title, version and copyright, taken from the entry assembly.
        ''' </summary>
        Public Shared Sub WriteApplicationHeaderToConsole()
            Dim program = If(Assembly.GetEntryAssembly(), Assembly.GetExecutingAssembly())
            Dim title = program.GetCustomAttribute(Of AssemblyTitleAttribute)()?.Title
            Dim copyright = program.GetCustomAttribute(Of AssemblyCopyrightAttribute)()?.Copyright
            Console.WriteLine("{0} {1}", If(String.IsNullOrEmpty(title), program.GetName.Name, title), program.GetName.Version)
            If Not String.IsNullOrEmpty(copyright) Then Console.WriteLine(copyright)
            Console.WriteLine()
        End Sub

        ''' <summary>
        ''' Writes the exception's message and those of its inner exceptions in red.
        ''' </summary>
        Public Shared Sub WriteExceptionToConsole(ex As Exception)
            Console.ForegroundColor = ConsoleColor.Red
            Console.WriteLine("Error: " & ex.Message)
            Dim inner = ex.InnerException
            While inner IsNot Nothing
                Console.WriteLine("  " & inner.Message)
                inner = inner.InnerException
            End While
            Console.ResetColor()
        End Sub

    End Class

End Namespace
