Imports DotNetSiemensPLCToolBoxLibrary.Communication
Imports DotNetSiemensPLCToolBoxLibrary.DataTypes
Imports DotNetSiemensPLCToolBoxLibrary.DataTypes.Blocks.Step7V5
Imports DotNetSiemensPLCToolBoxLibrary.PLCs.S7_xxx.MC7

''' <summary>
''' Base of everything a backup holds. Two items are equal when they are of the same kind and
''' number, so a block is listed only once in a backup.
''' </summary>
Public MustInherit Class S7Data
    Public Property BackupDate As Date

    ''' <summary>
    ''' The uploaded bytes as Base64 text.
    ''' </summary>
    Public Property Data As String = ""

    Public ReadOnly Property Length As Integer
        Get
            Return Convert.FromBase64String(Data).Length
        End Get
    End Property

    Public MustOverride ReadOnly Property ShortName As String
    Public MustOverride ReadOnly Property LongName As String

    ''' <summary>
    ''' The number that tells items of one kind apart.
    ''' </summary>
    Protected MustOverride ReadOnly Property Number As Integer

    Protected MustOverride Function Read(ByVal connection As PLCConnection) As Byte()
    Protected MustOverride Sub Write(ByVal connection As PLCConnection, ByVal settings As S7BackupProcessorSettings, ByVal bytes As Byte())

    Public Sub Upload(ByVal connection As PLCConnection, ByVal settings As S7BackupProcessorSettings)
        Data = Convert.ToBase64String(Read(connection))
        BackupDate = Now
    End Sub

    Public Sub Download(ByVal connection As PLCConnection, ByVal settings As S7BackupProcessorSettings)
        Write(connection, settings, Convert.FromBase64String(Data))
    End Sub

    Public Overrides Function Equals(obj As Object) As Boolean
        Return obj IsNot Nothing AndAlso obj.GetType Is Me.GetType AndAlso DirectCast(obj, S7Data).Number = Number
    End Function

    Public Overrides Function GetHashCode() As Integer
        Return Me.GetType.GetHashCode Xor Number
    End Function

    Public Overrides Function ToString() As String
        Return ShortName
    End Function
End Class

''' <summary>
''' A block (OB, FC, FB, DB, SDB...) as the PLC stores it.
''' </summary>
Public Class S7CodeBlockData
    Inherits S7Data

    Public Property BlockType As PLCBlockType
    Public Property BlockNumber As Integer

    Public Sub New()
    End Sub

    Public Sub New(ByVal number As Integer, ByVal type As PLCBlockType)
        BlockNumber = number
        BlockType = type
    End Sub

    Public Overrides ReadOnly Property ShortName As String
        Get
            Return New PLCBlockName(BlockType, BlockNumber).ToString
        End Get
    End Property

    Public Overrides ReadOnly Property LongName As String
        Get
            Select Case BlockType
                Case PLCBlockType.OB : Return "Organization block"
                Case PLCBlockType.FC : Return "Function"
                Case PLCBlockType.FB : Return "Function block"
                Case PLCBlockType.DB : Return "Data block"
                Case PLCBlockType.SDB : Return "System data block"
                Case Else : Return BlockType.ToString
            End Select
        End Get
    End Property

    Protected Overrides ReadOnly Property Number As Integer
        Get
            Return BlockType * 100000 + BlockNumber
        End Get
    End Property

    Protected Overrides Function Read(connection As PLCConnection) As Byte()
        Return connection.PLCReadBlock(BlockType, BlockNumber)
    End Function

    Protected Overrides Sub Write(connection As PLCConnection, settings As S7BackupProcessorSettings, bytes() As Byte)
        connection.PLCWriteBlock(bytes)
    End Sub
End Class

''' <summary>
''' The current data of a data block. It holds the whole block, so it can be viewed with its
''' structure; a download may write only the current values into the block on the PLC.
''' </summary>
Public Class S7DataBlockData
    Inherits S7CodeBlockData

    Public Sub New()
        BlockType = PLCBlockType.DB
    End Sub

    Public Sub New(ByVal number As Integer)
        MyBase.New(number, PLCBlockType.DB)
    End Sub

    Public Overrides ReadOnly Property LongName As String
        Get
            Return "Data block current data"
        End Get
    End Property

    Protected Overrides Sub Write(connection As PLCConnection, settings As S7BackupProcessorSettings, bytes() As Byte)
        If settings.DownloadOnlyCurrentDataForDatablocks Then
            Dim block As S7DataBlock = MC7Converter.GetAWLBlock(bytes, 0)
            connection.PLCWriteDataBlockBytes(BlockNumber, 0, block.CurrentData)
        Else
            MyBase.Write(connection, settings, bytes)
        End If
    End Sub
End Class

''' <summary>
''' The hardware configuration: one system data block, or all of them (SdbNumber -1) one after
''' the other.
''' </summary>
Public Class S7HWBlockData
    Inherits S7Data

    Public Property SdbNumber As Integer = -1

    Public Sub New()
    End Sub

    Public Sub New(ByVal sdbNumber As Integer)
        Me.SdbNumber = sdbNumber
    End Sub

    Public Overrides ReadOnly Property ShortName As String
        Get
            Return If(SdbNumber < 0, "HW", "SDB" & SdbNumber)
        End Get
    End Property

    Public Overrides ReadOnly Property LongName As String
        Get
            Return "Hardware configuration"
        End Get
    End Property

    Protected Overrides ReadOnly Property Number As Integer
        Get
            Return SdbNumber
        End Get
    End Property

    Protected Overrides Function Read(connection As PLCConnection) As Byte()
        If SdbNumber >= 0 Then Return connection.PLCReadBlock(PLCBlockType.SDB, SdbNumber)
        Dim bytes As New List(Of Byte)
        For Each block In connection.PLCListBlocks2().Where(Function(b) b.BlockType = PLCBlockType.SDB)
            bytes.AddRange(connection.PLCReadBlock(PLCBlockType.SDB, block.BlockNumber))
        Next
        Return bytes.ToArray
    End Function

    Protected Overrides Sub Write(connection As PLCConnection, settings As S7BackupProcessorSettings, bytes() As Byte)
        ' Each block's header gives its body length in bytes 4 and 5, after 6 header bytes.
        Dim pos As Integer = 0
        While pos < bytes.Length
            Dim size As Integer = 6 + bytes(pos + 4) * 256 + bytes(pos + 5)
            connection.PLCWriteBlock(bytes.Skip(pos).Take(size).ToArray)
            pos += size
        End While
    End Sub
End Class

''' <summary>
''' Marker bytes (flag memory M) from Start on.
''' </summary>
Public Class S7MarkerData
    Inherits S7Data

    Public Property Start As Integer
    Public Property Count As Integer = 255

    Public Sub New()
    End Sub

    Public Sub New(ByVal start As Integer, ByVal count As Integer)
        Me.Start = start
        Me.Count = count
    End Sub

    Public Overrides ReadOnly Property ShortName As String
        Get
            Return String.Format("MB{0}-MB{1}", Start, Start + Count - 1)
        End Get
    End Property

    Public Overrides ReadOnly Property LongName As String
        Get
            Return "Markers"
        End Get
    End Property

    Protected Overrides ReadOnly Property Number As Integer
        Get
            Return Start
        End Get
    End Property

    Protected Overrides Function Read(connection As PLCConnection) As Byte()
        Return connection.PLCReadMarkers(Start, Count)
    End Function

    Protected Overrides Sub Write(connection As PLCConnection, settings As S7BackupProcessorSettings, bytes() As Byte)
        connection.PLCWriteMarkers(Start, bytes)
    End Sub
End Class
