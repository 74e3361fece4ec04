Imports AuthorIT.API

''' <summary>
''' Keeps a window's library session open: the window calls ReAuthenitcateIfNessary on a timer and
''' before it uses the library.
''' </summary>
Public Class AuthoritAuthentication

    Private authService As AuthorIT.API.Services.Authentication
    Private libraryAlias As String
    Private Username As String
    Private Password As String

    Public Sub New(ByVal context As ApplicationContext, ByVal authService As AuthorIT.API.Services.Authentication, ByVal libraryAlias As String, ByVal Username As String, ByVal Password As String)
        Me.authService = authService
        Me.libraryAlias = libraryAlias
        Me.Username = Username
        Me.Password = Password
    End Sub

    ''' <summary>
    ''' Refreshes the session. When it has ended, logs in again and hands the new login back in
    ''' response.
    ''' </summary>
    Public Sub ReAuthenitcateIfNessary(ByRef response As AuthorIT.API.Dto.LoginResponse)
        Try
            authService.RefreshToken()
        Catch ex As Exception
            WriteLogDebug(2, "Session ended (" & ex.Message & "). Logging in again.")
            response = authService.Login(libraryAlias, Username, Password)
        End Try
    End Sub

End Class
