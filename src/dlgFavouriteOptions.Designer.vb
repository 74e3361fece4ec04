<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgFavouriteOptions
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgFavouriteOptions))
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel()
        Me.dlgLogFolderBrowser = New System.Windows.Forms.FolderBrowserDialog()
        Me.chkEnableQuickInsertInEditor = New System.Windows.Forms.CheckBox()
        Me.chkShowFoldersInEditorContextMenu = New System.Windows.Forms.CheckBox()
        Me.chkNumberItemsInContextMenu = New System.Windows.Forms.CheckBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtFavJSFONFIleName = New System.Windows.Forms.TextBox()
        Me.btnSelectStorageFile = New System.Windows.Forms.Button()
        Me.dlgFavJSONFile = New System.Windows.Forms.OpenFileDialog()
        Me.lblDefaultLocation = New System.Windows.Forms.Label()
        Me.chkFavPanelEnabled = New System.Windows.Forms.CheckBox()
        Me.LinkLabel2 = New System.Windows.Forms.LinkLabel()
        Me.chkShowFavPanel = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.Location = New System.Drawing.Point(472, 217)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 23)
        Me.OK_Button.TabIndex = 4
        Me.OK_Button.Text = "OK"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(545, 217)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(67, 23)
        Me.Cancel_Button.TabIndex = 5
        Me.Cancel_Button.Text = "Cancel"
        '
        'LinkLabel1
        '
        Me.LinkLabel1.AutoSize = True
        Me.LinkLabel1.Location = New System.Drawing.Point(12, 222)
        Me.LinkLabel1.Name = "LinkLabel1"
        Me.LinkLabel1.Size = New System.Drawing.Size(29, 13)
        Me.LinkLabel1.TabIndex = 10
        Me.LinkLabel1.TabStop = True
        Me.LinkLabel1.Text = "Help"
        '
        'chkEnableQuickInsertInEditor
        '
        Me.chkEnableQuickInsertInEditor.AutoSize = True
        Me.chkEnableQuickInsertInEditor.Location = New System.Drawing.Point(12, 59)
        Me.chkEnableQuickInsertInEditor.Name = "chkEnableQuickInsertInEditor"
        Me.chkEnableQuickInsertInEditor.Size = New System.Drawing.Size(156, 17)
        Me.chkEnableQuickInsertInEditor.TabIndex = 21
        Me.chkEnableQuickInsertInEditor.Text = "Enable quick insert in editor"
        Me.chkEnableQuickInsertInEditor.UseVisualStyleBackColor = True
        '
        'chkShowFoldersInEditorContextMenu
        '
        Me.chkShowFoldersInEditorContextMenu.AutoSize = True
        Me.chkShowFoldersInEditorContextMenu.Location = New System.Drawing.Point(12, 82)
        Me.chkShowFoldersInEditorContextMenu.Name = "chkShowFoldersInEditorContextMenu"
        Me.chkShowFoldersInEditorContextMenu.Size = New System.Drawing.Size(194, 17)
        Me.chkShowFoldersInEditorContextMenu.TabIndex = 22
        Me.chkShowFoldersInEditorContextMenu.Text = "Show folders in editor context menu"
        Me.chkShowFoldersInEditorContextMenu.UseVisualStyleBackColor = True
        '
        'chkNumberItemsInContextMenu
        '
        Me.chkNumberItemsInContextMenu.AutoSize = True
        Me.chkNumberItemsInContextMenu.Location = New System.Drawing.Point(12, 105)
        Me.chkNumberItemsInContextMenu.Name = "chkNumberItemsInContextMenu"
        Me.chkNumberItemsInContextMenu.Size = New System.Drawing.Size(197, 17)
        Me.chkNumberItemsInContextMenu.TabIndex = 26
        Me.chkNumberItemsInContextMenu.Text = "Number items in editor context menu"
        Me.chkNumberItemsInContextMenu.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(9, 143)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(113, 13)
        Me.Label2.TabIndex = 27
        Me.Label2.Text = "Favourites storage file:"
        '
        'txtFavJSFONFIleName
        '
        Me.txtFavJSFONFIleName.Location = New System.Drawing.Point(128, 140)
        Me.txtFavJSFONFIleName.Name = "txtFavJSFONFIleName"
        Me.txtFavJSFONFIleName.ReadOnly = True
        Me.txtFavJSFONFIleName.Size = New System.Drawing.Size(411, 20)
        Me.txtFavJSFONFIleName.TabIndex = 28
        '
        'btnSelectStorageFile
        '
        Me.btnSelectStorageFile.Location = New System.Drawing.Point(545, 138)
        Me.btnSelectStorageFile.Name = "btnSelectStorageFile"
        Me.btnSelectStorageFile.Size = New System.Drawing.Size(67, 23)
        Me.btnSelectStorageFile.TabIndex = 29
        Me.btnSelectStorageFile.Text = "Browse..."
        Me.btnSelectStorageFile.UseVisualStyleBackColor = True
        '
        'dlgFavJSONFile
        '
        Me.dlgFavJSONFile.DefaultExt = "json"
        Me.dlgFavJSONFile.FileName = "author-it-favourites.json"
        Me.dlgFavJSONFile.Filter = "JSON Files|*.json"
        Me.dlgFavJSONFile.Title = "Select the Favourites storage file"
        '
        'lblDefaultLocation
        '
        Me.lblDefaultLocation.AutoSize = True
        Me.lblDefaultLocation.Location = New System.Drawing.Point(126, 161)
        Me.lblDefaultLocation.Name = "lblDefaultLocation"
        Me.lblDefaultLocation.Size = New System.Drawing.Size(130, 13)
        Me.lblDefaultLocation.TabIndex = 30
        Me.lblDefaultLocation.Text = "This is the default location"
        '
        'chkFavPanelEnabled
        '
        Me.chkFavPanelEnabled.AutoSize = True
        Me.chkFavPanelEnabled.Location = New System.Drawing.Point(12, 12)
        Me.chkFavPanelEnabled.Name = "chkFavPanelEnabled"
        Me.chkFavPanelEnabled.Size = New System.Drawing.Size(315, 17)
        Me.chkFavPanelEnabled.TabIndex = 31
        Me.chkFavPanelEnabled.Text = "Enable the Favourites plug-in (requires you to restart Author-it)"
        Me.chkFavPanelEnabled.UseVisualStyleBackColor = True
        '
        'LinkLabel2
        '
        Me.LinkLabel2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LinkLabel2.AutoSize = True
        Me.LinkLabel2.Location = New System.Drawing.Point(424, 12)
        Me.LinkLabel2.Name = "LinkLabel2"
        Me.LinkLabel2.Size = New System.Drawing.Size(188, 13)
        Me.LinkLabel2.TabIndex = 32
        Me.LinkLabel2.TabStop = True
        Me.LinkLabel2.Text = "Where's the Favourites window gone?"
        '
        'chkShowFavPanel
        '
        Me.chkShowFavPanel.AutoSize = True
        Me.chkShowFavPanel.Location = New System.Drawing.Point(12, 36)
        Me.chkShowFavPanel.Name = "chkShowFavPanel"
        Me.chkShowFavPanel.Size = New System.Drawing.Size(435, 17)
        Me.chkShowFavPanel.TabIndex = 33
        Me.chkShowFavPanel.Text = "Show the Favourites panel in the editor (changes next time you open an editor win" &
    "dow)"
        Me.chkShowFavPanel.UseVisualStyleBackColor = True
        '
        'dlgFavouriteOptions
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(624, 252)
        Me.Controls.Add(Me.chkShowFavPanel)
        Me.Controls.Add(Me.LinkLabel2)
        Me.Controls.Add(Me.chkFavPanelEnabled)
        Me.Controls.Add(Me.lblDefaultLocation)
        Me.Controls.Add(Me.btnSelectStorageFile)
        Me.Controls.Add(Me.txtFavJSFONFIleName)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.chkNumberItemsInContextMenu)
        Me.Controls.Add(Me.chkShowFoldersInEditorContextMenu)
        Me.Controls.Add(Me.chkEnableQuickInsertInEditor)
        Me.Controls.Add(Me.LinkLabel1)
        Me.Controls.Add(Me.OK_Button)
        Me.Controls.Add(Me.Cancel_Button)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(335, 223)
        Me.Name = "dlgFavouriteOptions"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Favourites Preferences"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents LinkLabel1 As System.Windows.Forms.LinkLabel
    Friend WithEvents dlgLogFolderBrowser As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents chkEnableQuickInsertInEditor As System.Windows.Forms.CheckBox
    Friend WithEvents chkShowFoldersInEditorContextMenu As System.Windows.Forms.CheckBox
    Friend WithEvents chkNumberItemsInContextMenu As System.Windows.Forms.CheckBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtFavJSFONFIleName As System.Windows.Forms.TextBox
    Friend WithEvents btnSelectStorageFile As System.Windows.Forms.Button
    Friend WithEvents dlgFavJSONFile As System.Windows.Forms.OpenFileDialog
    Friend WithEvents lblDefaultLocation As System.Windows.Forms.Label
    Friend WithEvents chkFavPanelEnabled As System.Windows.Forms.CheckBox
    Friend WithEvents LinkLabel2 As System.Windows.Forms.LinkLabel
    Friend WithEvents chkShowFavPanel As System.Windows.Forms.CheckBox
End Class
