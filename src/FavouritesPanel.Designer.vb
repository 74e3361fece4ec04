<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FavouritesPanel
    Inherits AuthorIT.Extensibility.ContentPanel

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ImportFavourites = New System.Windows.Forms.OpenFileDialog()
        Me.CloseToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OpenLogWindowToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ViewTipToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AndAddToEndOfListToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AndReplaceAllToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ImportFavouritesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExportFavouritesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OptionsToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.OptionsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExportFavourites = New System.Windows.Forms.SaveFileDialog()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.btnAddFolder = New System.Windows.Forms.Button()
        Me.btnUp = New System.Windows.Forms.Button()
        Me.btnDown = New System.Windows.Forms.Button()
        Me.treAitObjects = New System.Windows.Forms.TreeView()
        Me.mnuObjectsContext = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuItemEmbedInTopicToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuItemPasteAsTextInTopicToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuItemUpdateDescriptionforYouOnlyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuItemResetDescriptionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuItemToggleEmbedInsertAsTextToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuItemRemoveToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuItemCopyObjectCodeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuItemExportThisFavouritesFolderToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnAdd = New System.Windows.Forms.Button()
        Me.txtTopicsToEmbed = New System.Windows.Forms.TextBox()
        Me.MenuMain = New System.Windows.Forms.MenuStrip()
        Me.btnInsert = New System.Windows.Forms.Button()
        Me.mnuObjectsContext.SuspendLayout()
        Me.MenuMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'ImportFavourites
        '
        Me.ImportFavourites.Filter = "JSON File (*.json)|*.json|All Files (*.*)|*.*"
        '
        'CloseToolStripMenuItem
        '
        Me.CloseToolStripMenuItem.Name = "CloseToolStripMenuItem"
        Me.CloseToolStripMenuItem.Size = New System.Drawing.Size(242, 22)
        Me.CloseToolStripMenuItem.Text = "Close"
        '
        'OpenLogWindowToolStripMenuItem
        '
        Me.OpenLogWindowToolStripMenuItem.Name = "OpenLogWindowToolStripMenuItem"
        Me.OpenLogWindowToolStripMenuItem.Size = New System.Drawing.Size(242, 22)
        Me.OpenLogWindowToolStripMenuItem.Text = "Open log window..."
        '
        'HelpToolStripMenuItem
        '
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        Me.HelpToolStripMenuItem.Size = New System.Drawing.Size(242, 22)
        Me.HelpToolStripMenuItem.Text = "Help"
        '
        'ViewTipToolStripMenuItem
        '
        Me.ViewTipToolStripMenuItem.Name = "ViewTipToolStripMenuItem"
        Me.ViewTipToolStripMenuItem.Size = New System.Drawing.Size(242, 22)
        Me.ViewTipToolStripMenuItem.Text = "View shortcut and trigger keys..."
        '
        'AndAddToEndOfListToolStripMenuItem
        '
        Me.AndAddToEndOfListToolStripMenuItem.Name = "AndAddToEndOfListToolStripMenuItem"
        Me.AndAddToEndOfListToolStripMenuItem.Size = New System.Drawing.Size(198, 22)
        Me.AndAddToEndOfListToolStripMenuItem.Text = "... and add to end of list"
        '
        'AndReplaceAllToolStripMenuItem
        '
        Me.AndReplaceAllToolStripMenuItem.Name = "AndReplaceAllToolStripMenuItem"
        Me.AndReplaceAllToolStripMenuItem.Size = New System.Drawing.Size(198, 22)
        Me.AndReplaceAllToolStripMenuItem.Text = "... and replace all"
        '
        'ImportFavouritesToolStripMenuItem
        '
        Me.ImportFavouritesToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AndReplaceAllToolStripMenuItem, Me.AndAddToEndOfListToolStripMenuItem})
        Me.ImportFavouritesToolStripMenuItem.Name = "ImportFavouritesToolStripMenuItem"
        Me.ImportFavouritesToolStripMenuItem.Size = New System.Drawing.Size(242, 22)
        Me.ImportFavouritesToolStripMenuItem.Text = "Import favourites..."
        '
        'ExportFavouritesToolStripMenuItem
        '
        Me.ExportFavouritesToolStripMenuItem.Name = "ExportFavouritesToolStripMenuItem"
        Me.ExportFavouritesToolStripMenuItem.Size = New System.Drawing.Size(242, 22)
        Me.ExportFavouritesToolStripMenuItem.Text = "Export all favourites..."
        '
        'OptionsToolStripMenuItem1
        '
        Me.OptionsToolStripMenuItem1.Name = "OptionsToolStripMenuItem1"
        Me.OptionsToolStripMenuItem1.Size = New System.Drawing.Size(242, 22)
        Me.OptionsToolStripMenuItem1.Text = "Preferences..."
        '
        'OptionsToolStripMenuItem
        '
        Me.OptionsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OptionsToolStripMenuItem1, Me.ExportFavouritesToolStripMenuItem, Me.ImportFavouritesToolStripMenuItem, Me.ViewTipToolStripMenuItem, Me.HelpToolStripMenuItem, Me.OpenLogWindowToolStripMenuItem, Me.CloseToolStripMenuItem})
        Me.OptionsToolStripMenuItem.Name = "OptionsToolStripMenuItem"
        Me.OptionsToolStripMenuItem.Size = New System.Drawing.Size(37, 20)
        Me.OptionsToolStripMenuItem.Text = "File"
        '
        'ExportFavourites
        '
        Me.ExportFavourites.DefaultExt = "json"
        Me.ExportFavourites.Filter = "JSON File (*.json)|*.json|All Files (*.*)|*.*"
        '
        'btnAddFolder
        '
        Me.btnAddFolder.Image = My.Resources.Resources.object_folder_16x16
        Me.btnAddFolder.Location = New System.Drawing.Point(14, 114)
        Me.btnAddFolder.Name = "btnAddFolder"
        Me.btnAddFolder.Size = New System.Drawing.Size(25, 23)
        Me.btnAddFolder.TabIndex = 112
        Me.ToolTip1.SetToolTip(Me.btnAddFolder, "New Folder")
        Me.btnAddFolder.UseVisualStyleBackColor = True
        '
        'btnUp
        '
        Me.btnUp.Image = My.Resources.Resources.StepBackArrow_16x
        Me.btnUp.Location = New System.Drawing.Point(14, 56)
        Me.btnUp.Name = "btnUp"
        Me.btnUp.Size = New System.Drawing.Size(24, 23)
        Me.btnUp.TabIndex = 110
        Me.ToolTip1.SetToolTip(Me.btnUp, "CTRL + Up")
        Me.btnUp.UseVisualStyleBackColor = True
        '
        'btnDown
        '
        Me.btnDown.Image = My.Resources.Resources.StepOverArrow_16x
        Me.btnDown.Location = New System.Drawing.Point(14, 85)
        Me.btnDown.Name = "btnDown"
        Me.btnDown.Size = New System.Drawing.Size(24, 23)
        Me.btnDown.TabIndex = 111
        Me.ToolTip1.SetToolTip(Me.btnDown, "CTRL + Down")
        Me.btnDown.UseVisualStyleBackColor = True
        '
        'treAitObjects
        '
        Me.treAitObjects.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.treAitObjects.ContextMenuStrip = Me.mnuObjectsContext
        Me.treAitObjects.HideSelection = False
        Me.treAitObjects.Location = New System.Drawing.Point(44, 56)
        Me.treAitObjects.Name = "treAitObjects"
        Me.treAitObjects.Size = New System.Drawing.Size(1253, 418)
        Me.treAitObjects.TabIndex = 103
        '
        'mnuObjectsContext
        '
        Me.mnuObjectsContext.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuItemEmbedInTopicToolStripMenuItem, Me.mnuItemPasteAsTextInTopicToolStripMenuItem, Me.ToolStripSeparator2, Me.mnuItemUpdateDescriptionforYouOnlyToolStripMenuItem, Me.mnuItemResetDescriptionToolStripMenuItem, Me.mnuItemToggleEmbedInsertAsTextToolStripMenuItem, Me.mnuItemRemoveToolStripMenuItem, Me.mnuItemCopyObjectCodeToolStripMenuItem, Me.mnuItemExportThisFavouritesFolderToolStripMenuItem})
        Me.mnuObjectsContext.Name = "mnuTopics"
        Me.mnuObjectsContext.Size = New System.Drawing.Size(282, 186)
        '
        'mnuItemEmbedInTopicToolStripMenuItem
        '
        Me.mnuItemEmbedInTopicToolStripMenuItem.Name = "mnuItemEmbedInTopicToolStripMenuItem"
        Me.mnuItemEmbedInTopicToolStripMenuItem.Size = New System.Drawing.Size(281, 22)
        Me.mnuItemEmbedInTopicToolStripMenuItem.Text = "Emed in topic"
        '
        'mnuItemPasteAsTextInTopicToolStripMenuItem
        '
        Me.mnuItemPasteAsTextInTopicToolStripMenuItem.Name = "mnuItemPasteAsTextInTopicToolStripMenuItem"
        Me.mnuItemPasteAsTextInTopicToolStripMenuItem.Size = New System.Drawing.Size(281, 22)
        Me.mnuItemPasteAsTextInTopicToolStripMenuItem.Text = "Insert Into Topic"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(278, 6)
        '
        'mnuItemUpdateDescriptionforYouOnlyToolStripMenuItem
        '
        Me.mnuItemUpdateDescriptionforYouOnlyToolStripMenuItem.Name = "mnuItemUpdateDescriptionforYouOnlyToolStripMenuItem"
        Me.mnuItemUpdateDescriptionforYouOnlyToolStripMenuItem.Size = New System.Drawing.Size(281, 22)
        Me.mnuItemUpdateDescriptionforYouOnlyToolStripMenuItem.Text = "Update description (for you only)... [F2]"
        '
        'mnuItemResetDescriptionToolStripMenuItem
        '
        Me.mnuItemResetDescriptionToolStripMenuItem.Name = "mnuItemResetDescriptionToolStripMenuItem"
        Me.mnuItemResetDescriptionToolStripMenuItem.Size = New System.Drawing.Size(281, 22)
        Me.mnuItemResetDescriptionToolStripMenuItem.Text = "Reset description"
        '
        'mnuItemToggleEmbedInsertAsTextToolStripMenuItem
        '
        Me.mnuItemToggleEmbedInsertAsTextToolStripMenuItem.Name = "mnuItemToggleEmbedInsertAsTextToolStripMenuItem"
        Me.mnuItemToggleEmbedInsertAsTextToolStripMenuItem.Size = New System.Drawing.Size(281, 22)
        Me.mnuItemToggleEmbedInsertAsTextToolStripMenuItem.Text = "Toggle Embed/Paste as text"
        '
        'mnuItemRemoveToolStripMenuItem
        '
        Me.mnuItemRemoveToolStripMenuItem.Name = "mnuItemRemoveToolStripMenuItem"
        Me.mnuItemRemoveToolStripMenuItem.Size = New System.Drawing.Size(281, 22)
        Me.mnuItemRemoveToolStripMenuItem.Text = "Remove [Delete]"
        '
        'mnuItemCopyObjectCodeToolStripMenuItem
        '
        Me.mnuItemCopyObjectCodeToolStripMenuItem.Name = "mnuItemCopyObjectCodeToolStripMenuItem"
        Me.mnuItemCopyObjectCodeToolStripMenuItem.Size = New System.Drawing.Size(281, 22)
        Me.mnuItemCopyObjectCodeToolStripMenuItem.Text = "Copy object code [Ctrl+C]"
        '
        'mnuItemExportThisFavouritesFolderToolStripMenuItem
        '
        Me.mnuItemExportThisFavouritesFolderToolStripMenuItem.Name = "mnuItemExportThisFavouritesFolderToolStripMenuItem"
        Me.mnuItemExportThisFavouritesFolderToolStripMenuItem.Size = New System.Drawing.Size(281, 22)
        Me.mnuItemExportThisFavouritesFolderToolStripMenuItem.Text = "Export this favourites folder..."
        '
        'btnAdd
        '
        Me.btnAdd.Location = New System.Drawing.Point(124, 28)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(136, 23)
        Me.btnAdd.TabIndex = 106
        Me.btnAdd.Text = "Add object to favourites"
        Me.btnAdd.UseVisualStyleBackColor = True
        '
        'txtTopicsToEmbed
        '
        Me.txtTopicsToEmbed.Location = New System.Drawing.Point(44, 30)
        Me.txtTopicsToEmbed.Name = "txtTopicsToEmbed"
        Me.txtTopicsToEmbed.Size = New System.Drawing.Size(74, 20)
        Me.txtTopicsToEmbed.TabIndex = 105
        '
        'MenuMain
        '
        Me.MenuMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OptionsToolStripMenuItem})
        Me.MenuMain.Location = New System.Drawing.Point(0, 0)
        Me.MenuMain.Name = "MenuMain"
        Me.MenuMain.Size = New System.Drawing.Size(1300, 24)
        Me.MenuMain.TabIndex = 109
        Me.MenuMain.Text = "MenuStrip1"
        '
        'btnInsert
        '
        Me.btnInsert.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnInsert.Location = New System.Drawing.Point(44, 480)
        Me.btnInsert.Name = "btnInsert"
        Me.btnInsert.Size = New System.Drawing.Size(132, 23)
        Me.btnInsert.TabIndex = 104
        Me.btnInsert.Text = "Insert into topic"
        Me.btnInsert.UseVisualStyleBackColor = True
        '
        'FavouritesPanel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.btnAddFolder)
        Me.Controls.Add(Me.treAitObjects)
        Me.Controls.Add(Me.btnAdd)
        Me.Controls.Add(Me.txtTopicsToEmbed)
        Me.Controls.Add(Me.MenuMain)
        Me.Controls.Add(Me.btnInsert)
        Me.Controls.Add(Me.btnUp)
        Me.Controls.Add(Me.btnDown)
        Me.Name = "FavouritesPanel"
        Me.Size = New System.Drawing.Size(1300, 506)
        Me.mnuObjectsContext.ResumeLayout(False)
        Me.MenuMain.ResumeLayout(False)
        Me.MenuMain.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ImportFavourites As System.Windows.Forms.OpenFileDialog
    Friend WithEvents CloseToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OpenLogWindowToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ViewTipToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AndAddToEndOfListToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AndReplaceAllToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ImportFavouritesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExportFavouritesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OptionsToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OptionsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExportFavourites As System.Windows.Forms.SaveFileDialog
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents btnAddFolder As System.Windows.Forms.Button
    Friend WithEvents btnUp As System.Windows.Forms.Button
    Friend WithEvents btnDown As System.Windows.Forms.Button
    Friend WithEvents treAitObjects As System.Windows.Forms.TreeView
    Friend WithEvents mnuObjectsContext As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuItemEmbedInTopicToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuItemPasteAsTextInTopicToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuItemUpdateDescriptionforYouOnlyToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuItemResetDescriptionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuItemToggleEmbedInsertAsTextToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuItemRemoveToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuItemCopyObjectCodeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuItemExportThisFavouritesFolderToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnAdd As System.Windows.Forms.Button
    Friend WithEvents txtTopicsToEmbed As System.Windows.Forms.TextBox
    Friend WithEvents MenuMain As System.Windows.Forms.MenuStrip
    Friend WithEvents btnInsert As System.Windows.Forms.Button
End Class
