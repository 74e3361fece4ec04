''' <summary>
''' Collects the options for embedding topics: a paragraph style, whether to separate paragraphs,
''' and whether to append the topic ID in a character style. On load, the two style combo boxes are
''' bound to FormParaStyles and FormCharStyles, so the caller must fill those dictionaries before
''' showing the form, and the last choices are restored from My.Settings. OK validates the entries,
''' asks the user to confirm that topic text will be overwritten, saves the choices and shows the
''' shared ProgressForm from the General module. Cancel only hides the form.
''' </summary>
Public Class frmAutoEmbedTopics

    ''' <summary>
    ''' Paragraph styles, keyed by integer ID with the display name as the value. Load binds them to
    ''' cmbUseStyle, and the chosen Key is what gets saved to DefUseStyle.
    ''' </summary>
    Public FormParaStyles As Dictionary(Of Integer, String)
    ''' <summary>
    ''' Character styles bound to cmbAppendStyle in the same Key/Value way; the chosen Key is saved
    ''' to DefAppendStyle.
    ''' </summary>
    Public FormCharStyles As Dictionary(Of Integer, String)

    '-------------------------------------------------------------------------------
    'HISTORY:		2013.02.14	Created
    '-------------------------------------------------------------------------------
    Private Sub btnOK_Click(ByVal sender As System.Object, _
                ByVal e As System.EventArgs) Handles btnOK.Click
        '-------------------------------------------------------------------------------
        'PURPOSE:       Saves the settings and shows the progress window
        'PARAMETERS:    Nil
        'RETURNS:       Nil
        'HISTORY:	    2013.02.14  Created
        '-------------------------------------------------------------------------------
        Dim bOK As Boolean
        Dim bChecked As Boolean

        ' ValidateForm also asks the overwrite confirmation, so answering No arrives here as
        ' False, exactly like a missing style.
        bOK = ValidateForm()
        If bOK Then
            If chkSepParas.Checked = True Then
                bChecked = True
            Else
                bChecked = False
            End If
            My.Settings.DefSepParas = bChecked
            ' SelectedValue is the dictionary Key, the integer style ID, because ValueMember is
            ' "Key"; the display name is not stored.
            My.Settings.DefUseStyle = cmbUseStyle.SelectedValue

            If chkAppendTopicID.Checked = True Then
                bChecked = True
            Else
                bChecked = False
            End If
            My.Settings.DefAppendTopicID = bChecked
            My.Settings.DefAppendStyle = cmbAppendStyle.SelectedValue

            'User values are saved between sessions.
            My.Settings.Save()
            ' Close stays disabled while processing runs; CheckLicence in General re-enables it if
            ' the user cancels the licence dialog.
            ProgressForm.btnClose.Enabled = False
            ProgressForm.Show()
            ProgressForm.Focus()
            Exit Sub
        End If
        ' Resetting DialogResult to None stops a result assigned to the button from closing a
        ' modal dialog, so the user can correct the entries.
        Me.DialogResult = DialogResult.None
        Exit Sub

    End Sub

    '-------------------------------------------------------------------------------
    'HISTORY:		2013.02.14	Created
    '-------------------------------------------------------------------------------
    Private Function ValidateForm() As Boolean
        '-------------------------------------------------------------------------------
        'PURPOSE:       Validates form entries. 
        'PARAMETERS:    Nil
        'RETURNS:       True/false
        'HISTORY:	    2013.02.14  Created
        '-------------------------------------------------------------------------------
        Dim bOK As Boolean

        ' Starts False so that every early Exit Function below returns False without further
        ' assignment.
        bOK = False

        If cmbUseStyle.Text = "" Then 'error checking
            MsgBox("Style must be specified.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
            Exit Function
        End If
        ' The append style is required only when Append Topic ID is ticked; for example, an
        ' unticked box with an empty combo passes.
        If chkAppendTopicID.Checked And cmbAppendStyle.Text = "" Then 'error checking
            MsgBox("Append Topic ID Style must be specified.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
            Exit Function
        End If

        ' Last gate before saving: only a Yes answer sets bOK, so No behaves the same as a
        ' validation failure.
        If MsgBox("Process topics and embed topics? ALL TOPIC TEXT WILL BE OVERWRITTEN.", MsgBoxStyle.Exclamation _
                                    Or MsgBoxStyle.YesNo, sysvars.APP_NAME) = MsgBoxResult.Yes Then
            bOK = True
        End If

        ValidateForm = bOK

    End Function

    Private Sub frmAutoEmbedTopics_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '-------------------------------------------------------------------------------
        'PURPOSE:       Initialises form on load.
        'HISTORY:	    2013.02.13  Created
        '-------------------------------------------------------------------------------

        'Build combo boxes from the available styles
        cmbUseStyle.DataSource = New BindingSource(FormParaStyles, Nothing)
        cmbUseStyle.ValueMember = "Key"
        cmbUseStyle.DisplayMember = "Value"

        ' Bound the same way as cmbUseStyle, so its SelectedValue is the integer key of
        ' FormCharStyles.
        cmbAppendStyle.DataSource = New BindingSource(FormCharStyles, Nothing)
        cmbAppendStyle.ValueMember = "Key"
        cmbAppendStyle.DisplayMember = "Value"

        'This combo list stays constantly active, so do not toggle with checkboxes.
        cmbUseStyle.Enabled = True

        'Separate settings now.
        If My.Settings.DefSepParas = True Then
            chkSepParas.Checked = True
        Else
            chkSepParas.Checked = False
        End If

        If My.Settings.DefAppendTopicID = True Then
            chkAppendTopicID.Checked = True
        Else
            chkAppendTopicID.Checked = False
        End If

        ' Must come after DataSource and ValueMember are set, because SelectedValue is matched
        ' against each item's Key.
        cmbUseStyle.SelectedValue = My.Settings.DefUseStyle
        cmbAppendStyle.SelectedValue = My.Settings.DefAppendStyle

        ' Runs once after the checkboxes are restored, so that cmbAppendStyle's enabled state
        ' matches the loaded DefAppendTopicID.
        SetFormElements()

    End Sub

    ''' <summary>
    ''' Hides rather than closes, so the form instance and its style dictionaries stay available to
    ''' be shown again.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, _
                    ByVal e As System.EventArgs) Handles btnCancel.Click
        '-------------------------------------------------------------------------------
        'PURPOSE:       User clicked cancel 
        'HISTORY:		2007.03.26	Created
        '-------------------------------------------------------------------------------

        Me.Hide()

    End Sub

    ''' <summary>
    ''' Only cmbAppendStyle is toggled here; cmbUseStyle is always enabled in Load because a
    ''' paragraph style is always required.
    ''' </summary>
    Private Sub SetFormElements()
        '-------------------------------------------------------------------------------
        'PURPOSE:       Enables elements on form, depending on tickbox statuses. 
        'HISTORY:	    2013.02.14  Created
        '-------------------------------------------------------------------------------

        If chkAppendTopicID.Checked = True Then
            cmbAppendStyle.Enabled = True
        Else
            cmbAppendStyle.Enabled = False
        End If

    End Sub

    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        '-------------------------------------------------------------------------------
        'PURPOSE:       Launch Help
        'HISTORY:		2013.02.14  Created
        '-------------------------------------------------------------------------------
        Help.LaunchHelp(CommonSysVars.HELP_URL & "aitextrapi-replacestyles", "")
    End Sub

    Private Sub cmbAppendStyle_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbAppendStyle.SelectedIndexChanged

    End Sub

    Private Sub chkSepParas_CheckedChanged(sender As Object, e As EventArgs) Handles chkSepParas.CheckedChanged

        SetFormElements()

    End Sub

    ''' <summary>
    ''' Re-evaluates the enabled state each time the box is ticked or cleared, so the append style
    ''' combo follows it.
    ''' </summary>
    Private Sub chkAppendTopicID_CheckedChanged(sender As Object, e As EventArgs) Handles chkAppendTopicID.CheckedChanged

        SetFormElements()

    End Sub

    Private Sub Label2_Click(sender As Object, e As EventArgs)

    End Sub
End Class
