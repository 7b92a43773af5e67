' Pairs one backup file with a backup processor built on it, and builds a new processor whenever
' the file is replaced or its connection changes. Transfers run on the thread pool while a modal
' progress dialog keeps the UI waiting. Stop, start, compress and status requests go through the
' processor's PLC connection; the first three log their outcome. Loading and saving act on the
' file itself.
Imports DotNetSiemensPLCToolBoxLibrary.Communication
Imports DotNetSiemensPLCToolBoxLibrary.DataTypes
Imports SeldaRio.S7Backup

Public Class TaskVM
    Private log As New SeldaRio.Logging.Logger("PLC Online")

    Public ReadOnly Property [BackupFile] As S7BackupFile
    Public ReadOnly Property S7BackupEngine As S7BackupProcessor

    ''' <summary>
    ''' Setting a connection builds a new processor on the same file, so settings assigned earlier
    ''' through BackupProcessorSettings stay with the discarded processor.
    ''' </summary>
    Public Property S7ConnectionSettings As PLCConnectionConfiguration
        Get
            Return BackupFile.PLCConnection
        End Get
        Set(ByVal value As PLCConnectionConfiguration)
            BackupFile.PLCConnection = value
            ReInitialize()
        End Set
    End Property
    ''' <summary>
    ''' Reads and writes the settings of whichever processor is current at the time of the call.
    ''' </summary>
    Public Property BackupProcessorSettings As S7BackupProcessorSettings
        Get
            Return _S7BackupEngine.Settings
        End Get
        Set(ByVal value As S7BackupProcessorSettings)
            _S7BackupEngine.Settings = value
        End Set
    End Property

    ''' <summary>
    ''' Online blocks come from the processor's PLC side; offline blocks come from the data held in
    ''' the backup file.
    ''' </summary>
    Public Function GetOnlineBlocks() As IEnumerable(Of S7Data)
        Return S7BackupEngine.GetOnlineBlockList
    End Function
    Public Function GetOfflineBlocks() As IEnumerable(Of S7Data)
        Return BackupFile.BackupData.Blocks
    End Function


    Public Sub New()
        Me.New(New S7BackupFile)
    End Sub
    ''' <summary>
    ''' The processor is built on the very file instance given here, so both work on the same backup
    ''' data.
    ''' </summary>
    Public Sub New(ByVal backupFile As S7BackupFile)
        Me._BackupFile = backupFile
        Me._S7BackupEngine = New S7BackupProcessor(backupFile)
    End Sub
    Public Sub ReInitialize()
        Me._S7BackupEngine = New S7BackupProcessor(Me.BackupFile)
    End Sub


    Public Sub DoUploadAll()
        ' The dialog watches the processor before the work is queued, and ShowDialog blocks the UI
        ' until it closes at the end of the run.
        Dim d = New TaskStateDialog(_S7BackupEngine)
        ' The upload runs on a pool thread so the UI thread is free to run the dialog's message
        ' loop.
        System.Threading.ThreadPool.QueueUserWorkItem(Sub(state) _S7BackupEngine.UploadAll())
        d.ShowDialog(Me.FindForm)
    End Sub
    Public Sub DoDownloadAll()
        Dim d = New TaskStateDialog(_S7BackupEngine)
        System.Threading.ThreadPool.QueueUserWorkItem(Sub(state) _S7BackupEngine.DownloadAll())
        d.ShowDialog(Me.FindForm)
    End Sub

    ''' <summary>
    ''' The given blocks are enumerated on the worker thread, not here.
    ''' </summary>
    Public Sub DoUpload(ByVal blocks As IEnumerable(Of S7Data))
        Dim d = New TaskStateDialog(_S7BackupEngine)
        System.Threading.ThreadPool.QueueUserWorkItem(Sub(state) _S7BackupEngine.Upload(blocks))
        d.ShowDialog(Me.FindForm)
    End Sub
    Public Sub DoDownload(ByVal blocks As IEnumerable(Of S7Data))
        Dim d = New TaskStateDialog(_S7BackupEngine)
        System.Threading.ThreadPool.QueueUserWorkItem(Sub(state) _S7BackupEngine.Download(blocks))
        d.ShowDialog(Me.FindForm)
    End Sub
    ''' <summary>
    ''' Stops only the current processor; nothing happens when none exists.
    ''' </summary>
    Public Sub AbortTask()
        If _S7BackupEngine IsNot Nothing Then _S7BackupEngine.Abort()
    End Sub

    Public Sub StopPlc()
        ' Failures are logged and passed on, so the caller can show them.
        Try
            Me.log.Info("Stopping PLC")
            Me.S7BackupEngine.PLCConnection.PLCStop()
            Me.log.Info("PLC stopped")
        Catch ex As Exception
            Me.log.Error(ex)
            Throw
        End Try
    End Sub
    Public Sub StartPlc()
        Try
            Me.log.Info("Starting PLC")
            Me.S7BackupEngine.PLCConnection.PLCStart()
            Me.log.Info("PLC started")
        Catch ex As Exception
            Me.log.Error(ex)
            Throw
        End Try
    End Sub
    Public Sub CompressMemPlc()
        Try
            Me.log.Info("Compressing Memory of PLC")
            Me.S7BackupEngine.PLCConnection.PLCCompressMemory()
            Me.log.Info("Memory of PLC Compressed")
        Catch ex As Exception
            Me.log.Error(ex)
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' As with the commands above, errors here reach the caller.
    ''' </summary>
    Public Function GetCpuStatus() As PLCState
        Return Me.S7BackupEngine.PLCConnection.PLCGetState
    End Function

    Public Function isActive() As Boolean
        ' No processor, or Idle, Completed or Aborted, means idle; every other state counts as
        ' running.
        If Me._S7BackupEngine Is Nothing Then Return False
        If _S7BackupEngine.State = S7BackupProcessor.RunningState.Idle Or _S7BackupEngine.State = S7BackupProcessor.RunningState.Completed Or _S7BackupEngine.State = S7BackupProcessor.RunningState.Aborted Then Return False
        Return True
    End Function
    Public Function isDirty() As Boolean
        Return BackupFile.isDirty
    End Function
    Public Sub Load(ByVal filename As String)
        ' Loading replaces both the file and its processor, so processor settings set earlier are
        ' not carried over.
        _BackupFile = S7BackupFile.LoadNew(filename)
        _S7BackupEngine = New S7BackupProcessor(BackupFile)
    End Sub
    Public Sub ReLoad()
        ' Reads the file again from its stored path into a new object, so unsaved changes in
        ' memory are dropped.
        _BackupFile = S7BackupFile.LoadNew(_BackupFile.FileName)
        _S7BackupEngine = New S7BackupProcessor(BackupFile)
    End Sub
    Public Sub Save(ByVal filename As String)
        _BackupFile.Save(filename)
    End Sub
    Public Sub [Save]()
        ' An empty file name means the backup has never been saved, so the user picks a path; if
        ' the dialog is cancelled nothing is written.
        If _BackupFile.FileName = "" Then
            Dim sdlg As New SaveFileDialog
            sdlg.Filter = "S7 Backup|*.s7bak"
            If sdlg.ShowDialog(Me.FindForm) = DialogResult.OK Then _BackupFile.Save(sdlg.FileName)
        Else
            'No Need to manually define Filename
            _BackupFile.Save()
        End If
    End Sub
    ''' <summary>
    ''' The first open form serves as owner for dialogs; this fails if no form is open.
    ''' </summary>
    Private Function FindForm() As System.Windows.Forms.Form
        Return System.Windows.Forms.Application.OpenForms.Item(0)
    End Function

End Class
