' Each message is appended to the log file at LogDir & strLogFileName, usually echoed to the
' progress form's txtLog box, and checked for an "error:" or "warning:" prefix that bumps the
' shared counters. The write variants differ in whether they add a timestamp and whether they
' touch the screen, while WriteLogDebug filters messages by level. Set LogDir and strLogFileName
' first, call ClearLog to start afresh, and call ShowFinishDialog at the end to report the totals
' gathered in between.
Imports AuthorIT.Extensibility
Imports AuthorIT.Extensibility.Application

Public Module Logs

    Public LogDir As String
    Public DEBUG_LEVEL = 1
    Public ErrorCount As Integer = 0
    Public WarningCount As Integer = 0
    Public strLogFileName As String

    ''' <summary>
    ''' Plain concatenation with no separator added, so LogDir must end with a path separator for
    ''' the file to land inside that folder.
    ''' </summary>
    Function FullLogFileName(ByVal strLogFileName As String)
        FullLogFileName = LogDir & strLogFileName

    End Function

    Public Sub ClearLog()
        If My.Computer.FileSystem.DirectoryExists(LogDir) = False Then
            My.Computer.FileSystem.CreateDirectory(LogDir)
        End If

        ' An earlier log is sent to the Recycle Bin rather than deleted outright; the write
        ' methods recreate the file on their first append.
        If My.Computer.FileSystem.FileExists(FullLogFileName(strLogFileName)) = True Then
            My.Computer.FileSystem.DeleteFile(FullLogFileName(strLogFileName), Microsoft.VisualBasic.FileIO.UIOption.OnlyErrorDialogs, Microsoft.VisualBasic.FileIO.RecycleOption.SendToRecycleBin)
        End If
        ErrorCount = 0
        WarningCount = 0
        General.ProgressForm.txtLog.Text = ""
    End Sub

    ''' <summary>
    ''' A message is written in full when its level is at or below DEBUG_LEVEL, so with DEBUG_LEVEL
    ''' 1, levels 0 and 1 reach file and screen while level 2 is dropped. With DEBUG_LEVEL 0, level
    ''' 1 messages still reach the screen and counters but not the file.
    ''' </summary>
    Public Sub WriteLogDebug(ByVal DebugLevel As Integer, ByVal strText As String)
        If DebugLevel <= DEBUG_LEVEL Then
            WriteLog(strText)
        ElseIf DEBUG_LEVEL = 0 And DebugLevel = 1 Then
            IncrementCounters(strText)
            General.ProgressForm.txtLog.AppendText(Now().ToShortTimeString & vbTab & strText & vbCrLf)

        End If
    End Sub

    Public Sub WriteLogDebugWithException(ByVal DebugLevel As Integer, ByVal strText As String, ByVal ex As Exception)
        If DebugLevel <= DEBUG_LEVEL Then
            WriteLog(strText)
            ' The stack trace becomes a separate entry with its own timestamp; the screen-only
            ' branch below shows just strText.
            WriteLog(ex.StackTrace)
        ElseIf DEBUG_LEVEL = 0 And DebugLevel = 1 Then
            IncrementCounters(strText)
            General.ProgressForm.txtLog.AppendText(Now().ToShortTimeString & vbTab & strText & vbCrLf)

        End If
    End Sub


    Public Sub WriteLog(ByVal strText As String)

        My.Computer.FileSystem.WriteAllText(FullLogFileName(strLogFileName), Now() & ": " & strText & vbCrLf, True)
        IncrementCounters(strText)
        If Not (General.ProgressForm Is Nothing) Then
            General.ProgressForm.txtLog.AppendText(Now().ToShortTimeString & vbTab & strText & vbCrLf)
        End If
    End Sub

    Public Sub WriteLogNoTime(ByVal strText As String)
        My.Computer.FileSystem.WriteAllText(FullLogFileName(strLogFileName), strText & vbCrLf, True)
        IncrementCounters(strText)
        General.ProgressForm.txtLog.AppendText(strText & vbCrLf)
    End Sub

    Public Sub WriteLogNoScreen(ByVal strText As String)
        My.Computer.FileSystem.WriteAllText(FullLogFileName(strLogFileName), Now() & " " & strText & vbCrLf, True)
        IncrementCounters(strText)
    End Sub

    Public Function AppendLog(ByVal strLogText As String, ByVal strAppendText As String) As String

        ' Builds a multi-line string in memory instead of writing to the file; a line break is
        ' added only when text already exists, so the first entry has none.
        If strLogText <> "" Then strLogText = strLogText & vbCrLf
        AppendLog = strLogText & Now() & ": " & strAppendText
        General.ProgressForm.txtLog.AppendText(FullLogFileName(strLogFileName) & vbCrLf)
    End Function

    Public Sub WriteLogNoScrenNoTime(ByVal strText As String)
        My.Computer.FileSystem.WriteAllText(FullLogFileName(strLogFileName), strText & vbCrLf, True)
        IncrementCounters(strText)
    End Sub

    Private Sub IncrementCounters(ByVal strText As String)
        ' Case-insensitive prefix test on the raw text: "ERROR: x" and "Warning: y" count, but "
        ' error:" with a leading space does not, nor does "Number of Errors: 2", so
        ' ShowFinishDialog's own summary lines leave the totals unchanged.
        If Mid(strText, 1, 6).ToLower = "error:" Then
            ErrorCount = ErrorCount + 1
        ElseIf Mid(strText, 1, 8).ToLower = "warning:" Then
            WarningCount = WarningCount + 1
        End If
    End Sub

    Public Sub ShowFinishDialog(ByVal strMessage As String)

        WriteLogDebug(1, "Number of Errors: " & ErrorCount)
        WriteLogDebug(1, "Number of Warnings: " & WarningCount)

        Dim strFinishedMessage
        If strMessage = "" Then
            strFinishedMessage = APP_NAME & " has finished."
        Else
            strFinishedMessage = strMessage
        End If

        strFinishedMessage = strFinishedMessage & vbCrLf & vbCrLf & "Errors: " & ErrorCount & vbCrLf & "Warnings: " & WarningCount
        MsgBox(strFinishedMessage, , APP_NAME)
    End Sub

End Module
