Imports AuthorIT.API
Imports AuthorIT.API.Configuration
Imports AuthorIT.Extensibility

''' <summary>
''' What the tests share: a library file each test writes for itself, a logged-in context on it, and
''' an answer to each dialog that the code under test opens.
''' </summary>
Public Module TestLibrary

    ''' <summary>
    ''' Writes a small library (topics 101 and 102, the AutoEmbedTopics variable, styles) with the
    ''' objects, variables and assignments given as JSON list items, and returns its path.
    ''' </summary>
    Public Function WriteLibrary(Optional ByVal Objects As String = "", Optional ByVal Variables As String = "", Optional ByVal Assignments As String = "") As String
        Dim Folder = IO.Path.Combine(IO.Path.GetTempPath(), "reuse-tests-" & Guid.NewGuid.ToString("N"))
        IO.Directory.CreateDirectory(Folder)
        Dim Path = IO.Path.Combine(Folder, "library.json")
        Dim Json = "{'Name':'Test Library','CompanyName':'Test Company','Users':['admin']," &
            "'ParagraphStyles':[{'Id':1,'Description':'Body'},{'Id':2,'Description':'Heading'}]," &
            "'CharacterStyles':[{'Id':11,'Description':'Code'}],'DefaultParagraphStyle':1," &
            "'Objects':[{'ObjectId':101,'ObjectType':'Topic','Description':'First','Text':'<Text><p id=\""2\"">First text</p></Text>'}," &
            "{'ObjectId':102,'ObjectType':'Topic','Description':'Second','Text':'<Text><p id=\""1\"">Second text</p></Text>'}" & If(Objects = "", "", "," & Objects) & "]," &
            "'Variables':[{'VariableId':1,'Name':'AutoEmbedTopics','VariableType':'Text'}" & If(Variables = "", "", "," & Variables) & "]," &
            "'Assignments':[" & Assignments & "]}"
        IO.File.WriteAllText(Path, Json.Replace("'", """"))
        Return Path
    End Function

    Public Function Configs(ByVal Path As String) As LibraryConfigurationList
        Return New LibraryConfigurationList(New JetLibraryConfiguration("MainLibrary", Path))
    End Function

    ''' <summary>
    ''' A context logged in to the library, as each command makes one.
    ''' </summary>
    Public Function LoggedIn(ByVal Path As String) As ApplicationContext
        Dim Context As New ApplicationContext(Configs(Path))
        Context.GetServiceInstance(Of Services.Authentication)().Login("MainLibrary", "admin", "")
        Return Context
    End Function

    Public Function Args(ByVal Path As String, ParamArray Selected As Integer()) As AuthoritEventArgs
        Dim e As New AuthoritEventArgs With {.LibraryPath = Path, .Username = "admin", .Password = ""}
        e.SelectedObjectIDs.AddRange(Selected)
        Return e
    End Function

    ''' <summary>
    ''' Answers the dialogs that open while Action runs, in order: each answer is called with the
    ''' open modal form (a message box or one of the plug-in's dialogs) and closes it. Returns the
    ''' titles and texts of the forms answered.
    ''' </summary>
    Public Function Answering(ByVal Action As Action, ParamArray Answers As Action(Of Form)()) As List(Of String)
        Dim Seen As New List(Of String)
        Dim Pending As New Queue(Of Action(Of Form))(Answers)
        Dim Ticker As New Timer With {.Interval = 100}
        AddHandler Ticker.Tick, Sub()
                                    Dim Dialog = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f.Modal AndAlso f.Visible)
                                    If Dialog Is Nothing Then Return
                                    Seen.Add(Dialog.Text & ": " & String.Join(" ", Dialog.Controls.Cast(Of Control)().Select(Function(c) c.Text)))
                                    If Pending.Count > 0 Then
                                        Pending.Dequeue()(Dialog)
                                    Else
                                        Dialog.DialogResult = DialogResult.Cancel
                                    End If
                                End Sub
        Ticker.Start()
        Try
            Action()
        Finally
            Ticker.Stop()
        End Try
        Return Seen
    End Function

    Public Function Reply(ByVal Result As DialogResult) As Action(Of Form)
        Return Sub(f) f.DialogResult = Result
    End Function

End Module

''' <summary>
''' Starts each test with the log in a scratch folder and a new progress window, as a command does
''' before its checks.
''' </summary>
Public MustInherit Class PluginTest
    Protected ReadOnly LogFolder As String = IO.Path.Combine(IO.Path.GetTempPath(), "reuse-logs-" & Guid.NewGuid.ToString("N"))

    Protected Sub New()
        IO.Directory.CreateDirectory(LogFolder)
        aitextraspi_reuse.My.MySettings.Default.LogFileFolderV2 = LogFolder
        Logs.DEBUG_LEVEL = 1
        General.ProgressForm = New frmProgress
        General.SetLogFile("aitextrapi_reuse.log")
    End Sub
End Class
