Imports AuthorIT.API

Module CommonAuthorITProcs

    ''' <summary>
    ''' The library's users, as CheckLicence logs them.
    ''' </summary>
    Public Function GetNumberOfActiveUsers(ByVal applicationContext As ApplicationContext) As Integer
        Return applicationContext.GetServiceInstance(Of AuthorIT.API.Services.Library)().GetInformation().ActiveUsers
    End Function

    ''' <summary>
    ''' The company name set up in the library; CheckLicence checks the key against it.
    ''' </summary>
    Public Function GetCompanyName(ByVal applicationContext As ApplicationContext) As String
        Return applicationContext.GetServiceInstance(Of AuthorIT.API.Services.Library)().GetInformation().CompanyName
    End Function

End Module
