Namespace Logging

    Public NotInheritable Class LogManager

        Private Sub New()
        End Sub

        ''' <summary>
        ''' Listeners for a console program: warnings and errors go to the error stream as one line
        ''' each, so the lines the program prints stay clean; every message, with its details, goes
        ''' to the log file &lt;program&gt;.log in the temp folder.
        ''' </summary>
        Public Shared Sub SetUpDefaultListeners()
            Trace.AutoFlush = True
            Trace.Listeners.Add(New LevelTraceListener(Console.Error, LogLevel.Warning, False))
            Dim program = Path.GetFileNameWithoutExtension(If(Reflection.Assembly.GetEntryAssembly()?.Location, "SeldaRio"))
            Dim writer As New StreamWriter(Path.Combine(Path.GetTempPath(), program & ".log"), True) With {.AutoFlush = True}
            Trace.Listeners.Add(New LevelTraceListener(TextWriter.Synchronized(writer), LogLevel.Debug, True))
        End Sub

    End Class

    ''' <summary>
    ''' Writes the messages from the given level up; with details, each with time, level and all
    ''' its lines, else only the first line.
    ''' </summary>
    Friend Class LevelTraceListener
        Inherits TraceListener

        Private ReadOnly Writer As TextWriter
        Private ReadOnly MinimumLevel As LogLevel
        Private ReadOnly Details As Boolean

        Public Sub New(writer As TextWriter, minimumLevel As LogLevel, details As Boolean)
            Me.Writer = writer
            Me.MinimumLevel = minimumLevel
            Me.Details = details
        End Sub

        Public Overrides Sub Write(message As String)
            WriteLine(message, Nothing)
        End Sub

        Public Overrides Sub WriteLine(message As String)
            WriteLine(message, Nothing)
        End Sub

        Public Overrides Sub WriteLine(message As String, category As String)
            Dim level = Logger.ParseLevel(category)
            If level < MinimumLevel Then Return
            If Details Then
                Writer.WriteLine("{0:yyyy-MM-dd HH:mm:ss.fff} {1,-7} {2}", Date.Now, level, message)
            Else
                Writer.WriteLine("{0}: {1}", level, message.Split({ControlChars.Cr, ControlChars.Lf})(0))
            End If
        End Sub

    End Class

End Namespace
