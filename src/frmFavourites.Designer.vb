<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmFavourites
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmFavourites))
        Me.txtTopicsToEmbed = New System.Windows.Forms.TextBox()
        Me.btnAdd = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.mnuObjectsContext = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuItemInsertIntoTopicToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuItemRemoveToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuItemCopyObjectCodeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuItemToggleEmbedInsertAsTextToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuItemUpdateDescriptionforYouOnlyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuItemResetDescriptionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.btnDown = New System.Windows.Forms.Button()
        Me.btnUp = New System.Windows.Forms.Button()
        Me.btnAddFolder = New System.Windows.Forms.Button()
        Me.btnInsert = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.MenuMain = New System.Windows.Forms.MenuStrip()
        Me.OptionsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.KeepWindowOnTopToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OpenLogWindowToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CloseToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExportFavouritesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ImportFavouritesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.treAitObjects = New System.Windows.Forms.TreeView()
        Me.ExportFavourites = New System.Windows.Forms.SaveFileDialog()
        Me.ImportFavourites = New System.Windows.Forms.OpenFileDialog()
        Me.mnuObjectsContext.SuspendLayout()
        Me.MenuMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtTopicsToEmbed
        '
        Me.txtTopicsToEmbed.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.txtTopicsToEmbed.Location = New System.Drawing.Point(42, 346)
        Me.txtTopicsToEmbed.Name = "txtTopicsToEmbed"
        Me.txtTopicsToEmbed.Size = New System.Drawing.Size(74, 20)
        Me.txtTopicsToEmbed.TabIndex = 1
        '
        'btnAdd
        '
        Me.btnAdd.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnAdd.Location = New System.Drawing.Point(122, 344)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(136, 23)
        Me.btnAdd.TabIndex = 3
        Me.btnAdd.Text = "Add object to favourites"
        Me.btnAdd.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(312, 346)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(80, 23)
        Me.btnOK.TabIndex = 5
        Me.btnOK.Text = "Close"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'mnuObjectsContext
        '
        Me.mnuObjectsContext.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuItemInsertIntoTopicToolStripMenuItem, Me.mnuItemRemoveToolStripMenuItem, Me.mnuItemCopyObjectCodeToolStripMenuItem, Me.ToolStripSeparator2, Me.mnuItemToggleEmbedInsertAsTextToolStripMenuItem, Me.mnuItemUpdateDescriptionforYouOnlyToolStripMenuItem, Me.mnuItemResetDescriptionToolStripMenuItem})
        Me.mnuObjectsContext.Name = "mnuTopics"
        Me.mnuObjectsContext.Size = New System.Drawing.Size(259, 142)
        '
        'mnuItemInsertIntoTopicToolStripMenuItem
        '
        Me.mnuItemInsertIntoTopicToolStripMenuItem.Name = "mnuItemInsertIntoTopicToolStripMenuItem"
        Me.mnuItemInsertIntoTopicToolStripMenuItem.Size = New System.Drawing.Size(258, 22)
        Me.mnuItemInsertIntoTopicToolStripMenuItem.Text = "Insert into topic [Enter]"
        '
        'mnuItemRemoveToolStripMenuItem
        '
        Me.mnuItemRemoveToolStripMenuItem.Name = "mnuItemRemoveToolStripMenuItem"
        Me.mnuItemRemoveToolStripMenuItem.Size = New System.Drawing.Size(258, 22)
        Me.mnuItemRemoveToolStripMenuItem.Text = "Remove [Delete]"
        '
        'mnuItemCopyObjectCodeToolStripMenuItem
        '
        Me.mnuItemCopyObjectCodeToolStripMenuItem.Name = "mnuItemCopyObjectCodeToolStripMenuItem"
        Me.mnuItemCopyObjectCodeToolStripMenuItem.Size = New System.Drawing.Size(258, 22)
        Me.mnuItemCopyObjectCodeToolStripMenuItem.Text = "Copy object code [Ctrl+C]"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(255, 6)
        '
        'mnuItemToggleEmbedInsertAsTextToolStripMenuItem
        '
        Me.mnuItemToggleEmbedInsertAsTextToolStripMenuItem.Name = "mnuItemToggleEmbedInsertAsTextToolStripMenuItem"
        Me.mnuItemToggleEmbedInsertAsTextToolStripMenuItem.Size = New System.Drawing.Size(258, 22)
        Me.mnuItemToggleEmbedInsertAsTextToolStripMenuItem.Text = "Toggle Embed/Paste as text"
        '
        'mnuItemUpdateDescriptionforYouOnlyToolStripMenuItem
        '
        Me.mnuItemUpdateDescriptionforYouOnlyToolStripMenuItem.Name = "mnuItemUpdateDescriptionforYouOnlyToolStripMenuItem"
        Me.mnuItemUpdateDescriptionforYouOnlyToolStripMenuItem.Size = New System.Drawing.Size(258, 22)
        Me.mnuItemUpdateDescriptionforYouOnlyToolStripMenuItem.Text = "Update description (for you only)..."
        '
        'mnuItemResetDescriptionToolStripMenuItem
        '
        Me.mnuItemResetDescriptionToolStripMenuItem.Name = "mnuItemResetDescriptionToolStripMenuItem"
        Me.mnuItemResetDescriptionToolStripMenuItem.Size = New System.Drawing.Size(258, 22)
        Me.mnuItemResetDescriptionToolStripMenuItem.Text = "Reset description"
        '
        'btnDown
        '
        Me.btnDown.Image = My.Resources.Resources.StepOverArrow_16x
        Me.btnDown.Location = New System.Drawing.Point(12, 155)
        Me.btnDown.Name = "btnDown"
        Me.btnDown.Size = New System.Drawing.Size(24, 23)
        Me.btnDown.TabIndex = 8
        Me.ToolTip1.SetToolTip(Me.btnDown, "CTRL + Down")
        Me.btnDown.UseVisualStyleBackColor = True
        '
        'btnUp
        '
        Me.btnUp.Image = My.Resources.Resources.StepBackArrow_16x
        Me.btnUp.Location = New System.Drawing.Point(12, 126)
        Me.btnUp.Name = "btnUp"
        Me.btnUp.Size = New System.Drawing.Size(24, 23)
        Me.btnUp.TabIndex = 7
        Me.ToolTip1.SetToolTip(Me.btnUp, "CTRL + Up")
        Me.btnUp.UseVisualStyleBackColor = True
        '
        'btnAddFolder
        '
        Me.btnAddFolder.Image = My.Resources.Resources.object_folder_16x16
        Me.btnAddFolder.Location = New System.Drawing.Point(12, 184)
        Me.btnAddFolder.Name = "btnAddFolder"
        Me.btnAddFolder.Size = New System.Drawing.Size(25, 23)
        Me.btnAddFolder.TabIndex = 28
        Me.ToolTip1.SetToolTip(Me.btnAddFolder, "New Folder")
        Me.btnAddFolder.UseVisualStyleBackColor = True
        '
        'btnInsert
        '
        Me.btnInsert.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnInsert.Location = New System.Drawing.Point(260, 95)
        Me.btnInsert.Name = "btnInsert"
        Me.btnInsert.Size = New System.Drawing.Size(132, 23)
        Me.btnInsert.TabIndex = 16
        Me.btnInsert.Text = "Insert into topic"
        Me.btnInsert.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.BackColor = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(132, Byte), Integer), CType(CType(28, Byte), Integer))
        Me.Label2.ForeColor = System.Drawing.Color.White
        Me.Label2.Location = New System.Drawing.Point(-2, 25)
        Me.Label2.Name = "Label2"
        Me.Label2.Padding = New System.Windows.Forms.Padding(15, 5, 15, 5)
        Me.Label2.Size = New System.Drawing.Size(410, 65)
        Me.Label2.TabIndex = 25
        Me.Label2.Text = "Only have one Editor window open when inserting an object." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "If y" &
    "ou have more than one Editor window open, the object will be inserted into each " &
    "topic."
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'MenuMain
        '
        Me.MenuMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OptionsToolStripMenuItem})
        Me.MenuMain.Location = New System.Drawing.Point(0, 0)
        Me.MenuMain.Name = "MenuMain"
        Me.MenuMain.Size = New System.Drawing.Size(404, 24)
        Me.MenuMain.TabIndex = 26
        Me.MenuMain.Text = "MenuStrip1"
        '
        'OptionsToolStripMenuItem
        '
        Me.OptionsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.KeepWindowOnTopToolStripMenuItem, Me.OpenLogWindowToolStripMenuItem, Me.ExportFavouritesToolStripMenuItem, Me.ImportFavouritesToolStripMenuItem, Me.HelpToolStripMenuItem, Me.CloseToolStripMenuItem})
        Me.OptionsToolStripMenuItem.Name = "OptionsToolStripMenuItem"
        Me.OptionsToolStripMenuItem.Size = New System.Drawing.Size(61, 20)
        Me.OptionsToolStripMenuItem.Text = "Options"
        '
        'KeepWindowOnTopToolStripMenuItem
        '
        Me.KeepWindowOnTopToolStripMenuItem.Name = "KeepWindowOnTopToolStripMenuItem"
        Me.KeepWindowOnTopToolStripMenuItem.Size = New System.Drawing.Size(183, 22)
        Me.KeepWindowOnTopToolStripMenuItem.Text = "Keep window on top"
        '
        'OpenLogWindowToolStripMenuItem
        '
        Me.OpenLogWindowToolStripMenuItem.Name = "OpenLogWindowToolStripMenuItem"
        Me.OpenLogWindowToolStripMenuItem.Size = New System.Drawing.Size(183, 22)
        Me.OpenLogWindowToolStripMenuItem.Text = "Open log window..."
        '
        'HelpToolStripMenuItem
        '
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        Me.HelpToolStripMenuItem.Size = New System.Drawing.Size(183, 22)
        Me.HelpToolStripMenuItem.Text = "Help"
        '
        'CloseToolStripMenuItem
        '
        Me.CloseToolStripMenuItem.Name = "CloseToolStripMenuItem"
        Me.CloseToolStripMenuItem.Size = New System.Drawing.Size(183, 22)
        Me.CloseToolStripMenuItem.Text = "Close"
        '
        'ExportFavouritesToolStripMenuItem
        '
        Me.ExportFavouritesToolStripMenuItem.Name = "ExportFavouritesToolStripMenuItem"
        Me.ExportFavouritesToolStripMenuItem.Size = New System.Drawing.Size(183, 22)
        Me.ExportFavouritesToolStripMenuItem.Text = "Export favourites..."
        '
        'ImportFavouritesToolStripMenuItem
        '
        Me.ImportFavouritesToolStripMenuItem.Name = "ImportFavouritesToolStripMenuItem"
        Me.ImportFavouritesToolStripMenuItem.Size = New System.Drawing.Size(183, 22)
        Me.ImportFavouritesToolStripMenuItem.Text = "Import favourites..."
        '
        'treAitObjects
        '
        Me.treAitObjects.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.treAitObjects.ContextMenuStrip = Me.mnuObjectsContext
        Me.treAitObjects.HideSelection = False
        Me.treAitObjects.Location = New System.Drawing.Point(43, 126)
        Me.treAitObjects.Name = "treAitObjects"
        Me.treAitObjects.Size = New System.Drawing.Size(349, 214)
        Me.treAitObjects.TabIndex = 27
        '
        'ExportFavourites
        '
        Me.ExportFavourites.DefaultExt = "json"
        Me.ExportFavourites.Filter = "JSON File (*.json)|*.json|All Files (*.*)|*.*"
        '
        'ImportFavourites
        '
        Me.ImportFavourites.Filter = "JSON File (*.json)|*.json|All Files (*.*)|*.*"
        '
        'frmFavourites
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(404, 381)
        Me.Controls.Add(Me.btnAddFolder)
        Me.Controls.Add(Me.treAitObjects)
        Me.Controls.Add(Me.MenuMain)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.btnInsert)
        Me.Controls.Add(Me.btnDown)
        Me.Controls.Add(Me.btnUp)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnAdd)
        Me.Controls.Add(Me.txtTopicsToEmbed)
        Me.HelpButton = True
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuMain
        Me.MinimumSize = New System.Drawing.Size(420, 420)
        Me.Name = "frmFavourites"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Favourites"
        Me.mnuObjectsContext.ResumeLayout(False)
        Me.MenuMain.ResumeLayout(False)
        Me.MenuMain.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtTopicsToEmbed As System.Windows.Forms.TextBox
    Friend WithEvents btnAdd As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnUp As System.Windows.Forms.Button
    Friend WithEvents btnDown As System.Windows.Forms.Button
    Friend WithEvents mnuObjectsContext As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents btnInsert As System.Windows.Forms.Button
    Friend WithEvents mnuItemRemoveToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuItemInsertIntoTopicToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuItemCopyObjectCodeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents mnuItemToggleEmbedInsertAsTextToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuItemUpdateDescriptionforYouOnlyToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuMain As System.Windows.Forms.MenuStrip
    Friend WithEvents OptionsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents KeepWindowOnTopToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OpenLogWindowToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CloseToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuItemResetDescriptionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents treAitObjects As System.Windows.Forms.TreeView
    Friend WithEvents btnAddFolder As System.Windows.Forms.Button
    Friend WithEvents ExportFavouritesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ImportFavouritesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExportFavourites As System.Windows.Forms.SaveFileDialog
    Friend WithEvents ImportFavourites As System.Windows.Forms.OpenFileDialog
End Class
