<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgOptions
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblLogFolder = New System.Windows.Forms.Label()
        Me.txtLogFolder = New System.Windows.Forms.TextBox()
        Me.btnBrowse = New System.Windows.Forms.Button()
        Me.chkClearLogFile = New System.Windows.Forms.CheckBox()
        Me.lblDebugLevel = New System.Windows.Forms.Label()
        Me.cmbDebugLevel = New System.Windows.Forms.ComboBox()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lblLogFolder
        '
        Me.lblLogFolder.AutoSize = True
        Me.lblLogFolder.Location = New System.Drawing.Point(12, 15)
        Me.lblLogFolder.Name = "lblLogFolder"
        Me.lblLogFolder.TabIndex = 0
        Me.lblLogFolder.Text = "Log folder:"
        '
        'txtLogFolder
        '
        Me.txtLogFolder.Location = New System.Drawing.Point(90, 12)
        Me.txtLogFolder.Name = "txtLogFolder"
        Me.txtLogFolder.Size = New System.Drawing.Size(300, 20)
        Me.txtLogFolder.TabIndex = 1
        '
        'btnBrowse
        '
        Me.btnBrowse.Location = New System.Drawing.Point(396, 10)
        Me.btnBrowse.Name = "btnBrowse"
        Me.btnBrowse.Size = New System.Drawing.Size(75, 23)
        Me.btnBrowse.TabIndex = 2
        Me.btnBrowse.Text = "Browse..."
        Me.btnBrowse.UseVisualStyleBackColor = True
        '
        'chkClearLogFile
        '
        Me.chkClearLogFile.AutoSize = True
        Me.chkClearLogFile.Location = New System.Drawing.Point(90, 42)
        Me.chkClearLogFile.Name = "chkClearLogFile"
        Me.chkClearLogFile.TabIndex = 3
        Me.chkClearLogFile.Text = "Clear the log file at the start of each command"
        Me.chkClearLogFile.UseVisualStyleBackColor = True
        '
        'lblDebugLevel
        '
        Me.lblDebugLevel.AutoSize = True
        Me.lblDebugLevel.Location = New System.Drawing.Point(12, 72)
        Me.lblDebugLevel.Name = "lblDebugLevel"
        Me.lblDebugLevel.TabIndex = 4
        Me.lblDebugLevel.Text = "Debug level:"
        '
        'cmbDebugLevel
        '
        Me.cmbDebugLevel.Location = New System.Drawing.Point(90, 69)
        Me.cmbDebugLevel.Name = "cmbDebugLevel"
        Me.cmbDebugLevel.Size = New System.Drawing.Size(60, 21)
        Me.cmbDebugLevel.TabIndex = 5
        Me.cmbDebugLevel.Items.AddRange(New Object() {"", "0", "1", "2", "3", "4", "5"})
        '
        'OK_Button
        '
        Me.OK_Button.Location = New System.Drawing.Point(315, 105)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(75, 23)
        Me.OK_Button.TabIndex = 6
        Me.OK_Button.Text = "OK"
        Me.OK_Button.UseVisualStyleBackColor = True
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Location = New System.Drawing.Point(396, 105)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(75, 23)
        Me.Cancel_Button.TabIndex = 7
        Me.Cancel_Button.Text = "Cancel"
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.UseVisualStyleBackColor = True
        '
        'dlgOptions
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AcceptButton = Me.OK_Button
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(484, 140)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Options"
        Me.Controls.Add(Me.Cancel_Button)
        Me.Controls.Add(Me.OK_Button)
        Me.Controls.Add(Me.cmbDebugLevel)
        Me.Controls.Add(Me.lblDebugLevel)
        Me.Controls.Add(Me.chkClearLogFile)
        Me.Controls.Add(Me.btnBrowse)
        Me.Controls.Add(Me.txtLogFolder)
        Me.Controls.Add(Me.lblLogFolder)
        Me.Name = "dlgOptions"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents lblLogFolder As System.Windows.Forms.Label
    Friend WithEvents txtLogFolder As System.Windows.Forms.TextBox
    Friend WithEvents btnBrowse As System.Windows.Forms.Button
    Friend WithEvents chkClearLogFile As System.Windows.Forms.CheckBox
    Friend WithEvents lblDebugLevel As System.Windows.Forms.Label
    Friend WithEvents cmbDebugLevel As System.Windows.Forms.ComboBox
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents dlgLogFolderBrowser As New System.Windows.Forms.FolderBrowserDialog
End Class
