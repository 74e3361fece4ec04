' Loads the favourites-related user settings into this dialog's checkboxes and storage-file box,
' and writes them back to My.Settings when OK is pressed; Cancel closes without saving. Load fills
' the controls, resets ReloadFavourites and then calls SetupFields. Any later change to the file
' path sets ReloadFavourites, which ApplyChanges reads after saving. The default JSON location is
' stored as an empty string, so load and save both translate between "" and
' Favourites.GetDefaultJSONFullFileName.
Imports System.IO

Public Class dlgFavouriteOptions

    ''' <summary>
    ''' Set by any change to the file-path text after load; when True at apply time,
    ''' Favourites.TreeUpdateCount is incremented.
    ''' </summary>
    Public ReloadFavourites As Boolean

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ApplyChanges()

        Me.DialogResult = Global.System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Global.System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub Dialog1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        chkFavPanelEnabled.Checked = My.Settings.DefFavPanelEnabled
        chkShowFavPanel.Checked = My.Settings.DefShowFavPanel

        chkEnableQuickInsertInEditor.Checked = My.Settings.DefEnableQuickInsertInEditor
        chkShowFoldersInEditorContextMenu.Checked = My.Settings.DefShowFoldersInContextMenu
        chkNumberItemsInContextMenu.Checked = My.Settings.DefNumberItemsInContextMenu
        ' An empty setting means the default location, so the box shows the full default path and
        ' the default-location label is made visible.
        If My.Settings.DefFavJSONFIle = "" Then
            txtFavJSFONFIleName.Text = Favourites.GetDefaultJSONFullFileName
            lblDefaultLocation.Visible = True
        Else
            txtFavJSFONFIleName.Text = My.Settings.DefFavJSONFIle
            lblDefaultLocation.Visible = False
        End If
        ' Must come after the path text is filled in, because that assignment raises TextChanged
        ' and would otherwise mark a reload before the user has changed anything.
        ReloadFavourites = False
        SetupFields()
    End Sub

    Private Sub SetupFields()
        ' The dependent options can be edited only while the panel is enabled; disabling keeps
        ' their checked values, and ApplyChanges still saves them.
        If chkFavPanelEnabled.Checked Then
            chkShowFavPanel.Enabled = True
            chkEnableQuickInsertInEditor.Enabled = True
            chkNumberItemsInContextMenu.Enabled = True
            chkShowFoldersInEditorContextMenu.Enabled = True
            btnSelectStorageFile.Enabled = True
        Else
            chkShowFavPanel.Enabled = False
            chkEnableQuickInsertInEditor.Enabled = False
            chkNumberItemsInContextMenu.Enabled = False
            chkShowFoldersInEditorContextMenu.Enabled = False
            btnSelectStorageFile.Enabled = False
        End If


    End Sub

    Private Sub ApplyChanges()
        My.Settings.DefFavPanelEnabled = chkFavPanelEnabled.Checked
        My.Settings.DefShowFavPanel = chkShowFavPanel.Checked

        My.Settings.DefEnableQuickInsertInEditor = chkEnableQuickInsertInEditor.Checked
        My.Settings.DefShowFoldersInContextMenu = chkShowFoldersInEditorContextMenu.Checked
        My.Settings.DefNumberItemsInContextMenu = chkNumberItemsInContextMenu.Checked

        ' The comparison is an exact string match, so the default path typed with different letter
        ' case is saved as a custom file.
        If txtFavJSFONFIleName.Text = Favourites.GetDefaultJSONFullFileName Then
            My.Settings.DefFavJSONFIle = "" 'this is the default
        Else
            My.Settings.DefFavJSONFIle = txtFavJSFONFIleName.Text
        End If

        My.Settings.Save()

        ' Increments Favourites.TreeUpdateCount only after the settings have been saved and only
        ' if the path text changed since load.
        If ReloadFavourites Then
            Favourites.TreeUpdateCount = Favourites.TreeUpdateCount + 1
        End If

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ApplyChanges()
    End Sub

    Private Sub LinkLabel1_LinkClicked(sender As System.Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        Help.LaunchHelp(CommonSysVars.HELP_URL & "aitextrapi-favourites-options", "")
    End Sub

    Private Sub dlgFavJSONFile_FileOk(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles dlgFavJSONFile.FileOk
        ' A different path raises TextChanged, which sets ReloadFavourites; choosing the same path
        ' leaves it unchanged.
        txtFavJSFONFIleName.Text = dlgFavJSONFile.FileName
        If txtFavJSFONFIleName.Text = Favourites.GetDefaultJSONFullFileName Then
            lblDefaultLocation.Visible = True
        Else
            lblDefaultLocation.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Tries the folder of the current path, then the default file's folder, then My Documents; for
    ''' example, C:\Data\fav.json gives C:\Data.
    ''' </summary>
    Public Function GetJSONFolderForSelectingFile() As String
        If txtFavJSFONFIleName.Text <> "" AndAlso Directory.Exists(Directory.GetParent(txtFavJSFONFIleName.Text).FullName) Then
            Return Directory.GetParent(txtFavJSFONFIleName.Text).FullName
        ElseIf Directory.Exists(Directory.GetParent(Favourites.GetDefaultJSONFullFileName).FullName) Then
            Return Directory.GetParent(Favourites.GetDefaultJSONFullFileName).FullName
        Else ' Return MyDocuments
            Return Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
        End If


    End Function

    Private Sub Button1_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectStorageFile.Click


        ' Opens the picker in that folder; FileOk copies the chosen file back into the text box.
        dlgFavJSONFile.InitialDirectory = GetJSONFolderForSelectingFile()
        dlgFavJSONFile.ShowDialog()

    End Sub

    Private Sub txtFavJSFONFIleName_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtFavJSFONFIleName.TextChanged
        ReloadFavourites = True
    End Sub

    Private Sub dlgLogFolderBrowser_HelpRequest(sender As Object, e As EventArgs) Handles dlgLogFolderBrowser.HelpRequest

    End Sub

    Private Sub LinkLabel2_LinkClicked(sender As System.Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel2.LinkClicked
        ' Each click opens a new, modeless tip window.
        Dim frmTip1 As New frmTip
        frmTip1.Show()
    End Sub

    Private Sub chkFavPanelEnabled_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkFavPanelEnabled.CheckedChanged
        ' Re-applies the enabled state of the dependent options whenever the panel checkbox
        ' changes, including during load.
        SetupFields()
    End Sub
End Class
