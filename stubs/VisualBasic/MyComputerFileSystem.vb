' Stand-in for one member of Visual Basic's run-time library, written for this project and compiled
' into the plug-in: My.Computer.FileSystem.DeleteFile with RecycleOption.SendToRecycleBin throws
' DirectoryNotFoundException under Mono, and Logs.ClearLog needs it. This one sends the file to the
' desktop's trash folder (the freedesktop.org layout under XDG_DATA_HOME). The other members that the
' plug-in calls hand on to Visual Basic's own. See README.
Imports Microsoft.VisualBasic.FileIO

Namespace My

    Partial Friend Class MyComputer
        Public Shadows ReadOnly Property FileSystem As New TrashFileSystem
    End Class

    Friend Class TrashFileSystem

        Public Function DirectoryExists(ByVal directory As String) As Boolean
            Return Microsoft.VisualBasic.FileIO.FileSystem.DirectoryExists(directory)
        End Function

        Public Function FileExists(ByVal file As String) As Boolean
            Return Microsoft.VisualBasic.FileIO.FileSystem.FileExists(file)
        End Function

        Public Sub CreateDirectory(ByVal directory As String)
            Microsoft.VisualBasic.FileIO.FileSystem.CreateDirectory(directory)
        End Sub

        Public Sub WriteAllText(ByVal file As String, ByVal text As String, ByVal append As Boolean)
            Microsoft.VisualBasic.FileIO.FileSystem.WriteAllText(file, text, append)
        End Sub

        Public Sub DeleteFile(ByVal file As String, ByVal showUI As UIOption, ByVal recycle As RecycleOption)
            If recycle = RecycleOption.DeletePermanently Then
                Microsoft.VisualBasic.FileIO.FileSystem.DeleteFile(file, showUI, recycle)
                Return
            End If
            Dim DataHome = Environment.GetEnvironmentVariable("XDG_DATA_HOME")
            If String.IsNullOrEmpty(DataHome) Then DataHome = IO.Path.Combine(Environment.GetEnvironmentVariable("HOME"), ".local", "share")
            Dim Trash = IO.Path.Combine(DataHome, "Trash")
            IO.Directory.CreateDirectory(IO.Path.Combine(Trash, "files"))
            IO.Directory.CreateDirectory(IO.Path.Combine(Trash, "info"))
            Dim FullPath = IO.Path.GetFullPath(file)
            Dim TrashName = IO.Path.GetFileName(FullPath)
            Dim Number = 1
            While IO.File.Exists(IO.Path.Combine(Trash, "info", TrashName & ".trashinfo"))
                Number += 1
                TrashName = IO.Path.GetFileNameWithoutExtension(FullPath) & "." & Number & IO.Path.GetExtension(FullPath)
            End While
            IO.File.WriteAllText(IO.Path.Combine(Trash, "info", TrashName & ".trashinfo"),
                "[Trash Info]" & vbLf & "Path=" & Uri.EscapeUriString(FullPath) & vbLf & "DeletionDate=" & Now.ToString("yyyy-MM-ddTHH:mm:ss") & vbLf)
            IO.File.Move(FullPath, IO.Path.Combine(Trash, "files", TrashName))
        End Sub

    End Class

End Namespace
