' Holds the backup file being shown and passes its PLC connection to the connection editor.
' Assigning Nothing disables the control and clears the editor.
Imports SeldaRio.S7Backup

Public Class TaskSettingsControl
    Private _S7BackupFile As S7BackupFile

    Public Property S7BackupFile As S7BackupFile
        Get
            Return _S7BackupFile
        End Get
        Set(value As S7BackupFile)
            ' Every assignment rebinds, even with the same file, which lets TaskControl refresh
            ' the view after a dialog.
            _S7BackupFile = value
            Attach()
        End Set
    End Property

    Private Sub Attach()
        Enabled = _S7BackupFile IsNot Nothing

        If (_S7BackupFile Is Nothing) Then
            PlcConnectionSettings1.SelectedSettings = Nothing
        Else
            PlcConnectionSettings1.SelectedSettings = _S7BackupFile.PLCConnection
        End If

    End Sub

End Class
