Imports AuthorIT.API
Module General
    ''' <summary>
    ''' Shared form instances. ProgressForm must exist before btnOK_Click or CheckLicence
    ''' touches its Close button.
    ''' </summary>
    Public ProgressForm As frmProgress
    Public OptionsForm As dlgOptions
    Public HelpForm As frmHelp

    Public Function LogPluginInformation() As Boolean
        '-------------------------------------------------------------------------------
        'PURPOSE:       Writes Plugin Diagnostic Information to the Log file
        'PARAMETERS:    Nil
        'RETURNS:       True/False 
        'HISTORY:	    2013.01.01 - Created
        '-------------------------------------------------------------------------------


        Dim bOK As Boolean
        ' Starts True; each failed check below clears it, but every information line is still
        ' logged first.
        bOK = True

        Logs.WriteLogDebug(1, "Logging to: " & Logs.FullLogFileName(Logs.strLogFileName))

        Logs.WriteLogDebug(1, "Plugin Name: " & sysvars.APP_NAME)
        Logs.WriteLogDebug(1, "Build Date: " & CommonSysVars.BUILD_DATE)
        Logs.WriteLogDebug(1, "Plugin Version Number: " & sysvars.PLUGIN_VERSION)
        Logs.WriteLogDebug(1, "Base Version Number: " & CommonSysVars.BASE_VERSION)
        Logs.WriteLogDebug(1, "Author-it Edition: " & Help.AUTHORIT_EDITION)
        Logs.WriteLogDebug(1, "Compiled for Cloud?: " & CommonSysVars.CLOUD_VERSION)
        Logs.WriteLogDebug(1, CommonSysVars.COPYRIGHT)

        Logs.WriteLogDebug(1, sysvars.COPYRIGHT_MESSAGE)


        'Double-check that on-prem and cloud versions have been properly compiled....

        If (CommonSysVars.CLOUD_VERSION And Help.AUTHORIT_EDITION = "On Premises") _
                                    Or (Not CommonSysVars.CLOUD_VERSION And Help.AUTHORIT_EDITION = "Cloud") Then
            ' The build flag and the running edition must agree. A cloud build inside an
            ' on-premises edition fails, and so does the reverse.
            Logs.WriteLogDebug(1, "ERROR: COMPILATION ERROR. Cloud and On Premises modules mismatch.")
            bOK = False
        End If

        'Check Author-it Version, to see if it is compatible.
        If CheckAuthorItVersion() = False Then
            ' A host version mismatch also makes the whole result False.
            bOK = False
        End If

        LogPluginInformation = bOK

    End Function

    Public Sub UpgradeSettings()
        '-------------------------------------------------------------------------------
        'PURPOSE:       Sub to upgrade all User settings - done after upgrade of Plugin.
        'PARAMETERS:    Nil
        'RETURNS:       Nil
        'HISTORY:	    2014.02.16  Created		
        '-------------------------------------------------------------------------------

        If My.Settings.UpgradeSettings = True Then
            ' Copies user settings over from the previous plug-in version, then reloads them.
            ' The flag is cleared and saved so later starts skip this step.
            My.Settings.Upgrade()
            My.Settings.Reload()
            My.Settings.UpgradeSettings = False
            My.Settings.Save()

        End If

    End Sub

    Function SetLogFile(LogFileName As String) As Boolean
        '-------------------------------------------------------------------------------
        'PURPOSE:       Establishes the Log files. If cannot access the log file folder
        '               from Global settings, then displays a messagebox to the
        '               user and passes control to dlgOptions Form..
        'PARAMETERS:    LogFileName
        'RETURNS:       True/False
        'HISTORY:
        '               2014.02.16  Created
        '				2010.02.18	Adapted for the Author-it plugins
        '				2010.02.12	Created
        '-------------------------------------------------------------------------------
        Dim bOK As Boolean
        Dim strLogFileFolder As String

        bOK = True
        strLogFileFolder = ""

        ' An empty setting means no log folder has been stored yet.
        If My.Settings.LogFileFolderV2 = "" Then
            'Hmmm, they have not run dlgOptions Form yet. Use the default drive if Cloud
            If CommonSysVars.CLOUD_VERSION Then
                ' Cloud builds default to X:\ and save it, so later runs take the Else branch.
                My.Settings.LogFileFolderV2 = "X:\"
                My.Settings.Save()
                strLogFileFolder = My.Settings.LogFileFolderV2
            Else
                ' A missing registry value gives an empty folder, which fails the directory
                ' check below.
                strLogFileFolder = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\SOFTWARE\Author-it Software\Author-it\5.0\Library", "LogsLocation", "")
            End If
        Else
            strLogFileFolder = My.Settings.LogFileFolderV2
        End If

        If Not My.Computer.FileSystem.DirectoryExists(strLogFileFolder) Then
            'Failed to get value from user settings or the registry or has wrong directory.
            OptionsForm = New dlgOptions
            MsgBox("Please set up program options, including the log folder.", MsgBoxStyle.Critical, sysvars.APP_NAME)
            ' Shown modally, so the user finishes the options before the check below runs.
            OptionsForm.ShowDialog()
            strLogFileFolder = My.Settings.LogFileFolderV2
        End If

        ' An empty or absent folder returns False and leaves the Logs settings unchanged.
        If (strLogFileFolder = "") Or (Not My.Computer.FileSystem.DirectoryExists(strLogFileFolder)) Then
            bOK = False
        Else
            Logs.LogDir = strLogFileFolder        'set Logs.LogDir to Authorit 5 location
            ' Keeps exactly one backslash between the folder and the file name. For example,
            ' "C:\Logs\" plus "run.log" and "C:\Logs" plus "\run.log" both join to
            ' "C:\Logs\run.log".
            If Mid(Logs.LogDir, Len(Logs.LogDir), 1) = "\" Then
                Logs.strLogFileName = LogFileName 'Set Logs.strLogFileName
            Else
                Logs.strLogFileName = "\" & LogFileName
            End If
        End If

        SetLogFile = bOK

    End Function


    ''' <summary>
    ''' The Favourites panel's form: LogFileName without its ".log", so the panel writes to the same
    ''' log as the commands.
    ''' </summary>
    Function SetLogFile(LogFileName As String, e As AuthorIT.Extensibility.AuthoritEventArgs) As Boolean
        Return SetLogFile(LogFileName & ".log")
    End Function


    Function CheckLicence(applicationContext As ApplicationContext, ByRef ApplicationLicence As AuthorIT.API.Licence) As Boolean
        '-------------------------------------------------------------------------------
        'HISTORY:		2010.02.12 Created
        '               2010.02.18 ApplicationLicence is now ByRef
        '               2013.01.09 ApplicationLicence.KeyEncrypted = My.Settings.Key
        '-------------------------------------------------------------------------------
        Dim iNoOfUsers As Integer
        Dim dlg As dlgLicence
        Dim sCoName As String
        Dim sDomainName As String


        dlg = New dlgLicence
        iNoOfUsers = CommonAuthorITProcs.GetNumberOfActiveUsers(applicationContext)
        sCoName = (CommonAuthorITProcs.GetCompanyName(applicationContext))
        sDomainName = UCase(Environment.UserDomainName)

        Logs.WriteLogDebug(1, "Number of Active Users: " & iNoOfUsers & " (includes users in groups)")
        Logs.WriteLogDebug(1, "Company Name (in Administrator): " & sCoName)
        Logs.WriteLogDebug(1, "Domain Name: " & sDomainName)

        ' Loops until the key is valid for the company name. Each retry reads the key only
        ' from My.Settings.Key, so a new key must reach that setting to end the loop.
        Do While Not ApplicationLicence.IsValidKey(sCoName)
            Logs.WriteLogDebug(1, "ERROR: Invalid Licence")
            MsgBox("ERROR: Invalid Licence", MsgBoxStyle.Exclamation, sysvars.APP_NAME)

            ' Cancel returns False and re-enables the progress window's Close button so the
            ' user can dismiss it.
            If dlg.ShowDialog = Windows.Forms.DialogResult.Cancel Then
                CheckLicence = False
                ProgressForm.btnClose.Enabled = True
                Exit Function
            End If
            ApplicationLicence.KeyEncrypted = My.Settings.Key
        Loop


        CheckLicence = True

    End Function


    Public Function CheckAuthorItVersion() As Boolean
        '-------------------------------------------------------------------------------
        'PURPOSE:       Checks the Author-it version. This is useful, as some APIs
        '               will not centre on the current editor.
        'PARAMETERS:    Nil
        'RETURNS:       True/False 
        'HISTORY:	    2013.02.25 - Created
        '-------------------------------------------------------------------------------
        Dim CurrentProcess As Process
        Dim aitModule As ProcessModule

        Dim strAITFileName As String

        Dim AITFileInfo As FileVersionInfo
        Dim bOK As Boolean

        bOK = False

        CurrentProcess = Process.GetCurrentProcess

        ' Finds the host executable among the modules loaded in this process.
        For Each aitModule In CurrentProcess.Modules
            strAITFileName = aitModule.FileName

            If InStr(strAITFileName, "Authorit.exe") <> 0 Then
                AITFileInfo = FileVersionInfo.GetVersionInfo(strAITFileName)
                Logs.WriteLogDebug(1, "Author-it Version: " & AITFileInfo.ProductVersion)
                Logs.WriteLogDebug(1, "This plug-in is for Author-it Version: " & CommonSysVars.AIT_ITIL_VERSION & " (" & CommonSysVars.AIT_VERSION & ")")

                'Minor version numbers (e.g. 8780) are ignored by the next statement
                If AITFileInfo.ProductVersion.StartsWith(CommonSysVars.AIT_VERSION) Then
                    ' This is a prefix match, so any trailing build number after AIT_VERSION
                    ' is accepted.
                    bOK = True
                    CheckAuthorItVersion = bOK
                    Exit Function
                Else
                    ' The first module whose path contains Authorit.exe decides the result; no
                    ' later modules are checked.
                    Logs.WriteLogDebug(1, "Incompatible plug-in version for this version of Author-it.")
                    bOK = False
                    CheckAuthorItVersion = bOK
                    Exit Function
                End If
            End If
        Next

        ' Reached only when no loaded module matches; the function then returns False.
        Logs.WriteLogDebug(1, "ERROR: Could not get Author-it version number.")

        CheckAuthorItVersion = bOK

    End Function


    Public Function IsBrinevanPC() As Boolean
        '-------------------------------------------------------------------------------
        'PURPOSE:       Convenience function switching off code for development on my PC
        'PARAMETERS:    Nil
        'RETURNS:       True/False 
        'HISTORY:	    2009.01.01 - Created
        '-------------------------------------------------------------------------------

        'This is for convenience in testing root links and reuse links, so that full file path for
        'reused / linked items uses the branch for that root, rather than the default branch
        'for the developer's PC

        IsBrinevanPC = (UCase(Environment.UserDomainName) = "DEVPC001")

    End Function


    ''' <summary>
    ''' Uses the primary screen's working area. A form whose right edge passes its width, or
    ''' whose top passes its height, moves to (0, 0). For example, with a width of 1920 and
    ''' Right at 2000, the form goes to the origin. Forms off the left or top edge are not
    ''' moved.
    ''' </summary>
    Public Sub PutFormOnScreen(ThisForm As Form)
        '-------------------------------------------------------------------------------
        'Purpose: Put Form Back on Screen
        '-------------------------------------------------------------------------------

        Dim sSize As Size

        'First test ensures that when screen set to High dpi, the dialog is still on the screen

        With My.Computer.Screen
            sSize = .WorkingArea.Size

            If ThisForm.Right > sSize.Width Then 'form is off screen to right
                ThisForm.Location = New Point(0, 0)
            End If
            If ThisForm.Top > sSize.Height Then ' form is off screen to bottom (unlikely)
                ThisForm.Location = New Point(0, 0)
            End If

        End With

    End Sub

End Module
