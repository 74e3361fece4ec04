' Stand-in host program, written for this project: it does the host's part for the plug-in and no
' more. It is not the host; see README.
'
' Usage: StandInHost.exe LIBRARY-FILE
' It creates the proxy and the plug-in, lists the commands that the plug-in registered, and runs the
' chosen one with the library file, the user and the selected object IDs typed in its window. What the
' plug-in asks of the host (text to insert at the cursor, objects to refresh) is shown in its log.
Imports AuthorIT.Extensibility

Public Class Host
    Inherits Form

    Private ReadOnly Proxy As New AitApplicationProxy()
    Private ReadOnly Plugin As aitextraspi_reuse.aitextrapi_reuse
    Private ReadOnly LibraryPath As String
    Private ReadOnly lstCommands As New ListBox With {.Dock = DockStyle.Top, .Height = 200}
    Private ReadOnly txtSelected As New TextBox With {.Dock = DockStyle.Top}
    Private ReadOnly txtUser As New TextBox With {.Dock = DockStyle.Top, .Text = "admin"}
    Private ReadOnly txtPassword As New TextBox With {.Dock = DockStyle.Top, .UseSystemPasswordChar = True}
    Private WithEvents btnRun As New Button With {.Dock = DockStyle.Top, .Text = "Run command"}
    Private ReadOnly txtHostLog As New TextBox With {.Dock = DockStyle.Fill, .Multiline = True, .ReadOnly = True, .ScrollBars = ScrollBars.Vertical}

    <STAThread>
    Shared Sub Main(ByVal args As String())
        If args.Length < 1 Then
            MsgBox("Usage: StandInHost.exe LIBRARY-FILE", MsgBoxStyle.Exclamation, "Stand-in host")
            Return
        End If
        Application.EnableVisualStyles()
        Application.Run(New Host(IO.Path.GetFullPath(args(0))))
    End Sub

    Sub New(ByVal LibraryPath As String)
        Me.LibraryPath = LibraryPath
        AddHandler Proxy.TextInserted, Sub(a) HostLog("InsertText: " & a.ObjectType.ToString & " " & a.ObjectID & If(a.TopicPaste, " pasted as text", "") & If(a.Text Is Nothing, "", " text " & a.Text))
        AddHandler Proxy.ObjectRefreshed, Sub(a) HostLog("RefreshObject: " & a.ObjectID & " (" & a.Reason.ToString & ")")
        Plugin = New aitextraspi_reuse.aitextrapi_reuse(Proxy)

        Text = "Stand-in host - " & LibraryPath
        Size = New Size(700, 600)
        For Each Registered In Proxy.ToolbarButtons
            lstCommands.Items.Add(New CommandItem With {.Args = Registered, .Label = "Toolbar: " & Registered.PluginName})
        Next
        For Each Registered In Proxy.ContextMenuCommands
            lstCommands.Items.Add(New CommandItem With {.Args = Registered, .Label = "Context menu: " & Registered.PluginName})
        Next
        Controls.AddRange(New Control() {txtHostLog, btnRun, txtPassword, New Label With {.Dock = DockStyle.Top, .Text = "Password:"},
            txtUser, New Label With {.Dock = DockStyle.Top, .Text = "User name:"},
            txtSelected, New Label With {.Dock = DockStyle.Top, .Text = "Selected object IDs (comma separated):"},
            lstCommands, New Label With {.Dock = DockStyle.Top, .Text = "Commands registered by the plug-in:"}})
    End Sub

    Private Sub HostLog(ByVal Line As String)
        txtHostLog.AppendText(Line & vbCrLf)
    End Sub

    ''' <summary>
    ''' Runs the chosen command as the host does: a context-menu command only for a selection that
    ''' meets its limits.
    ''' </summary>
    Private Sub btnRun_Click(sender As Object, e As EventArgs) Handles btnRun.Click
        Dim Chosen = TryCast(lstCommands.SelectedItem, CommandItem)
        If Chosen Is Nothing Then Return
        Dim Args As New AuthoritEventArgs With {.LibraryPath = LibraryPath, .Username = txtUser.Text, .Password = txtPassword.Text}
        For Each Code In txtSelected.Text.Split(","c).Select(Function(s) s.Trim()).Where(Function(s) s <> "")
            Args.SelectedObjectIDs.Add(CInt(Code))
        Next
        Dim Menu = TryCast(Chosen.Args, ContextMenuAddArgs)
        If Menu IsNot Nothing AndAlso (Args.SelectedObjectIDs.Count < Menu.SelectedObjectsMin OrElse (Menu.SelectedObjectsMax > 0 AndAlso Args.SelectedObjectIDs.Count > Menu.SelectedObjectsMax)) Then
            HostLog(Chosen.Label & " needs between " & Menu.SelectedObjectsMin & " and " & If(Menu.SelectedObjectsMax > 0, Menu.SelectedObjectsMax.ToString, "any number of") & " selected objects.")
            Return
        End If
        HostLog("Running " & Chosen.Label)
        Chosen.Args.OnClick.Invoke(Me, Args)
    End Sub

    Private Class CommandItem
        Public Args As PluginAddArgs
        Public Label As String
        Public Overrides Function ToString() As String
            Return Label
        End Function
    End Class

End Class
