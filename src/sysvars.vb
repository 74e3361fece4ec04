Imports AuthorIT.Extensibility.Application

Module sysvars
    'use consistent variables across all plug-ins in project

    Public APP_ID = "03CA0534-DE76-48C2-A5BE-E2D26DF3BC15"

    Public PLUGIN_VERSION = "2.10.0.0"
    Public APP_NAME = "Author-it Extras Plug-in - Reuse"
    Public APP_SHORT_NAME = "aitextrapi_reuse"
    Public COPYRIGHT_MESSAGE = ""
    ''' <summary>
    ''' How often the Favourites panel refreshes its session token.
    ''' </summary>
    Public RefreshTokenRateInMilliSeconds = 60000

    ''' <summary>
    ''' Resets favourites and the favourites window defaults (kept on top, 420x420 at 0,0). Save
    ''' makes the reset persist across sessions.
    ''' </summary>
    Public Sub ClearPluginSettings()
        With My.Settings
            .Favourites = ""
            .DefFavWindowKeepOnTop = True
            .DefFavWindowSize = New Drawing.Size(420, 420)
            .DefFavWindowLocation = New Drawing.Point(0, 0)
            .Save()
        End With
    End Sub
End Module
