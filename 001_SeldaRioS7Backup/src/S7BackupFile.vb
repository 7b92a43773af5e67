' Reads and writes an S7 backup, meaning a PLC connection configuration plus a set of backup
' blocks, as an XML document, and tracks whether it has unsaved changes. Loading parses the XML
' first, upgrades older layouts in place by their stored FileVersion, then deserializes and
' rescales oversized timeouts; any failure goes through Repair, which rethrows. Saving serializes
' the whole object with the same ignored properties. The dirty state combines a local flag with
' the flag of BackupData and is cleared after every successful load or save.
Imports SeldaRio.Logging
Imports SeldaRio.XML
Imports DotNetSiemensPLCToolBoxLibrary.Communication

Public Class S7BackupFile
    ''' <summary>
    ''' The current format version; CheckUpgrade compares it with the FileVersion stored in each
    ''' file.
    ''' </summary>
    Private Shared Version As New Version("4.0.0.0")
    Private Shared XmlRoot As String = "S7Backup"
    Private Shared log As New Logger("S7BackupFile")

    ''' <summary>
    ''' Starts at the current version, so every saved file records the format it was written in, and
    ''' CheckUpgrade reads this value back on load.
    ''' </summary>
    Public Property FileVersion As String = Version.ToString
    Public Shared ReadOnly Property DefaultFileExtenstion As String = "s7bak"

    Private _BackupData As New S7BackupSet

    Public Property BackupData As S7BackupSet
        Get
            Return _BackupData
        End Get
        Set(value As S7BackupSet)
            _BackupData = value
            ' Replacing the whole set counts as a change even if the new set reports itself as
            ' clean.
            _isDirty = True
        End Set
    End Property

    Public Property FileName As String

    Private _PLCConnection As New PLCConnectionConfiguration With {.ConnectionName = "PLCxx"}

    Public Property PLCConnection As PLCConnectionConfiguration
        Get
            Return _PLCConnection
        End Get
        Set(value As PLCConnectionConfiguration)
            If value Is Nothing Then Throw New ArgumentNullException("PLCConnection")
            ' Moving the handler from the old configuration to the new one means later edits to a
            ' discarded configuration no longer mark this file as dirty.
            RemoveHandler _PLCConnection.PropertyChanged, AddressOf PLCConfigChanged
            _PLCConnection = value
            AddHandler _PLCConnection.PropertyChanged, AddressOf PLCConfigChanged
            _isDirty = True
        End Set
    End Property

    Private _isDirty As Boolean
    Public ReadOnly Property isDirty As Boolean
        Get
            ' Uses a non-short-circuit Or, so the file is dirty if either the local flag or the
            ' backup set's own flag is set.
            Return BackupData.IsDirty Or _isDirty
        End Get
    End Property

    Sub New()
        ' The constructor hooks only the initial configuration; the PLCConnection setter hooks any
        ' later one.
        AddHandler _PLCConnection.PropertyChanged, AddressOf PLCConfigChanged
        ResetIsDirty()
    End Sub
