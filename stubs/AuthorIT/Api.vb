' Stand-in for the host's API entry points (AuthorIT.API, AuthorIT.API.Configuration), written for
' this project so that the plug-in builds and runs without the host. It is not the host's code; see
' README.

Namespace AuthorIT.API.Configuration

    Public MustInherit Class LibraryConfigurationBase
        Friend ReadOnly Property LibraryAlias As String

        Protected Sub New(libraryAlias As String)
            Me.LibraryAlias = libraryAlias
        End Sub
    End Class

    ''' <summary>
    ''' A library kept in a file. In this stand-in the file is the JSON that LibraryFile reads.
    ''' </summary>
    Public Class JetLibraryConfiguration
        Inherits LibraryConfigurationBase
        Friend ReadOnly Property Path As String

        Public Sub New(libraryAlias As String, path As String)
            MyBase.New(libraryAlias)
            Me.Path = path
        End Sub
    End Class

    ''' <summary>
    ''' A library on SQL Server. This stand-in opens no server, so a login to it fails.
    ''' </summary>
    Public Class SqlServerLibraryConfiguration
        Inherits LibraryConfigurationBase

        Public Sub New(libraryAlias As String, server As String, database As String, Optional user As String = Nothing, Optional password As String = Nothing)
            MyBase.New(libraryAlias)
        End Sub
    End Class

    Public Class LibraryConfigurationList
        Friend ReadOnly Property Items As New List(Of LibraryConfigurationBase)

        Public Sub New(ParamArray configurations As LibraryConfigurationBase())
            Items.AddRange(configurations)
        End Sub
    End Class

End Namespace

Namespace AuthorIT.API

    ''' <summary>
    ''' Holds the configured libraries and the session, and hands out services that work on the
    ''' library of the session.
    ''' </summary>
    Public Class ApplicationContext
        Friend ReadOnly Property Libraries As Configuration.LibraryConfigurationList
        ''' <summary>
        ''' The library logged in to; Nothing when logged out.
        ''' </summary>
        Friend Property Session As Configuration.JetLibraryConfiguration

        Public Sub New(libraries As Configuration.LibraryConfigurationList)
            Me.Libraries = libraries
        End Sub

        Public Function GetServiceInstance(Of T As {Services.ServiceBase, New})() As T
            Dim service As New T
            service.Context = Me
            Return service
        End Function

        Friend ReadOnly Property LibraryPath As String
            Get
                If Session Is Nothing Then Throw New InvalidOperationException("Not logged in to a library.")
                Return Session.Path
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Stand-in for the host's licence check: it refuses every key and reports a trial. No key,
    ''' setting or date makes it pass.
    ''' </summary>
    Public Class Licence
        Public Property KeyEncrypted As String

        Public Sub New(key As String, licenceFolder As String)
            KeyEncrypted = key
        End Sub

        Public Function IsValidKey(companyName As String) As Boolean
            Return False
        End Function

        Public ReadOnly Property IsTrial As Boolean
            Get
                Return True
            End Get
        End Property
    End Class

    Public Module Licensing
        ''' <summary>
        ''' The folder where licences of the logged-in library are kept: the library file's folder.
        ''' </summary>
        Public Function GetLicenceFolder(context As ApplicationContext) As String
            Return IO.Path.GetDirectoryName(IO.Path.GetFullPath(context.LibraryPath))
        End Function
    End Module

End Namespace
