<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class CheckPLCConnection
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CheckPLCConnection))
        Me.PictureBoxLoading = New System.Windows.Forms.PictureBox()
        Me.BackgroundWorker = New System.ComponentModel.BackgroundWorker()
        Me.ButtonOK = New System.Windows.Forms.Button()
        Me.ButtonAbort = New System.Windows.Forms.Button()
        Me.PictureBoxOK = New System.Windows.Forms.PictureBox()
        Me.PictureBoxFailure = New System.Windows.Forms.PictureBox()
        Me.TextBoxMessage = New System.Windows.Forms.TextBox()
        Me.ButtonDetail = New System.Windows.Forms.Button()
        Me.MessageLoading = New SeldaRio.Localization.LocalizedText()
        Me.MessageError = New SeldaRio.Localization.LocalizedText()
        Me.MessageOK = New SeldaRio.Localization.LocalizedText()
        CType(Me.PictureBoxLoading, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBoxOK, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBoxFailure, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PictureBoxLoading
        '
        resources.ApplyResources(Me.PictureBoxLoading, "PictureBoxLoading")
        Me.PictureBoxLoading.Name = "PictureBoxLoading"
        Me.PictureBoxLoading.TabStop = False
        '
        'BackgroundWorker
        '
        Me.BackgroundWorker.WorkerSupportsCancellation = True
        '
        'ButtonOK
        '
        resources.ApplyResources(Me.ButtonOK, "ButtonOK")
        Me.ButtonOK.Name = "ButtonOK"
        Me.ButtonOK.UseVisualStyleBackColor = True
        '
        'ButtonAbort
        '
        resources.ApplyResources(Me.ButtonAbort, "ButtonAbort")
        Me.ButtonAbort.Name = "ButtonAbort"
        Me.ButtonAbort.UseVisualStyleBackColor = True
        '
        'PictureBoxOK
        '
        resources.ApplyResources(Me.PictureBoxOK, "PictureBoxOK")
        Me.PictureBoxOK.Name = "PictureBoxOK"
        Me.PictureBoxOK.TabStop = False
        '
        'PictureBoxFailure
        '
        resources.ApplyResources(Me.PictureBoxFailure, "PictureBoxFailure")
        Me.PictureBoxFailure.Name = "PictureBoxFailure"
        Me.PictureBoxFailure.TabStop = False
        '
        'TextBoxMessage
        '
        Me.TextBoxMessage.BackColor = System.Drawing.SystemColors.Menu
        Me.TextBoxMessage.BorderStyle = System.Windows.Forms.BorderStyle.None
        resources.ApplyResources(Me.TextBoxMessage, "TextBoxMessage")
        Me.TextBoxMessage.Name = "TextBoxMessage"
        '
        'ButtonDetail
        '
        resources.ApplyResources(Me.ButtonDetail, "ButtonDetail")
        Me.ButtonDetail.Name = "ButtonDetail"
        Me.ButtonDetail.UseVisualStyleBackColor = True
        '
        'MessageLoading
        '
        resources.ApplyResources(Me.MessageLoading, "MessageLoading")
        '
        'MessageError
        '
        resources.ApplyResources(Me.MessageError, "MessageError")
        '
        'MessageOK
        '
        resources.ApplyResources(Me.MessageOK, "MessageOK")
        '
        'CheckPLCConnection
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ControlBox = False
        Me.Controls.Add(Me.ButtonDetail)
        Me.Controls.Add(Me.TextBoxMessage)
        Me.Controls.Add(Me.PictureBoxFailure)
        Me.Controls.Add(Me.PictureBoxOK)
        Me.Controls.Add(Me.ButtonAbort)
        Me.Controls.Add(Me.ButtonOK)
        Me.Controls.Add(Me.PictureBoxLoading)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "CheckPLCConnection"
        CType(Me.PictureBoxLoading, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBoxOK, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBoxFailure, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents PictureBoxLoading As PictureBox
    Friend WithEvents BackgroundWorker As System.ComponentModel.BackgroundWorker
    Friend WithEvents ButtonOK As Button
    Friend WithEvents ButtonAbort As Button
    Friend WithEvents PictureBoxOK As PictureBox
    Friend WithEvents PictureBoxFailure As PictureBox
    Friend WithEvents TextBoxMessage As TextBox
    Friend WithEvents ButtonDetail As Button
    Friend WithEvents MessageLoading As SeldaRio.Localization.LocalizedText
    Friend WithEvents MessageError As SeldaRio.Localization.LocalizedText
    Friend WithEvents MessageOK As SeldaRio.Localization.LocalizedText
End Class