#Region "Load/Save"


    Public Shared Function LoadNew(ByVal fileName As String) As S7BackupFile
        Dim serializer As New GenericXMLDocumentSerializer(Of S7BackupFile)
        ' The ignore list must stay the same as the one in Save, otherwise properties written on
        ' save could be missing or unexpected on load.
        serializer.PropertiesToIgnore.Add(New XMLDocumentSerializer.PropertyToIgnore(GetType(DotNetSiemensPLCToolBoxLibrary.DataTypes.Blocks.Step7V5.S7DataBlock), "Structure"))
        serializer.PropertiesToIgnore.Add(New XMLDocumentSerializer.PropertyToIgnore(GetType(DotNetSiemensPLCToolBoxLibrary.DataTypes.Blocks.Step7V5.S7DataBlock), "StructureFromMC7"))
        serializer.PropertiesToIgnore.Add(New XMLDocumentSerializer.PropertyToIgnore(GetType(DotNetSiemensPLCToolBoxLibrary.DataTypes.Blocks.Step7V5.S7DataBlock), "StructureFromString"))

        serializer.PropertiesToIgnore.Add(New XMLDocumentSerializer.PropertyToIgnore(GetType(DotNetSiemensPLCToolBoxLibrary.DataTypes.Blocks.Step7V5.S7FunctionBlock), "Parameter"))


        log.Info("Loading file '{0}'", fileName)

        Dim xmldoc As New System.Xml.XmlDocument
        ' Loading sits outside the Try, so a missing file or malformed XML throws straight to the
        ' caller without going through Repair.
        xmldoc.Load(fileName)
        Dim file As S7BackupFile = Nothing
        Try
            ' The upgrade has to run on the raw XML before deserializing, because older layouts
            ' name block types the serializer would not map the same way.
            CheckUpgrade(xmldoc, fileName)
            file = serializer.Deserialize(xmldoc, XmlRoot)
            FixUpTimeoutValues(file)
        Catch ex As Exception
            log.Error(String.Format("Deserializing of file '{0}' failed", fileName), ex)
            ' Repair never returns a file; it rethrows the original exception, so the lines after
            ' the Try run only when deserializing succeeded.
            file = Repair(xmldoc, serializer, fileName, ex)
        End Try
        file.FileName = fileName
        ' Clears the dirty state that deserializing through the property setters may have set.
        file.ResetIsDirty()
        GC.Collect()
        Return file
    End Function

    Public Sub Load(ByVal fileName As String)
        Me.FileName = fileName
        Load()
    End Sub

    Public Sub Load()
        ' FileName has to be set before this call, because it names the file to read; the loaded
        ' object's properties are copied onto this instance so existing references to it stay
        ' valid.
        Tools.ObjectTools.CopyPropertiesTo(Of S7BackupFile, S7BackupFile)(LoadNew(FileName), Me)
        ' Reset again because the copied values may have gone through setters that raise the dirty
        ' flag.
        ResetIsDirty()
    End Sub


    Public Sub Save(ByVal filename As String)
        Dim serializer As New GenericXMLDocumentSerializer(Of S7BackupFile)
        serializer.PropertiesToIgnore.Add(New XMLDocumentSerializer.PropertyToIgnore(GetType(DotNetSiemensPLCToolBoxLibrary.DataTypes.Blocks.Step7V5.S7DataBlock), "Structure"))
        serializer.PropertiesToIgnore.Add(New XMLDocumentSerializer.PropertyToIgnore(GetType(DotNetSiemensPLCToolBoxLibrary.DataTypes.Blocks.Step7V5.S7DataBlock), "StructureFromMC7"))
        serializer.PropertiesToIgnore.Add(New XMLDocumentSerializer.PropertyToIgnore(GetType(DotNetSiemensPLCToolBoxLibrary.DataTypes.Blocks.Step7V5.S7DataBlock), "StructureFromString"))
        serializer.PropertiesToIgnore.Add(New XMLDocumentSerializer.PropertyToIgnore(GetType(DotNetSiemensPLCToolBoxLibrary.DataTypes.Blocks.Step7V5.S7FunctionBlock), "Parameter"))

        Dim File As New IO.FileInfo(filename)
        ' Creates a missing target folder so a first save to a new path does not fail.
        If Not File.Directory.Exists Then File.Directory.Create()
        ' The last argument False overwrites any existing file rather than appending to it.
        Microsoft.VisualBasic.FileIO.FileSystem.WriteAllText(filename, serializer.Serialize(Me, XmlRoot), False)
        ' This is only reached after a successful write. If the write throws, the
        ' unsaved-changes state and the old file name are kept.
        Me.FileName = filename
        ResetIsDirty()
        GC.Collect()
    End Sub

    Public Sub Save()
        Save(FileName)
    End Sub

#End Region

