' Backs up an S7 PLC by uploading its blocks into an S7BackupFile, and restores it by downloading
' those blocks again. GetOnlineBlockList connects, lists the PLC's blocks and markers, and
' disconnects. Upload or Download then reconnects and walks the blocks one at a time, raising
' block events and updating the bound progress, byte and speed properties. Errors on one block are
' recorded and the loop moves on. A once-a-second timer computes throughput while State is
' Running. Abort only sets a flag, which the loop reads before each block.
Imports System.ComponentModel
Imports System.Runtime.CompilerServices
Imports System.Timers
Imports DotNetSiemensPLCToolBoxLibrary.Communication
Imports DotNetSiemensPLCToolBoxLibrary.Communication.LibNoDave
Imports DotNetSiemensPLCToolBoxLibrary.Communication.S7_xxx
Imports DotNetSiemensPLCToolBoxLibrary.DataTypes
Imports SeldaRio.Logging
Imports SeldaRio.Tools


Public Class S7BackupProcessor
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' Initialising this shared field runs StaticInit once for the type, so libnodave's debug level
    ''' is set to 0 before any instance opens a connection.
    ''' </summary>
    Private Shared init As Boolean = StaticInit()
    Private Log As Logger = New Logger(Me.GetType().Name)

    Private Shared Function StaticInit() As Boolean
        libnodave.daveSetDebug(0)
        Return True
    End Function


    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Indicates Process start
    ''' </summary>
    ''' <keywords>Indicates Process start</keywords>
    Public Event ProcessingStarted As EventHandler

    ''' <summary>
    ''' Event fires at Process end
    ''' </summary>
    ''' <keywords>Event fires at Process end</keywords>
    Public Event ProcessingEnded As EventHandler

    Public Event ProcessingFailed As EventHandler(Of ExceptionThrownEventArgs)

    Public Event BlockBegin As EventHandler(Of S7DataEventArgs)

    Public Event BlockEnd As EventHandler(Of S7DataEventArgs)

    Public Event BlockFailed As EventHandler(Of S7DataFailedEventArgs)


    ''' <summary>
    ''' Run Status
    ''' </summary>
    ''' <keywords>Run Status</keywords>
    Public Enum RunningState
        ''' <summary>
        ''' The Object has just been made.
        ''' </summary>
        Idle = 0

        ''' <summary>
        ''' Upload or Download Process is running
        ''' </summary>
        Running = 2

        ''' <summary>
        ''' Upload or Download Process is completed
        ''' </summary>
        Completed = 3

        ''' <summary>
        ''' Upload or Download process is being aborted
        ''' </summary>
        Aborting = 4
        ''' <summary>
        ''' Upload or Download Process Is Aborted.
        ''' </summary>
        Aborted = 5
    End Enum


    ''' <summary>
    ''' Fires once a second to refresh ProcessedBytesPerSecond. System.Timers raises Elapsed on a
    ''' thread-pool thread, so that change notification can arrive off the caller's thread.
    ''' </summary>
    Private WithEvents _SpeedCalcTime As New Timer

    Private _State As RunningState = RunningState.Idle
    ''' <summary>
    ''' The setter skips equal values, so listeners only hear real transitions between Idle,
    ''' Running, Completed, Aborting and Aborted.
    ''' </summary>
    Public Property State() As RunningState
        Get
            Return _State
        End Get
        Private Set(ByVal value As RunningState)
            If value = _State Then Exit Property
            _State = value
            OnPropertyChanged(NameOf(State))
        End Set
    End Property

    Private _Exception As Exception

    ''' <summary>
    ''' Unlike State, this setter notifies on every assignment, including resetting to Nothing at
    ''' the start of a run.
    ''' </summary>
    Public Property Exception() As Exception
        Get
            Return _Exception
        End Get
        Private Set(value As Exception)
            _Exception = value
            OnPropertyChanged(NameOf(Exception))
        End Set
    End Property

    Private _BackupFile As S7BackupFile
    Public Property BackupFile As S7BackupFile
        Get
            Return _BackupFile
        End Get
        Set(value As S7BackupFile)
            _BackupFile = value
            OnPropertyChanged(NameOf(BackupFile))
        End Set
    End Property

    Private _PLCConnection As PLCConnection
    Public ReadOnly Property PLCConnection() As PLCConnection
        Get
            Return _PLCConnection
        End Get
    End Property

    Private _ProcessedBytes As Integer = 0

    ''' <summary>
    ''' Changing this also raises a change for "RemainingSize" so that listeners refresh it together
    ''' with the byte count.
    ''' </summary>
    Public Property ProcessedBytes As Integer
        Get
            Return _ProcessedBytes
        End Get
        Private Set(ByVal value As Integer)
            _ProcessedBytes = value
            OnPropertyChanged(NameOf(ProcessedBytes))
            OnPropertyChanged("RemainingSize")
        End Set
    End Property

    Private _ProcessedBytesperSecond As Integer = 0
    Public Property ProcessedBytesPerSecond As Integer
        Get
            Return _ProcessedBytesperSecond
        End Get
        Private Set(ByVal value As Integer)
            _ProcessedBytesperSecond = value
            OnPropertyChanged(NameOf(ProcessedBytesPerSecond))
        End Set
    End Property

    Private _ElapsedTime As Stopwatch = New Stopwatch
    ''' <summary>
    ''' Read straight from the stopwatch on each get, with no change notification, so a display must
    ''' poll it.
    ''' </summary>
    Public ReadOnly Property ElapsedTime() As TimeSpan
        Get
            Return _ElapsedTime.Elapsed
        End Get
    End Property


    Private _ProgressPercent As Single


    ''' <summary>
    ''' Values from 0 to 100 are stored as given, and every assignment raises the ProgressPercent
    ''' notification.
    ''' </summary>
    Public Property ProgressPercent As Single
        Get
            Return _ProgressPercent
        End Get
        Private Set(ByVal value As Single)
            If value > 100 Then
                _ProcessedBytes = 100
                OnPropertyChanged(NameOf(ProgressPercent))
            ElseIf value < 0 Then
                _ProcessedBytes = 0
                OnPropertyChanged(NameOf(ProgressPercent))
            Else
                _ProgressPercent = value
                OnPropertyChanged(NameOf(ProgressPercent))
            End If
        End Set
    End Property

    Private _CurrentBlock As S7Data

    Public Property CurrentBlock As S7Data
        Get
            Return _CurrentBlock
        End Get
        Private Set(value As S7Data)
            _CurrentBlock = value
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(NameOf(CurrentBlock)))
        End Set
    End Property

    ''' <summary>
    ''' True while Running or Aborting. Upload, Download and their All variants all check it and
    ''' refuse to start a second run on the same instance.
    ''' </summary>
    Public ReadOnly Property isRunning() As Boolean
        Get
            Return Not State = RunningState.Idle AndAlso Not State = RunningState.Completed AndAlso Not State = RunningState.Aborted
        End Get
    End Property

    Public Property Settings As S7BackupProcessorSettings = New S7BackupProcessorSettings()

    ''' <summary>
    ''' The connection object is built once here from the backup file's connection setting and
    ''' reused by every later upload, download and block listing.
    ''' </summary>
    Public Sub New(ByVal S7BackupFile As S7BackupFile)
        _BackupFile = S7BackupFile
        If S7BackupFile Is Nothing Then
            Throw New ArgumentException("Settings Invalid", NameOf(S7BackupFile))
        End If
        'Set up PLCConnection
        _PLCConnection = New PLCConnection(BackupFile.PLCConnection)
    End Sub

    ''' <summary>
    ''' Uploads all Blocks From PLC
    ''' </summary>
    ''' <keywords>Uploads all Blocks From PLC</keywords>
    Public Sub UploadAll()
        ' Errors are stored in Exception and State instead of being thrown, so callers check those
        ' after the call; only a call made while a run is active throws, and leaves that run alone.
        ' Progress is forced to 100 even on failure.
        If isRunning Then
            Log.Warning("Started upload again while processor was already running")
            Throw New InvalidOperationException("Task-list is still Running. Cannot Restart if it is already started")
        End If
        Try

            Upload(GetOnlineBlockList())
        Catch ex As Exception
            Log.Error(ex)
            Exception = ex
            State = RunningState.Aborted
        Finally
            ProgressPercent = 100
        End Try
    End Sub


    ''' <summary>
    ''' Returns the list of all online Blocks that exist on the PLC.
    ''' </summary>
    ''' <returns></returns>
    ''' <keywords>Returns the list of all online Blocks that exist on the PLC.</keywords>
    Public Function GetOnlineBlockList() As IEnumerable(Of S7Data)
        ' Opens and closes its own connection, so Upload reconnects afterwards. The Finally block
        ' disconnects only when Connected and swallows its errors, so a failed disconnect cannot
        ' hide the rethrown exception or the returned list.
        Try
            'Connect to PLC
            Log.Debug("Getting Online Block list")
            _PLCConnection.Connect()
            Dim Blocks = _PLCConnection.PLCListBlocks2()
            Dim DataBlocks As New List(Of S7Data)
            ' SFC and SFB blocks are dropped. SDB, DB and all other types map to S7HWBlockData,
            ' S7DataBlockData and S7CodeBlockData, keeping the PLC's listing order.
            For Each Block In Blocks
                'skip system blocks
                If Block.BlockType = PLCBlockType.SFC Then
                    Continue For
                ElseIf Block.BlockType = PLCBlockType.SFB Then
                    Continue For
                ElseIf Block.BlockType = PLCBlockType.SDB Then
                    DataBlocks.Add(New S7HWBlockData(Block.BlockNumber))
                    Continue For
                ElseIf Block.BlockType = PLCBlockType.DB Then
                    DataBlocks.Add(New S7DataBlockData(Block.BlockNumber))
                Else
                    DataBlocks.Add(New S7CodeBlockData(Block.BlockNumber, Block.BlockType))
                End If

            Next

            'Add markers
            Dim MarkerCount As Integer = 255 'Marker size is 255 by default. but lets check if it is there
            ' Reads SZL ID &H14, index 1. If a dataset with Index &H8 is present, its Anzahl
            ' replaces the default count of 255.
            Dim SZL_ID As Int16 = &H14
            For Each SZLset As xy14Dataset In PLCConnection.PLCGetSZL(SZL_ID, 1).SZLDaten
                If SZLset.Index = &H8 Then
                    MarkerCount = SZLset.Anzahl
                End If
            Next
            ' The marker area always goes last, starting at 0, so Upload handles it after every
            ' block.
            DataBlocks.Add(New S7MarkerData(0, MarkerCount))
            Return DataBlocks
        Catch ex As Exception
            Log.Error(ex)
            Throw
        Finally
            'Disconnect 
            Try
                If _PLCConnection.Connected Then
                    Log.Debug("Disconnecting PLC")
                    _PLCConnection.Disconnect()
                End If
            Catch
                'ignore
            End Try
        End Try
    End Function


    ''' <summary>
    ''' State stays Completed even when blocks failed inside the loop. In that case Exception holds
    ''' the last block error, and callers must check it as well as State. ProcessingEnded fires only
    ''' on completion, ProcessingFailed only when the outer Catch runs, and an abort raises neither.
    ''' </summary>
    Public Sub Upload(ByVal Blocks As IEnumerable(Of S7Data))

        If isRunning Then
            Log.Warning("Started upload again while processor was already running")
            Throw New InvalidOperationException("Task-list is still Running. Cannot Restart if it is already started")
        End If
        Try
            Log.Debug("Start uploading")
            State = RunningState.Running
            RaiseEvent ProcessingStarted(Me, EventArgs.Empty)
            Exception = Nothing
            ProgressPercent = 0
            ProcessedBytes = 0
            _ElapsedTime.Reset()
            _ElapsedTime.Start()
            'Connect to PLC
            Log.Debug("Connecting to PLC with parameters {0}", _PLCConnection.Configuration.ToString)
            _PLCConnection.Connect()

            Dim uploadedblocks = New List(Of S7Data)

            ' Reset a second time after Connect, so the connection time is not counted when bytes
            ' per second are worked out.
            _ElapsedTime.Reset()
            _ElapsedTime.Start()
            _SpeedCalcTime.Interval = 1000
            _SpeedCalcTime.Start()
            'Startup Complete
            For Each Block In Blocks

                Try
                    CurrentBlock = Block
                    RaiseEvent BlockBegin(Me, New S7DataEventArgs(Block))

                    ' Abort is only checked here, before each block starts, so a block already
                    ' transferring always finishes first. Returning passes through Finally, which
                    ' stops the timer and clears CurrentBlock. BackupDate and ConnectionSettings
                    ' keep their old values on this path.
                    If CanAbort() Then
                        _PLCConnection.Disconnect()
                        ' Union keeps the uploaded blocks and adds only the blocks of the file not
                        ' equal to one of them, so running a backup again does not list a block
                        ' twice and takes its new data.
                        _BackupFile.BackupData.Blocks = uploadedblocks.Union(_BackupFile.BackupData.Blocks).ToList()
                        State = RunningState.Aborted
                        ProgressPercent = 100
                        Log.Debug("Backup Aborted")
                        Return
                    End If
                    Log.Debug("Uploading block {0}", Block.ShortName)
                    Block.Upload(PLCConnection, Settings)
                    uploadedblocks.Add(Block)
                    ProcessedBytes += Block.Length
                    ' Only successful blocks count toward progress. With 4 blocks and the second
                    ' failing, progress reads 25, 25, 50, 75, and Finally then sets 100.
                    ' Blocks.Count is taken through Enumerable.Count on each update.
                    ProgressPercent = CSng(uploadedblocks.Count / Blocks.Count * 100)
                    RaiseEvent BlockEnd(Me, New S7DataEventArgs(Block))

                Catch ex As Exception
                    Log.Error("Failed to upload block '{0}' of length {1} with error: {2}", Block.ToString(), Block.Length, ex)
                    Exception = ex
                    ProcessedBytes += Block.Length
                    ProgressPercent = CSng(uploadedblocks.Count / Blocks.Count * 100)
                    RaiseEvent BlockFailed(Me, New S7DataFailedEventArgs(Block, ex))
                    Continue For
                End Try


            Next
            Log.Debug("Disconnecting PLC")
            _PLCConnection.Disconnect()
            ' BackupDate and ConnectionSettings are written only when the loop runs to the end,
            ' not on abort or on an outer error.
            _BackupFile.BackupData.BackupDate = Now()
            _BackupFile.BackupData.ConnectionSettings = PLCConnection.Configuration
            _BackupFile.BackupData.Blocks = uploadedblocks.Union(_BackupFile.BackupData.Blocks).ToList()
            State = RunningState.Completed
            RaiseEvent ProcessingEnded(Me, EventArgs.Empty)

        Catch ex As Exception
            ' Reached when setup fails, for example Connect, or when the final disconnect throws.
            ' The inner Try keeps a second error during disconnect from replacing the one stored
            ' in Exception.
            Log.Error(ex)
            _ElapsedTime.Stop()
            Exception = ex
            Try
                If _PLCConnection.Connected Then
                    Log.Debug("Disconnecting PLC after error")
                    _PLCConnection.Disconnect()
                End If
            Catch
                'ignore
            End Try
            State = RunningState.Aborted
            RaiseEvent ProcessingFailed(Me, New ExceptionThrownEventArgs(ex))
        Finally
            ProgressPercent = 100
            _SpeedCalcTime.Stop()
            _ElapsedTime.Stop()
            ' Worked out once more at the end, so a run shorter than the timer's second does not show 0.
            _SpeedCalcTime_Elapsed(Nothing, Nothing)
            CurrentBlock = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Sends every block held in the backup file. Errors are recorded in Exception and State rather
    ''' than rethrown, and only a call made during an active run throws.
    ''' </summary>
    Public Sub DownloadAll()
        If isRunning Then
            Log.Warning("Started download again while processor was already running")
            Throw New InvalidOperationException("Task-list is still Running. Cannot Restart if it is already started")
        End If
        Try
            Download(_BackupFile.BackupData.Blocks)
        Catch ex As Exception
            Log.Error(ex)
            Exception = ex
            State = RunningState.Aborted
        Finally
            ProgressPercent = 100
        End Try
    End Sub


    ''' <summary>
    ''' Mirrors Upload, but sends blocks to the PLC and leaves the backup file unchanged. Abort is
    ''' checked before each block, and failed blocks are reported and skipped.
    ''' </summary>
    Public Sub Download(ByVal Blocks As IEnumerable(Of S7Data))
        If isRunning Then
            Log.Warning("Started download again while processor was already running")
            Throw New InvalidOperationException("Task-list is still Running. Cannot Restart if it is already started")
        End If
        Try
            Log.Debug("Start downloading")
            State = RunningState.Running
            RaiseEvent ProcessingStarted(Me, EventArgs.Empty)
            Exception = Nothing
            ProgressPercent = 0
            ProcessedBytes = 0
            _ElapsedTime.Reset()
            _ElapsedTime.Start()

            'Connect to PLC
            Log.Debug("Connecting to PLC")
            _PLCConnection.Connect()
            ' Copies the blocks into a list so that IndexOf and Count below work on one fixed
            ' snapshot of the input.
            Dim BlockQueue As New List(Of S7Data)
            BlockQueue.AddRange(Blocks)
            _ElapsedTime.Reset()
            _ElapsedTime.Start()
            _SpeedCalcTime.Interval = 1000
            _SpeedCalcTime.Start()
            'Startup Complete
            For Each Block In BlockQueue
                Try
                    CurrentBlock = Block
                    RaiseEvent BlockBegin(Me, New S7DataEventArgs(Block))

                    ' Same abort point as in Upload: checked before each block, with cleanup left
                    ' to Finally and no ProcessingEnded or ProcessingFailed raised.
                    If CanAbort() Then
                        _PLCConnection.Disconnect()
                        State = RunningState.Aborted
                        ProgressPercent = 100
                        Log.Debug("Backup Aborted")
                        Return
                    End If

                    Log.Debug("Downloading block {0}", Block.ShortName)
                    Block.Download(PLCConnection, Settings)
                    ProcessedBytes += Block.Length
                    ' Uses the block's index rather than a count of finished blocks. With 4 blocks
                    ' it reads 0, 25, 50, 75, and Finally then sets 100. IndexOf returns the first
                    ' equal entry in the list.
                    ProgressPercent = CSng((BlockQueue.IndexOf(Block) / BlockQueue.Count) * 100)
                    RaiseEvent BlockEnd(Me, New S7DataEventArgs(Block))

                Catch ex As Exception
                    Log.Error(ex)
                    Exception = ex
                    ProcessedBytes += Block.Length
                    ProgressPercent = CSng((BlockQueue.IndexOf(Block) / BlockQueue.Count) * 100)
                    RaiseEvent BlockFailed(Me, New S7DataFailedEventArgs(Block, ex))
                    Continue For
                End Try


            Next
            Log.Debug("Disconnecting PLC")
            _PLCConnection.Disconnect()
            State = RunningState.Completed
            RaiseEvent ProcessingEnded(Me, EventArgs.Empty)

        Catch ex As Exception
            Log.Error(ex)
            Exception = ex

            Try
                If _PLCConnection.Connected Then
                    Log.Debug("Disconnecting PLC after error")
                    _PLCConnection.Disconnect()
                End If
            Catch
                'ignore
            End Try
            State = RunningState.Aborted
            RaiseEvent ProcessingFailed(Me, New ExceptionThrownEventArgs(ex))
        Finally
            ProgressPercent = 100
            _SpeedCalcTime.Stop()
            _ElapsedTime.Stop()
            ' Worked out once more at the end, so a run shorter than the timer's second does not show 0.
            _SpeedCalcTime_Elapsed(Nothing, Nothing)
            CurrentBlock = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Only requests a stop. The running loop sees Aborting at its next block, sets Aborted and
    ''' returns.
    ''' </summary>
    Public Sub Abort()
        State = RunningState.Aborting

    End Sub

    Private Function CanAbort() As Boolean
        If State = RunningState.Aborting Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Bytes per millisecond scaled to seconds. For example, 30000 bytes after 1500 ms gives 30000
    ''' / 1500 * 1000 = 20000. A stopwatch still at 0 ms reports 0 instead of dividing by zero.
    ''' </summary>
    Private Sub _SpeedCalcTime_Elapsed(ByVal sender As Object, ByVal e As ElapsedEventArgs) Handles _SpeedCalcTime.Elapsed
        If _ElapsedTime.ElapsedMilliseconds > 0 Then
            ProcessedBytesPerSecond = CInt(ProcessedBytes / _ElapsedTime.ElapsedMilliseconds * 1000)
        Else
            ProcessedBytesPerSecond = 0
        End If
        ' Restarted only while Running, so the periodic updates stop once a run ends or is
        ' aborting. The direct call in Finally then leaves the timer stopped.
        _SpeedCalcTime.Stop()
        If State = RunningState.Running Then _SpeedCalcTime.Start()
    End Sub

    ''' <summary>
    ''' The single place that raises PropertyChanged for the property setters. CurrentBlock raises
    ''' the same event inline instead.
    ''' </summary>
    Private Sub OnPropertyChanged(ByVal PropertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(PropertyName))
    End Sub
End Class
