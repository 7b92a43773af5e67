' Uploads blocks from a Step7-compatible PLC into a backup file from the command line and reports
' the outcome through console output and the exit code. Main declares the argument objects, parses
' the command line, checks the combination of arguments, and sets up an S7BackupFile connection
' from a config file, TCP or MPI. It then runs an S7BackupProcessor whose events drive the
' per-block progress lines and saves the file. ProcessingFailed and Main share the _Ex field,
' which is written during the upload and checked once it returns. Exit codes are 0 for full
' success, -2 for a saved file with errors, -3 for help or bad arguments, and -1 for any other
' failure.
Imports SeldaRio.CommandLine
Imports SeldaRio.Logging
Imports SeldaRio.S7Backup
Imports System.Console
Imports DotNetSiemensPLCToolBoxLibrary.Communication


Module Main

    ''' <summary>
    ''' The logger is named after the tool, so its entries in the default listeners set up by Main
    ''' can be told apart.
    ''' </summary>
    Private Log As New Logger("S7BackupCmd")

    ''' <summary>
    ''' ProcessingFailed sets this while the upload runs; Main rethrows it afterwards, so a failed
    ''' run never reaches the save step and ends in the matching Catch branch.
    ''' </summary>
    Private _Ex As Exception = Nothing

    Sub Main()

        Try

            ' The header is printed before the listeners are set up, while the raw command line is
            ' logged only after they exist, so the Debug entry is actually recorded.
            CommandLineTools.WriteApplicationHeaderToConsole()

            LogManager.SetUpDefaultListeners()
            Log.Debug(Environment.CommandLine)

            'Setup Arguement Objects

            Dim HelpArg As New BooleanCmdArguement("help")

            ' Aliases give short switch names; because the parser is case-insensitive, "-u" and
            ' "-U" both set Upload.
            Dim UploadArg As New BooleanCmdArguement("Upload") With {
                .Aliases = {"U"}
            }

            Dim DownloadArg As New BooleanCmdArguement("Download") With {
                .Aliases = {"D"}
            }

            ' FileNameCmdArgument values expose FullName, which Main passes to Load and Save, so
            ' relative paths given by the user are resolved to full paths there.
            Dim DestFileArg As New FileNameCmdArgument("DestFile") With {
                .Aliases = {"Dest"}
            }

            Dim ConfigFileArg As New FileNameCmdArgument("ConfigFile") With {
                .Aliases = {"Config", "Conf", "SourceFile"}
            }

            Dim TcpArg As New StringCmdArgument("Tcp")

            Dim MpiArg As New IntegerCmdArguement("Mpi")

            Dim CommentArg As New StringCmdArgument("Comment")

            Dim PlcNameArg As New StringCmdArgument("PlcName")

            Dim ToUploadArg As New StringCmdArgument("Blocks")

            ' Slot and Rack carry defaults of 2 and 0, and Main assigns them to the connection
            ' whether or not they were given.
            Dim SlotArg As New IntegerCmdArguement("Slot", 2)

            Dim RackArg As New IntegerCmdArguement("Rack", 0)

            ' Port is a string with default "102" because the same argument also carries a COM
            ' port name in MPI mode; the TCP branch converts it with CInt.
            Dim PortArg As New StringCmdArgument("Port", "102")


            'Setup CmdLine Parser
            Dim Parser As New CommandLineParser() With {
                .CaseSensitive = False,
                .Arguments = {HelpArg,
                              UploadArg, DownloadArg,
                              DestFileArg, ConfigFileArg,
                              TcpArg, MpiArg,
                              CommentArg, PlcNameArg,
                              ToUploadArg,
                              SlotArg, RackArg, PortArg}
            }
            'Parse the Arguments
            Parser.DefaultCmdLineHandling()


            'Check if the HELP parameter was passed. Write the syntax and help to Console
            If HelpArg.WasPresent = True Then
                ShowHelp()
                ' Help exits with -3, the same code as an argument error, and skips every later
                ' check.
                Environment.ExitCode = -3
                Exit Sub
            End If

            'Check Upload/Download
            If Not (UploadArg.WasPresent Xor DownloadArg.WasPresent) Then
                ' Xor is true only when exactly one of the two switches is present, so giving both
                ' or neither lands here.
                Throw New ArgumentException("No action specified. Select either Upload or Download")
            End If

            If DownloadArg.WasPresent Then
                ' Download passes the Xor check but is rejected here; this is not an
                ' ArgumentException, so it ends with exit code -1 and no hint to use -help.
                Throw New NotSupportedException("Downloading is currently not supported from commandline. Please use the S7 Backup GUI")
            End If

            'Check atleast one connection type must be specified
            If TcpArg.WasPresent = False And MpiArg.WasPresent = False And ConfigFileArg.WasPresent = False Then
                ' Only "at least one" is enforced. If several connection arguments are given, the
                ' If chain below picks ConfigFile first, then Tcp, then Mpi, and ignores the rest.
                Throw New ArgumentException("No Connection type specified. Select either Tcp, Mpi or Config")
            End If

            'Check atleast one block must be specified
            If ToUploadArg.WasPresent = False Then
                Throw New ArgumentException("No blocks to load specified")
            End If

            'Check a destination file was specified
            If DestFileArg.WasPresent = False Then
                Throw New ArgumentException("No Destination file specified")
            End If

            Dim Backup As New S7BackupFile()

            'set CPU Id

            Backup.PLCConnection.CpuSlot = SlotArg.Value
            Backup.PLCConnection.CpuRack = RackArg.Value

            If ConfigFileArg.WasPresent Then
                ' In config-file mode, connection type, address and port come from the loaded
                ' file, and the Tcp, Mpi and Port arguments are not applied.
                Backup.Load(ConfigFileArg.Value.FullName)
            ElseIf TcpArg.WasPresent Then
                Backup.PLCConnection.ConnectionType = LibNodaveConnectionTypes.ISO_over_TCP
                Backup.PLCConnection.CpuIP = TcpArg.Value
                ' A non-numeric Port with Tcp makes CInt throw an InvalidCastException, which is
                ' caught by the generic handler and gives exit code -1.
                Backup.PLCConnection.Port = CInt(PortArg.Value)
            ElseIf MpiArg.WasPresent Then
                Backup.PLCConnection.ConnectionType = LibNodaveConnectionTypes.MPI_über_Serial_Adapter
                Backup.PLCConnection.CpuMpi = MpiArg.Value
                ' PortArg is shared between both modes. For Tcp it holds the TCP port, and for Mpi
                ' it holds the COM port name, so without it Mpi takes COM1 and not the TCP default.
                Backup.PLCConnection.ComPort = If(PortArg.WasPresent, PortArg.Value, "COM1")
            End If

            If CommentArg.WasPresent = True Then
                ' Comment and PlcName are applied after the connection branch, so they also
                ' override the values read from a config file.
                Backup.BackupData.Comment = CommentArg.Value
            End If

            If PlcNameArg.WasPresent = True Then
                Backup.PLCConnection.ConnectionName = PlcNameArg.Value
            End If

            ' The processor works on the same S7BackupFile instance that is saved later, so the
            ' uploaded data ends up in Backup.
            Dim Processor As New S7BackupProcessor(Backup)

            ' The handlers must be attached before UploadAll or Upload runs, because these events
            ' fire during the upload. BlockBegin writes the block name without a newline, and
            ' BlockEnd or BlockFailed completes that line.
            AddHandler Processor.BlockBegin, AddressOf BlockBegin
            AddHandler Processor.BlockEnd, AddressOf BlockEnd
            AddHandler Processor.BlockFailed, AddressOf BlockFailed
            AddHandler Processor.ProcessingFailed, AddressOf ProcessingFailed

            'Upload
            If ToUploadArg.Value.ToLower = "all" Then
                ' The keyword is compared after ToLower, so "All", "ALL" and "all" all take the
                ' UploadAll path. Any other text goes through ParseBlockSelection.
                Log.Info("Upload All blocks")
                Console.WriteLine("Uploading all blocks")
                Processor.UploadAll()
            Else
                Log.Info("Upload selected blocks: " + ToUploadArg.Value)
                Console.WriteLine("Upload selected blocks: " + ToUploadArg.Value)
                Processor.Upload(ParseBlockSelection(ToUploadArg.Value))
            End If


            ' An exception stored by ProcessingFailed aborts the run before saving. Block failures
            ' reported only through Processor.Exception still let the file be saved below.
            If _Ex IsNot Nothing Then
                Throw _Ex
            End If

            ' The inner Try only prints "Failed" to end the padded status line; the rethrow keeps
            ' the original exception for the outer handlers.
            Try
                Log.Info("Saving file: " + DestFileArg.Value.FullName)

                ' The 27-column left-aligned pad matches BlockBegin, so "OK" and "Failed" line up
                ' with the per-block lines.
                Console.Write(String.Format("{0,-27}", "Saving file"))
                Backup.Save(DestFileArg.Value.FullName)
                Console.WriteLine("OK")
                Console.WriteLine()
                Console.WriteLine("File saved at: " + DestFileArg.Value.FullName)
            Catch ex As Exception
                Console.WriteLine("Failed")
                Throw
            End Try

            ' A non-null Processor.Exception here means the file was saved but at least one error
            ' occurred during processing, so the exit code is -2 and not 0.
            If Processor.Exception IsNot Nothing Then
                Log.Warning("There was an error during execution: {0}", Processor.Exception.Message)
                Console.WriteLine()
                ForegroundColor = ConsoleColor.DarkYellow
                WriteLine("There was an error during execution:")
                WriteLine(Processor.Exception.Message)
                ResetColor()
                Environment.ExitCode = -2
            Else
                ForegroundColor = ConsoleColor.Green
                Log.Info("All selected blocks where uploaded successfully")
                Console.WriteLine()
                WriteLine("All selected blocks where uploaded successfully")
                ResetColor()
                Environment.ExitCode = 0
            End If

            Console.WriteLine()
            ' The transfer statistics are printed for both the success path and the partial-error
            ' path.
            Console.WriteLine(String.Format("Uploaded {0} bytes from PLC", Processor.ProcessedBytes))
            Console.WriteLine(String.Format("in {0}", Processor.ElapsedTime.ToString))
            Console.WriteLine(String.Format("with a speed of {0} bytes per second", Processor.ProcessedBytesPerSecond))

        Catch ex As ArgumentException
            ' ArgumentException covers the validation throws above and any that the parser or the
            ' stored _Ex may raise; only this path points the user to -help.
            CommandLineTools.WriteExceptionToConsole(ex)

            Log.Error(ex)
            Environment.ExitCode = -3
            Console.WriteLine("Type '-help' to get information about command line arguments")


        Catch ex As Exception

            ' Every other exception, including NotSupportedException for Download and failures
            ' while saving, ends here with exit code -1.
            CommandLineTools.WriteExceptionToConsole(ex)

            Log.Error(ex)
            Environment.ExitCode = -1

        Finally
            ' When a debugger is attached, the console waits for a key so the output stays
            ' visible. Normal runs exit at once.
            If Debugger.IsAttached Then
                Console.ReadKey()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Splits the Blocks text on commas, with semicolons treated as commas, and maps each entry to
    ''' one or more S7Data items in input order. Example: "FC1;DB5,hw" gives a code block FC 1, a
    ''' code block DB 5, a data block 5 and a hardware block. Duplicates are not removed, so "M,M"
    ''' adds two marker items.
    ''' </summary>
    Private Function ParseBlockSelection(blocks As String) As IEnumerable(Of S7Data)

        Dim ToUploadBlocks = blocks.Replace(";", ",").Split(","c)
        Dim List As New List(Of S7Data)

        For Each Blockname In ToUploadBlocks
            ' The hardware keywords are checked first, so "hw" is never read as a block name.
            If Blockname.ToLower = "hw" Or Blockname.ToLower = "hardware" Then
                List.Add(New S7HWBlockData())
                Continue For
            End If

            ' Any entry starting with "m", such as "M" or "MB10", adds the whole marker data item.
            ' The text after the "m" is not used.
            If Blockname.ToLower.StartsWith("m") Then
                List.Add(New S7MarkerData())
                Continue For
            End If

            ' Entries that are neither keywords nor markers are parsed as Step7 block names such
            ' as "FC1" or "DB897". Nothing is trimmed, so spaces after a separator stay part of
            ' the name.
            Dim B As New DotNetSiemensPLCToolBoxLibrary.DataTypes.PLCBlockName(Blockname)
            List.Add(New S7CodeBlockData(B.BlockNumber, B.BlockType))
            ' A DB adds a second entry beside its code block, so both the block code and its
            ' current data are uploaded.
            If B.BlockType = DotNetSiemensPLCToolBoxLibrary.DataTypes.PLCBlockType.DB Then
                List.Add(New S7DataBlockData(B.BlockNumber))
            End If
        Next

        Return List

    End Function

    ''' <summary>
    ''' Only writes the help text to the console; the defaults it states for Port, Rack and Slot
    ''' mirror the argument declarations in Main.
    ''' </summary>
    Private Sub ShowHelp()
        Console.WriteLine()
        ForegroundColor = ConsoleColor.Cyan
        Console.WriteLine("Information")
        ResetColor()
        Console.WriteLine("S7 Backup and S7BackupCmd are tools for creating backups of Simatic Step7 compatible PLCs such as:")
        Console.WriteLine("-Siemens S7-300 series")
        Console.WriteLine("-Siemens S7-400 series")
        Console.WriteLine("-Vipa Speed7-300 series")
        Console.WriteLine("-Vipa SLIO series")
        Console.WriteLine("-Vipa Speed7-200 series")
        Console.WriteLine()
        Console.WriteLine("The requested blocks are uploaded and stored in an 'S7bak' file, which can be restored anytime")
        Console.WriteLine("The tools currently suppor backuping of:c")
        Console.WriteLine("-Datablocks code data")
        Console.WriteLine("-Datablocks current data")
        Console.WriteLine("-All code blocks (FC, FB, OB)")
        Console.WriteLine("-Hardware configuration")
        Console.WriteLine("-Flag memory (Merker M)")
        Console.WriteLine()

        Console.WriteLine("The tools currently support the following PLC Connection types")
        Console.WriteLine("-S7 TCP (Ethernet RJ45)")
        Console.WriteLine("-S7 MPI Adapter for MPI or ProFibus")
        Console.WriteLine()

        ForegroundColor = ConsoleColor.Cyan
        Console.WriteLine("The commandline parameters are as follows")
        ResetColor()
        Console.WriteLine("ALL string parameters should be enclosed in Double quotation marks")
        Console.WriteLine()

        ForegroundColor = ConsoleColor.DarkBlue
        Console.WriteLine("Upload, U")
        ResetColor()
        Console.WriteLine("Mandatory, Mutually exclusive with 'Download'")
        Console.WriteLine("Instruct the tool that the selected blocks should be uploaded from the PLC to the Backup file")
        Console.WriteLine()

        ForegroundColor = ConsoleColor.DarkBlue
        Console.WriteLine("Download, D")
        ResetColor()
        Console.WriteLine("Mandatory, Mutually exclusive with 'Upload'")
        Console.WriteLine("Instruct the tool that the selected blocks should be downloaded from the PLC to the Backup file")
        Console.WriteLine("This option is currently not supported from the commandline. to download blocks please use the 'S7 Backup.exe'")
        Console.WriteLine()

        ForegroundColor = ConsoleColor.DarkBlue
        Console.WriteLine("DestFile={Backup file to be created}, Dest={Backup file to be created}")
        ResetColor()
        Console.WriteLine("Mandatory")
        Console.WriteLine("The fully qualified filename of the backup file, where the uploaded data will be saved to. This is the backup file that will be created")
        Console.WriteLine()

        ForegroundColor = ConsoleColor.DarkBlue
        Console.WriteLine("Blocks={Comma separated list of Blocks to upload from the controller}")
        ResetColor()
        Console.WriteLine("Mandatory")
        Console.WriteLine("Specifies the blocks to be uploaded from the controller in an comma separated list ','.")
        Console.WriteLine("the names must be specified in default Step7 notation such as: FC1, DB897, OB2,...")
        Console.WriteLine("to upload the hardware configuration the keyword 'hw' may be specified in the blocks list")
        Console.WriteLine("to upload the Flag Memory (Marker) the keyword 'M' may be specified in the blocks list")
        Console.WriteLine("to upload 'All' blocks, also the keyword 'Blocks=All' my be specified, to upload all existing blocks, markers and Hardware configuration")
        Console.WriteLine()

        ForegroundColor = ConsoleColor.DarkBlue
        Console.WriteLine("PlcName={Name of the PLC}")
        ResetColor()
        Console.WriteLine("Optional")
        Console.WriteLine("The name of the PLC that will be saved in the backup file. This is for Organization use, and may be freely chosen")
        Console.WriteLine()

        ForegroundColor = ConsoleColor.DarkBlue
        Console.WriteLine("Comment={Comment of the Backup file}")
        ResetColor()
        Console.WriteLine("Optional")
        Console.WriteLine("The comment that will be saved in the backup file. This is for Organization use, and may be freely chosen")
        Console.WriteLine()

        ForegroundColor = ConsoleColor.Cyan
        Console.WriteLine("For the connection configuration one must choose one Of three options")
        ResetColor()
        Console.WriteLine("One of the following three options must be chosen. The connection parameters are depending on the type of connection")
        Console.WriteLine()

        Console.WriteLine("1. Connect via TCP Connection")
        ForegroundColor = ConsoleColor.DarkBlue
        Console.WriteLine("Tcp={IP-Address of CPU}, TCP={IP-Address of CPU}, tcp={IP-Address of CPU}")
        ResetColor()
        Console.WriteLine("Mandatory, Mutually exclusive wit 'MPI' and 'ConfigFile'")
        Console.WriteLine("Sets the connection option to TCP connection by specifying the ip address of the controller")
        Console.WriteLine()
        ForegroundColor = ConsoleColor.DarkBlue
        Console.WriteLine("Port={TCP Port of the CPU}")
        ResetColor()
        Console.WriteLine("Optional. Default Port=102")
        Console.WriteLine("Sets TCP port of the controller, this is only necesary in certain Firewall scenarios. The default is 102")
        Console.WriteLine()
        ForegroundColor = ConsoleColor.DarkBlue
        Console.WriteLine("Rack={The installation Rack of the CPU}")
        ResetColor()
        Console.WriteLine("Optional. Default Rack=0")
        Console.WriteLine("Defines the rack where the CPU is installed. the default is 0. this is only needed in Multi Rack configurations or H CPU configuration")
        Console.WriteLine()
        ForegroundColor = ConsoleColor.DarkBlue
        Console.WriteLine("Slot={The installation Slot of the CPU}")
        ResetColor()
        Console.WriteLine("Optional. Default Slot=2")
        Console.WriteLine("Defines the Slot in the Rack where the CPU is installed. the default is 2. This depends on the Hardware configuration of you CPU")
        Console.WriteLine("2. Connect via MPI/Profibus Connection")
        ForegroundColor = ConsoleColor.DarkBlue
        Console.WriteLine("Mpi={Mpi-Address of CPU}, MPI={Mpi-Address of CPU}, mpi={Mpi-Address of CPU}")
        ResetColor()
        Console.WriteLine("Mandatory, Mutually exclusive wit 'TCP' and 'ConfigFile'")
        Console.WriteLine("Sets the connection option to MPI connection by specifying the MPI address of the controller. this address is usually 2")
        Console.WriteLine()
        ForegroundColor = ConsoleColor.DarkBlue
        Console.WriteLine("Port={ComPort where the adapter is connected}")
        ResetColor()
        Console.WriteLine("Optional. Default Port=COM1")
        Console.WriteLine("Sets the COM Port where the MPI adapter is connected to. In case of USB adapter, please check for the Com Port of the USB/Serial Bridge of the Adapter")
        Console.WriteLine()
        ForegroundColor = ConsoleColor.DarkBlue
        Console.WriteLine("Rack={The installation Rack of the CPU}")
        ResetColor()
        Console.WriteLine("Optional. Default Rack=0")
        Console.WriteLine("Defines the rack where the CPU is installed. the default is 0. this is only needed in Multi Rack configurations or H CPU configuration")
        Console.WriteLine()
        ForegroundColor = ConsoleColor.DarkBlue
        Console.WriteLine("Slot={The installation Slot of the CPU}")
        ResetColor()
        Console.WriteLine("Optional. Default Slot=2")
        Console.WriteLine("Defines the Slot in the Rack where the CPU is installed. the default is 2. This depends on the Hardware configuration of you CPU")
        Console.WriteLine()

        Console.WriteLine("3. Use an configuration file")
        ForegroundColor = ConsoleColor.DarkBlue
        Console.WriteLine("ConfigFile={Filename}, Config={Filename}, Conf={Filename}, SourceFile={Filename}")
        ResetColor()
        Console.WriteLine("Mandatory, Mutually exclusive wit 'TCP' and 'MPI'")
        Console.WriteLine("Retrieves the connection on basis of an configured backup file. the path must be fully qualified. All connection options will be taken from this file")
        Console.WriteLine()

        ForegroundColor = ConsoleColor.Cyan
        Console.WriteLine("Example usage for uploading all blocks via TCP")
        ResetColor()
        Console.WriteLine("S7BackupCmd.exe -Tcp='192.168.0.11' -Upload -Blocks='All' -DestFile='C:\Backup\PLC.S7bak'")
        Console.WriteLine()
    End Sub


    ''' <summary>
    ''' Writes the block's short name padded to 27 columns with no newline, leaving the line open
    ''' for BlockEnd or BlockFailed.
    ''' </summary>
    Private Sub BlockBegin(sender As S7BackupProcessor, e As S7DataEventArgs)
        Console.Write(String.Format("{0,-27}", e.S7Data.ShortName))
    End Sub
    ''' <summary>
    ''' Completes the line opened by BlockBegin when the block was uploaded.
    ''' </summary>
    Private Sub BlockEnd(sender As S7BackupProcessor, e As S7DataEventArgs)
        Console.WriteLine("OK")
    End Sub
    ''' <summary>
    ''' Completes the open line with "Failed", then prints the block's exception message in dark
    ''' yellow followed by a blank line.
    ''' </summary>
    Private Sub BlockFailed(sender As S7BackupProcessor, e As S7DataFailedEventArgs)
        Console.WriteLine("Failed")
        ForegroundColor = ConsoleColor.DarkYellow
        Console.WriteLine(e.Exception.Message)
        ResetColor()
        Console.WriteLine()
    End Sub

    ''' <summary>
    ''' Stores the processor's exception in _Ex instead of throwing it inside the event, and Main
    ''' rethrows it once the upload call returns.
    ''' </summary>
    Public Sub ProcessingFailed(sender As S7BackupProcessor, e As SeldaRio.Tools.ExceptionThrownEventArgs)
        Console.WriteLine("Failed Processing of requested blocks")
        _Ex = e.Exception
    End Sub

    ''' <summary>
    ''' Prints the processor's State only when the changed property is named "State" and ignores
    ''' every other property change.
    ''' </summary>
    Private Sub StatusChanged(sender As S7BackupProcessor, e As System.ComponentModel.PropertyChangedEventArgs)
        If e.PropertyName = "State" Then
            Console.WriteLine(sender.State.ToString)
        End If
    End Sub

End Module