#Region "Helper"

    Public Sub PLCConfigChanged(sender As Object, e As EventArgs)
        _isDirty = True
    End Sub

    Private Sub ResetIsDirty()
        _isDirty = False
        BackupData.ResetIsDirty()
    End Sub

    Private Shared Sub CheckUpgrade(ByVal Xmldoc As System.Xml.XmlDocument, filename As String)
        Dim versionXPath As String = String.Format("/Complex[@name='{0}']/Properties/Simple[@name='FileVersion']/@value", XmlRoot)
        ' If the FileVersion attribute is missing, SelectSingleNode returns Nothing and this
        ' throws inside LoadNew's Try, so it ends up in Repair and is rethrown.
        Dim FileVersion As New Version(Xmldoc.SelectSingleNode(versionXPath).Value)
        If Version > FileVersion Then
            Upgrade(Xmldoc, FileVersion, filename)
            Xmldoc.SelectSingleNode(versionXPath).Value = Version.ToString
        End If
        ' A newer file only logs a warning, and deserializing is still attempted.
        If Version < FileVersion Then
            log.Warning(String.Format("File version was newer than expected File version was {0}, expected version was {1}", FileVersion, Version))
        End If
    End Sub


    Private Shared Sub Upgrade(ByVal Xmldoc As System.Xml.XmlDocument, FileVersion As Version, filename As String)
        log.Info(String.Format("try to Upgrade file from file version {0} to {1}", FileVersion, Version))
        UpgradeV3_0_0_0(Xmldoc, FileVersion, filename)

        log.Info("File Upgraded")
    End Sub

    Private Shared Sub UpgradeV3_0_0_0(ByVal Xmldoc As System.Xml.XmlDocument, FileVersion As Version, filename As String)
        If FileVersion < New Version("4.0.0.0") Then
            log.Debug("The DataBlock handling was restructured and now only code Blocks exist")
            Dim xpath As String
            xpath = String.Format("/Complex[@name='{0}']/Properties/Complex[@name='BackupData']/Properties/Collection[@name='Blocks']/Items/Complex", XmlRoot)
            ' The first pass deletes blocks stored under the old data block type.
            For Each BlockNode As System.Xml.XmlNode In Xmldoc.SelectNodes(xpath)
                Dim TypeAttribute As System.Xml.XmlNode = BlockNode.Attributes.GetNamedItem("type")
                If TypeAttribute.Value.StartsWith("SeldaRio.S7Backup.S7DataBlockData") Then
                    BlockNode.RemoveAll()
                    BlockNode.ParentNode.RemoveChild(BlockNode)
                End If
            Next

            ' The second pass retypes code blocks whose BlockType is DB as data blocks. It must
            ' run after the first pass, or the first pass would delete the nodes it had just
            ' renamed.
            xpath = String.Format("/Complex[@name='{0}']/Properties/Complex[@name='BackupData']/Properties/Collection[@name='Blocks']/Items/Complex[Properties/Simple[@name='BlockType' and @value='DB']]", XmlRoot)
            For Each BlockNode As System.Xml.XmlNode In Xmldoc.SelectNodes(xpath)
                Dim TypeAttribute As System.Xml.XmlNode = BlockNode.Attributes.GetNamedItem("type")
                If TypeAttribute.Value.StartsWith("SeldaRio.S7Backup.S7CodeBlockData") Then
                    TypeAttribute.Value = TypeAttribute.Value.Replace("S7CodeBlockData", "S7DataBlockData")
                End If
            Next
        End If

        log.Debug("File Upgraded to version 4.0.0.0")
    End Sub

    Private Shared Function Repair(ByVal Xmldoc As System.Xml.XmlDocument, serializer As GenericXMLDocumentSerializer(Of S7BackupFile), filename As String, err As Exception) As S7BackupFile
        Try
            log.Info("try to Repair file")
            log.Debug("the error was {0}", err.ToString)
            Throw New NotImplementedException("there is no file reapair logic implemented at this point", err)
        Catch ex As NotImplementedException
            log.Error("Failed to Repair file")
            log.Debug(ex)
            Throw err
        Catch ex As Exception
            log.Error("Failed to Repair file")
            log.Debug(ex)
            Throw
        End Try

    End Function

    Private Shared Sub FixUpTimeoutValues(ByVal file As S7BackupFile)

        If file Is Nothing Then
            Return
        End If

        ' A timeout over one day is rescaled. For example, a Timeout of 2000 days gives 2000 /
        ' 1000 = 2, so the result is 2 ms.
        If file.PLCConnection.Timeout > TimeSpan.FromDays(1) Then
            file.PLCConnection.Timeout = TimeSpan.FromMilliseconds(file.PLCConnection.Timeout.TotalDays / 1000)
        End If

        If file.PLCConnection.TimeoutIPConnect > TimeSpan.FromDays(1) Then
            ' Here the day count is used directly as milliseconds. For example, 5000 days becomes
            ' 5000 ms.
            file.PLCConnection.TimeoutIPConnect = TimeSpan.FromMilliseconds(file.PLCConnection.TimeoutIPConnect.TotalDays)
        End If

    End Sub

#End Region
End Class
