Namespace Logging

    Public Enum LogLevel
        Debug
        Info
        Success
        Warning
        [Error]
    End Enum

    ''' <summary>
    ''' Named logger. Every message goes to System.Diagnostics.Trace with its level as the category,
    ''' so every trace listener (console, log file, message log view) receives it.
    ''' </summary>
    Public Class Logger

        Public ReadOnly Property Name As String

        Public Sub New(name As String)
            _Name = name
        End Sub

        Public Sub Debug(format As String, ParamArray args() As Object)
            Write(LogLevel.Debug, format, args, Nothing)
        End Sub
        Public Sub Debug(ex As Exception)
            Write(LogLevel.Debug, Nothing, Nothing, ex)
        End Sub

        Public Sub Info(format As String, ParamArray args() As Object)
            Write(LogLevel.Info, format, args, Nothing)
        End Sub

        Public Sub Warning(format As String, ParamArray args() As Object)
            Write(LogLevel.Warning, format, args, Nothing)
        End Sub

        Public Sub [Error](format As String, ParamArray args() As Object)
            Write(LogLevel.Error, format, args, Nothing)
        End Sub
        Public Sub [Error](ex As Exception)
            Write(LogLevel.Error, Nothing, Nothing, ex)
        End Sub
        Public Sub [Error](message As String, ex As Exception)
            Write(LogLevel.Error, message, Nothing, ex)
        End Sub

        ''' <summary>
        ''' The first line is the message (a message given with an exception may hold {0} for the
        ''' exception's message); the exception's full text follows on the next lines.
        ''' </summary>
        Private Sub Write(level As LogLevel, message As String, args() As Object, ex As Exception)
            If ex IsNot Nothing Then
                If message Is Nothing Then message = ex.Message Else args = {ex.Message}
            End If
            If args IsNot Nothing AndAlso args.Length > 0 Then
                Try
                    message = String.Format(message, args)
                Catch fe As FormatException
                    ' A message that is not a format string is written as it is.
                End Try
            End If
            If ex IsNot Nothing Then message &= Environment.NewLine & ex.ToString
            Trace.WriteLine(Name & ": " & message, level.ToString)
        End Sub

        ''' <summary>
        ''' The level a trace category names; anything else counts as Debug.
        ''' </summary>
        Friend Shared Function ParseLevel(category As String) As LogLevel
            Dim level As LogLevel
            If [Enum].TryParse(category, True, level) Then Return level
            Return LogLevel.Debug
        End Function

    End Class

End Namespace
