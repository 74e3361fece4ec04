''' <summary>
''' Tests of the plug-in's logging, run against the shared Logs and General state that PluginTest
''' prepares. WriteLogDebug writes a message to the log file only when its level is at or below
''' DEBUG_LEVEL, while messages also reach the progress window's log, including one written at level
''' 0. SetLogFile falls back to the options dialog when the configured log folder is missing, and
''' then uses the folder typed there. Errors and warnings are counted by an "ERROR:" or "WARNING:"
''' prefix in any case. Each test sets the static counters and levels it relies on, because they
''' persist between calls.
''' </summary>
Public Class LogTests
    Inherits PluginTest

    <Fact>
    Public Sub WriteLogDebugWritesMessagesAtAndBelowTheDebugLevelToTheLogFolder()
        Assert.True(General.SetLogFile("run.log"))
        ' With level 2, messages at levels 1 and 2 reach the file, and the level-3 message does
        ' not.
        Logs.DEBUG_LEVEL = 2

        Logs.WriteLogDebug(1, "level one")
        Logs.WriteLogDebug(2, "level two")
        Logs.WriteLogDebug(3, "level three")

        Dim Lines = IO.File.ReadAllLines(IO.Path.Combine(LogFolder, "run.log"))
        ' Each file line starts with a prefix ending in ": ", which is cut off before comparing.
        Assert.Equal({"level one", "level two"}, Lines.Select(Function(l) l.Substring(l.IndexOf(": ") + 2)))
        Assert.Contains("level two", General.ProgressForm.txtLog.Text)
    End Sub

    <Fact>
    Public Sub SetLogFileAsksForTheOptionsWhenTheLogFolderIsMissingAndUsesTheFolderChosen()
        ' A folder that does not exist makes SetLogFile ask for the options.
        aitextraspi_reuse.My.MySettings.Default.LogFileFolderV2 = IO.Path.Combine(LogFolder, "missing")
        Dim Result As Boolean

        Dim Seen = Answering(Sub() Result = General.SetLogFile("first.log"), Reply(DialogResult.OK),
                             Sub(f)
                                 DirectCast(f, dlgOptions).txtLogFolder.Text = LogFolder
                                 DirectCast(f, dlgOptions).OK_Button.PerformClick()
                             End Sub)

        Assert.EndsWith("Please set up program options, including the log folder.", Seen(0))
        Assert.True(Result)
        Assert.Equal(LogFolder, Logs.LogDir)
    End Sub

    <Fact>
    Public Sub ErrorAndWarningCountsCountMessagesByTheirPrefix()
        ' The counters are static, so they are reset before counting.
        Logs.ErrorCount = 0
        Logs.WarningCount = 0

        Logs.WriteLogDebug(1, "ERROR: one")
        Logs.WriteLogDebug(1, "error: two")
        Logs.WriteLogDebug(1, "WARNING: three")
        ' The prefix must start the message: "An error:" and "Warnings:" do not count.
        Logs.WriteLogDebug(1, "An error: not counted")
        Logs.WriteLogDebug(1, "Warnings: 0")
        Logs.WriteLogDebug(2, "ERROR: above the level")
        ' At level 0 a level-1 message reaches only the window, and is still counted.
        Logs.DEBUG_LEVEL = 0
        Logs.WriteLogDebug(1, "warning: window only")

        ' The two errors counted do not include the level-2 "ERROR:" message.
        Assert.Equal(2, Logs.ErrorCount)
        Assert.Equal(2, Logs.WarningCount)
        Assert.Contains("window only", General.ProgressForm.txtLog.Text)
        ' A level-1 message at level 0 does not reach the default log file.
        Assert.DoesNotContain("window only", IO.File.ReadAllText(IO.Path.Combine(LogFolder, "aitextrapi_reuse.log")))
    End Sub

End Class
