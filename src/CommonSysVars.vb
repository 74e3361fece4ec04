Module CommonSysVars
    'Build information shared by the plug-ins, written to the log by LogPluginInformation.

    Public BUILD_DATE = "2026-12-15"
    Public BASE_VERSION = "2.10.0.0"
    ''' <summary>
    ''' This is the on-premises build (Help.AUTHORIT_EDITION); LogPluginInformation fails a mismatch.
    ''' </summary>
    Public CLOUD_VERSION = False
    Public COPYRIGHT = "Copyright (c) the plug-in's authors."
    ''' <summary>
    ''' CheckAuthorItVersion accepts a host whose product version starts with AIT_VERSION.
    ''' </summary>
    Public AIT_ITIL_VERSION = "6"
    Public AIT_VERSION = "6."
    ''' <summary>
    ''' Help pages are appended to it, as in HELP_URL &amp; "aitextrapi-favourites".
    ''' </summary>
    Public HELP_URL = "https://help.example.com/"

End Module
