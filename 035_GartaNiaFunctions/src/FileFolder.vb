' Builds a company-portal locate URL for a file folder, loading the folder by id through the given
' provider and reading the base URL from the admin settings; either being missing yields an empty
' string.
Imports GartaNia.Fundamentals.Model.Providers.WebService
Imports GartaNia.Fundamentals.Model

Public Class FileFolder

    Public Shared Function GenerateFileFolderPortalLocatorURL(ByVal provider As GartaNia.Fundamentals.Model.Providers.WebService.Provider, ByVal fileFolderID As Integer, Optional ByVal intoHTMLTag As Boolean = False) As String
        Dim folder As GartaNia.Fundamentals.Model.FileFolder = GartaNia.Fundamentals.Model.FileFolder.LoadById(provider, fileFolderID, False)

        If folder Is Nothing Then
            Return ""
        End If
        Dim fileFolderIDStr As String = folder.Id.ToString
        Dim companyPortalBaseURL As String = Settings.AllSettings(Fundamentals.Model.Setting.SettingEnum.CompanyPortalBaseURL).Value.ValueString(Fundamentals.Model.Setting.TypeSetting.AdminSetting)
        If companyPortalBaseURL = "" OrElse companyPortalBaseURL Is Nothing Then
            Return ""
        End If
        ' Both ends of the base lose their slashes so exactly one slash joins it to the path: base
        ' "portal/" and id 42 give "portal/folder/42/locate".
        Dim portalLocatorURL As String = String.Concat(companyPortalBaseURL.Trim("/"c), "/folder/", fileFolderIDStr.Trim, "/locate")

        If intoHTMLTag Then
            ' The same URL serves as both the href and the visible link text, and target='_blank'
            ' opens it in a new window.
            portalLocatorURL = String.Concat("<a target='_blank' href='", portalLocatorURL, "'>", portalLocatorURL, "</a>")
        End If
        Return portalLocatorURL
    End Function

End Class
