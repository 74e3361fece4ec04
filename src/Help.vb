''' <summary>
''' Opens the given help address with whatever program the system associates with it.
''' </summary>
Module Help

    Public AUTHORIT_EDITION = "On Premises"

    Public Sub LaunchHelp(ByVal HelpURL As String, ByVal HelpMessage As String)
        Process.Start(HelpURL)
    End Sub

End Module
