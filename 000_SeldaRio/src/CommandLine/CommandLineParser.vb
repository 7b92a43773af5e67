Imports System.Text.RegularExpressions

Namespace CommandLine

    ''' <summary>
    ''' Reads arguments of the form -Name or -Name=value (a value may stand in '…' or "…") into the
    ''' given argument objects, by name or alias. Anything else throws an ArgumentException.
    ''' </summary>
    Public Class CommandLineParser

        ''' <summary>
        ''' Read afresh on every Parse call: True matches names and aliases with Ordinal comparison,
        ''' False with OrdinalIgnoreCase, so with False "-verbose" finds an argument named
        ''' "Verbose".
        ''' </summary>
        Public Property CaseSensitive As Boolean = True

        ''' <summary>
        ''' Parse takes the first argument here whose name or any alias matches. If two arguments
        ''' share a name or alias, the later one is never reached.
        ''' </summary>
        Public Property Arguments As IList(Of CmdArgument) = New List(Of CmdArgument)

        ''' <summary>
        ''' Parses the command line of this process.
        ''' </summary>
        Public Sub DefaultCmdLineHandling()
            ' Environment.CommandLine still holds the program path, which Parse(String) drops.
            Parse(Environment.CommandLine)
        End Sub

        ''' <summary>
        ''' Parses a whole command line; its first part, the program path, is skipped.
        ''' </summary>
        Public Sub Parse(commandLine As String)
            ' Each match is one or more pieces glued together, where a piece is a run without
            ' spaces or quotes, or a whole '…' or "…" section. So -Path="C:\My Files\a.txt" stays
            ' one part. The second Replace removes the quote pairs and keeps their content; only
            ' one of $1 or $2 matched, and the other adds nothing. For example -Name='a b' becomes
            ' -Name=a b. The sequence is lazy and is split only while Parse(parts) loops.
            Dim parts = Regex.Matches(commandLine, "(?:[^\s""']+|""[^""]*""|'[^']*')+").Cast(Of Match).Select(Function(m) Regex.Replace(m.Value, """([^""]*)""|'([^']*)'", "$1$2"))
            ' The first part is the program path. An empty command line leaves no parts, so
            ' nothing is set.
            Parse(parts.Skip(1))
        End Sub

        ''' <summary>
        ''' Parts must already be split and unquoted. A bad part throws at once; the arguments set
        ''' by the earlier parts keep their values.
        ''' </summary>
        Public Sub Parse(parts As IEnumerable(Of String))
            Dim comparison = If(CaseSensitive, StringComparison.Ordinal, StringComparison.OrdinalIgnoreCase)
            For Each part In parts
                ' Only the first '=' splits, so -A=b=c gives the name A and the value b=c.
                Dim separator = part.IndexOf("="c)
                ' TrimStart removes every leading dash, so --Name and -Name find the same
                ' argument.
                Dim name = If(separator < 0, part, part.Substring(0, separator)).TrimStart("-"c)
                ' "-", "-=x" and any part without a leading dash end here.
                If Not part.StartsWith("-") OrElse name = "" Then Throw New ArgumentException(String.Format("Invalid argument '{0}', expected -Name or -Name=value", part))
                ' Aliases may be set to Nothing, so that case is checked before Any.
                Dim argument = Arguments.FirstOrDefault(Function(a) a.Name.Equals(name, comparison) OrElse (a.Aliases IsNot Nothing AndAlso a.Aliases.Any(Function(al) al.Equals(name, comparison))))
                If argument Is Nothing Then Throw New ArgumentException(String.Format("Unknown argument '{0}'", part))
                ' Without '=' the argument gets Nothing. With "-Name=" it gets "", which
                ' RequireValue lets through but Boolean.Parse rejects.
                argument.SetValue(If(separator < 0, Nothing, part.Substring(separator + 1)))
            Next
        End Sub

    End Class

    ''' <summary>
    ''' Base of all arguments. Parse reaches them only through SetValue, which wraps the subclass's
    ''' ParseValue.
    ''' </summary>
    Public MustInherit Class CmdArgument

        Public ReadOnly Property Name As String
        Public Property Aliases As String() = {}
        Public Property IsOptional As Boolean = True
        ''' <summary>
        ''' Set only after a value parsed without error, and never reset, so it stays True across
        ''' later Parse calls.
        ''' </summary>
        Public Property WasPresent As Boolean

        Protected Sub New(name As String)
            _Name = name
        End Sub

        ''' <summary>
        ''' Takes the text after '=' (Nothing without it) and marks the argument as present.
        ''' </summary>
        Friend Sub SetValue(text As String)
            ' ArgumentException, such as a missing value from RequireValue, passes unchanged. Any
            ' other failure, such as FormatException or OverflowException, is wrapped in an
            ' ArgumentException naming the text and the argument. Callers therefore see one
            ' exception type.
            Try
                ParseValue(text)
            Catch ex As Exception When Not TypeOf ex Is ArgumentException
                Throw New ArgumentException(String.Format("Invalid value '{0}' for argument '-{1}'", text, Name), ex)
            End Try
            WasPresent = True
        End Sub

        ''' <summary>
        ''' text is Nothing when the part had no '='. Throwing leaves WasPresent unchanged.
        ''' </summary>
        Protected MustOverride Sub ParseValue(text As String)

        ''' <summary>
        ''' Rejects only Nothing (no '='). An empty value "" is returned as is.
        ''' </summary>
        Protected Function RequireValue(text As String) As String
            If text Is Nothing Then Throw New ArgumentException(String.Format("Argument '-{0}' needs a value: -{0}=value", Name))
            Return text
        End Function

    End Class

    Public MustInherit Class CmdArgument(Of T)
        Inherits CmdArgument

        Public Property Value As T

        ''' <summary>
        ''' Value holds the default until a value parses. For a reference type the default is
        ''' Nothing; for Integer it is 0.
        ''' </summary>
        Protected Sub New(name As String, Optional defaultValue As T = Nothing)
            MyBase.New(name)
            Value = defaultValue
        End Sub

    End Class

    ''' <summary>
    ''' A switch: -Name sets it, -Name=true or -Name=false set it as given.
    ''' </summary>
    Public Class BooleanCmdArguement
        Inherits CmdArgument(Of Boolean)

        Public Sub New(name As String, Optional defaultValue As Boolean = False)
            MyBase.New(name, defaultValue)
        End Sub

        Protected Overrides Sub ParseValue(text As String)
            ' Without '=', OrElse skips the parse and sets True. Otherwise Boolean.Parse decides,
            ' case-insensitively, so "FALSE" gives False. "yes" throws FormatException, which
            ' SetValue wraps.
            Value = text Is Nothing OrElse Boolean.Parse(text)
        End Sub
    End Class

    Public Class StringCmdArgument
        Inherits CmdArgument(Of String)

        Public Sub New(name As String, Optional defaultValue As String = Nothing)
            MyBase.New(name, defaultValue)
        End Sub

        Protected Overrides Sub ParseValue(text As String)
            ' Accepts "" from "-Name=", so an empty string differs from the default only through
            ' WasPresent.
            Value = RequireValue(text)
        End Sub
    End Class

    Public Class IntegerCmdArguement
        Inherits CmdArgument(Of Integer)

        Public Sub New(name As String, Optional defaultValue As Integer = 0)
            MyBase.New(name, defaultValue)
        End Sub

        Protected Overrides Sub ParseValue(text As String)
            ' Parsed with the invariant culture, so the result does not depend on the machine's
            ' settings. "1,000" throws FormatException and "99999999999" throws OverflowException;
            ' SetValue wraps both.
            Value = Integer.Parse(RequireValue(text), Globalization.CultureInfo.InvariantCulture)
        End Sub
    End Class

    Public Class FileNameCmdArgument
        Inherits CmdArgument(Of FileInfo)

        ''' <summary>
        ''' There is no default, so Value stays Nothing until the argument appears.
        ''' </summary>
        Public Sub New(name As String)
            MyBase.New(name)
        End Sub

        Protected Overrides Sub ParseValue(text As String)
            ' Constructing a FileInfo does not check that the file exists.
            Value = New FileInfo(RequireValue(text))
        End Sub
    End Class

End Namespace
