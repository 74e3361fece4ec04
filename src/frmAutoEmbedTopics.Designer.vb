<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAutoEmbedTopics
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAutoEmbedTopics))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.dlgOpen = New System.Windows.Forms.OpenFileDialog()
        Me.dlgSave = New System.Windows.Forms.SaveFileDialog()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.cmbUseStyle = New System.Windows.Forms.ComboBox()
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel()
        Me.chkSepParas = New System.Windows.Forms.CheckBox()
        Me.chkAppendTopicID = New System.Windows.Forms.CheckBox()
        Me.cmbAppendStyle = New System.Windows.Forms.ComboBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(15, 151)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(215, 13)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Use this style when adding new paragraphs:"
        '
        'dlgOpen
        '
        Me.dlgOpen.FileName = "AuthorIT Objects.xml"
        Me.dlgOpen.Filter = "AuthorIT XML (*.xml)|*.xml|All files (*.*)|*.*"
        '
        'dlgSave
        '
        Me.dlgSave.DefaultExt = "xml"
        Me.dlgSave.Filter = "AuthorIT XML (*.xml)|*.xml|All files (*.*)|*.*"
        '
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(301, 187)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 12
        Me.btnOK.Text = "&Go"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(382, 187)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 13
        Me.btnCancel.Text = "&Close"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'cmbUseStyle
        '
        Me.cmbUseStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbUseStyle.FormattingEnabled = True
        Me.cmbUseStyle.Location = New System.Drawing.Point(272, 148)
        Me.cmbUseStyle.Name = "cmbUseStyle"
        Me.cmbUseStyle.Size = New System.Drawing.Size(185, 21)
        Me.cmbUseStyle.TabIndex = 21
        '
        'LinkLabel1
        '
        Me.LinkLabel1.AutoSize = True
        Me.LinkLabel1.Location = New System.Drawing.Point(15, 197)
        Me.LinkLabel1.Name = "LinkLabel1"
        Me.LinkLabel1.Size = New System.Drawing.Size(29, 13)
        Me.LinkLabel1.TabIndex = 23
        Me.LinkLabel1.TabStop = True
        Me.LinkLabel1.Text = "Help"
        '
        'chkSepParas
        '
        Me.chkSepParas.AutoSize = True
        Me.chkSepParas.Location = New System.Drawing.Point(18, 12)
        Me.chkSepParas.Name = "chkSepParas"
        Me.chkSepParas.Size = New System.Drawing.Size(314, 17)
        Me.chkSepParas.TabIndex = 24
        Me.chkSepParas.Text = "Include final paragraph mark when embedding/pasting topics"
        Me.chkSepParas.UseVisualStyleBackColor = True
        '
        'chkAppendTopicID
        '
        Me.chkAppendTopicID.AutoSize = True
        Me.chkAppendTopicID.Location = New System.Drawing.Point(6, 48)
        Me.chkAppendTopicID.Name = "chkAppendTopicID"
        Me.chkAppendTopicID.Size = New System.Drawing.Size(238, 17)
        Me.chkAppendTopicID.TabIndex = 25
        Me.chkAppendTopicID.Text = "Append topic code using this character style:"
        Me.chkAppendTopicID.UseVisualStyleBackColor = True
        '
        'cmbAppendStyle
        '
        Me.cmbAppendStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbAppendStyle.FormattingEnabled = True
        Me.cmbAppendStyle.Location = New System.Drawing.Point(260, 44)
        Me.cmbAppendStyle.Name = "cmbAppendStyle"
        Me.cmbAppendStyle.Size = New System.Drawing.Size(185, 21)
        Me.cmbAppendStyle.TabIndex = 27
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.chkAppendTopicID)
        Me.GroupBox1.Controls.Add(Me.cmbAppendStyle)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 48)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(451, 79)
        Me.GroupBox1.TabIndex = 28
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "When embedding topics:"
        '
        'frmAutoEmbedTopics
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(474, 234)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.cmbUseStyle)
        Me.Controls.Add(Me.chkSepParas)
        Me.Controls.Add(Me.LinkLabel1)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnOK)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(490, 273)
        Me.MinimumSize = New System.Drawing.Size(490, 273)
        Me.Name = "frmAutoEmbedTopics"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Auto Re-use Topics"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents dlgOpen As System.Windows.Forms.OpenFileDialog
    Friend WithEvents dlgSave As System.Windows.Forms.SaveFileDialog
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents cmbUseStyle As System.Windows.Forms.ComboBox
    Friend WithEvents LinkLabel1 As System.Windows.Forms.LinkLabel
    Friend WithEvents chkSepParas As System.Windows.Forms.CheckBox
    Friend WithEvents chkAppendTopicID As System.Windows.Forms.CheckBox
    Friend WithEvents cmbAppendStyle As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox1 As GroupBox
End Class
