<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEmbedTopics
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmEmbedTopics))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtTopicsToEmbed = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.btnAdd = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnUp = New System.Windows.Forms.Button()
        Me.btnDown = New System.Windows.Forms.Button()
        Me.lblTopic = New System.Windows.Forms.Label()
        Me.txtContainerTopic = New System.Windows.Forms.TextBox()
        Me.btnRemove = New System.Windows.Forms.Button()
        Me.chkUpdateNow = New System.Windows.Forms.CheckBox()
        Me.lstviewTopics = New System.Windows.Forms.ListView()
        Me.mnuTopics = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.EmbedToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PasteAsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SortAlphabeticallyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.mnuTopics.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 56)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(103, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Topic IDs to embed:"
        '
        'txtTopicsToEmbed
        '
        Me.txtTopicsToEmbed.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtTopicsToEmbed.Location = New System.Drawing.Point(121, 53)
        Me.txtTopicsToEmbed.Name = "txtTopicsToEmbed"
        Me.txtTopicsToEmbed.Size = New System.Drawing.Size(802, 20)
        Me.txtTopicsToEmbed.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(118, 76)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(177, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Comma separated list of topic codes"
        '
        'btnAdd
        '
        Me.btnAdd.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAdd.Location = New System.Drawing.Point(929, 53)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(75, 23)
        Me.btnAdd.TabIndex = 3
        Me.btnAdd.Text = "Add"
        Me.btnAdd.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(848, 392)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 5
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(930, 392)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 6
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnUp
        '
        Me.btnUp.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnUp.Location = New System.Drawing.Point(930, 95)
        Me.btnUp.Name = "btnUp"
        Me.btnUp.Size = New System.Drawing.Size(75, 23)
        Me.btnUp.TabIndex = 7
        Me.btnUp.Text = "Move Up"
        Me.ToolTip1.SetToolTip(Me.btnUp, "CTRL + Up")
        Me.btnUp.UseVisualStyleBackColor = True
        '
        'btnDown
        '
        Me.btnDown.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDown.Location = New System.Drawing.Point(930, 124)
        Me.btnDown.Name = "btnDown"
        Me.btnDown.Size = New System.Drawing.Size(75, 23)
        Me.btnDown.TabIndex = 8
        Me.btnDown.Text = "Move Down"
        Me.ToolTip1.SetToolTip(Me.btnDown, "CTRL + Down")
        Me.btnDown.UseVisualStyleBackColor = True
        '
        'lblTopic
        '
        Me.lblTopic.AutoSize = True
        Me.lblTopic.Location = New System.Drawing.Point(12, 13)
        Me.lblTopic.Name = "lblTopic"
        Me.lblTopic.Size = New System.Drawing.Size(85, 13)
        Me.lblTopic.TabIndex = 9
        Me.lblTopic.Text = "Container Toipc:"
        '
        'txtContainerTopic
        '
        Me.txtContainerTopic.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtContainerTopic.Enabled = False
        Me.txtContainerTopic.Location = New System.Drawing.Point(121, 10)
        Me.txtContainerTopic.Name = "txtContainerTopic"
        Me.txtContainerTopic.Size = New System.Drawing.Size(802, 20)
        Me.txtContainerTopic.TabIndex = 10
        '
        'btnRemove
        '
        Me.btnRemove.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnRemove.Location = New System.Drawing.Point(930, 336)
        Me.btnRemove.Name = "btnRemove"
        Me.btnRemove.Size = New System.Drawing.Size(75, 23)
        Me.btnRemove.TabIndex = 12
        Me.btnRemove.Text = "Remove"
        Me.ToolTip1.SetToolTip(Me.btnRemove, "Del")
        Me.btnRemove.UseVisualStyleBackColor = True
        '
        'chkUpdateNow
        '
        Me.chkUpdateNow.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkUpdateNow.AutoSize = True
        Me.chkUpdateNow.Location = New System.Drawing.Point(848, 369)
        Me.chkUpdateNow.Name = "chkUpdateNow"
        Me.chkUpdateNow.Size = New System.Drawing.Size(116, 17)
        Me.chkUpdateNow.TabIndex = 14
        Me.chkUpdateNow.Text = "Update topic now?"
        Me.chkUpdateNow.UseVisualStyleBackColor = True
        '
        'lstviewTopics
        '
        Me.lstviewTopics.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lstviewTopics.ContextMenuStrip = Me.mnuTopics
        Me.lstviewTopics.Location = New System.Drawing.Point(15, 95)
        Me.lstviewTopics.Name = "lstviewTopics"
        Me.lstviewTopics.Size = New System.Drawing.Size(908, 264)
        Me.lstviewTopics.TabIndex = 15
        Me.lstviewTopics.UseCompatibleStateImageBehavior = False
        '
        'mnuTopics
        '
        Me.mnuTopics.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.EmbedToolStripMenuItem, Me.PasteAsToolStripMenuItem, Me.SortAlphabeticallyToolStripMenuItem})
        Me.mnuTopics.Name = "mnuTopics"
        Me.mnuTopics.Size = New System.Drawing.Size(181, 92)
        '
        'EmbedToolStripMenuItem
        '
        Me.EmbedToolStripMenuItem.Name = "EmbedToolStripMenuItem"
        Me.EmbedToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.EmbedToolStripMenuItem.Text = "Embed Topic"
        '
        'PasteAsToolStripMenuItem
        '
        Me.PasteAsToolStripMenuItem.Name = "PasteAsToolStripMenuItem"
        Me.PasteAsToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.PasteAsToolStripMenuItem.Text = "Paste As Text"
        '
        'SortAlphabeticallyToolStripMenuItem
        '
        Me.SortAlphabeticallyToolStripMenuItem.Name = "SortAlphabeticallyToolStripMenuItem"
        Me.SortAlphabeticallyToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.SortAlphabeticallyToolStripMenuItem.Text = "Sort Alphabetically"
        '
        'frmEmbedTopics
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1022, 427)
        Me.Controls.Add(Me.lstviewTopics)
        Me.Controls.Add(Me.chkUpdateNow)
        Me.Controls.Add(Me.btnRemove)
        Me.Controls.Add(Me.txtContainerTopic)
        Me.Controls.Add(Me.lblTopic)
        Me.Controls.Add(Me.btnDown)
        Me.Controls.Add(Me.btnUp)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnAdd)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtTopicsToEmbed)
        Me.Controls.Add(Me.Label1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(638, 440)
        Me.Name = "frmEmbedTopics"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Select Re-use Topics"
        Me.mnuTopics.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtTopicsToEmbed As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btnAdd As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnUp As System.Windows.Forms.Button
    Friend WithEvents btnDown As System.Windows.Forms.Button
    Friend WithEvents lblTopic As System.Windows.Forms.Label
    Friend WithEvents txtContainerTopic As System.Windows.Forms.TextBox
    Friend WithEvents btnRemove As System.Windows.Forms.Button
    Friend WithEvents chkUpdateNow As System.Windows.Forms.CheckBox
    Friend WithEvents lstviewTopics As System.Windows.Forms.ListView
    Friend WithEvents mnuTopics As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents EmbedToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PasteAsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SortAlphabeticallyToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
End Class
