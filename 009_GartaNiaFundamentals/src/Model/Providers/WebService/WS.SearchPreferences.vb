' Saves and loads search preferences through the web service. Save sends the preferences as XML
' and reads back an integer. GetLastByUserId gets a list limited by a count, and GetById gets one
' record. A null reply gives Nothing, which for Save's Integer result means 0.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Common
Imports GartaNia.Fundamentals.Model


Namespace Model.Providers.WebService
    Public Class SearchPreferences
        Inherits GartaNia.Fundamentals.Model.Providers.Search.SearchPreferences
        Public Sub New(ByVal provider As GartaNia.Fundamentals.Model.Providers.WebService.Provider)
            MyBase.New(provider)
        End Sub

        Public ReadOnly Property WebServiceProvider() As GartaNia.Fundamentals.Model.Providers.WebService.Provider
            Get
                Return DirectCast(Provider, GartaNia.Fundamentals.Model.Providers.WebService.Provider)
            End Get
        End Property

        ''' <summary>
        ''' The parameter name "SearchPref" is capitalized and must match the name the server job
        ''' reads.
        ''' </summary>
        Public Overrides Function Save(ByVal SearchPref As GartaNia.Fundamentals.Model.SearchPreferences) As Integer
            Dim Request As New Provider.Request
            Request.Parameters.Add("SearchPref", SearchPref.ToXmlString())
            Dim response As Provider.Response = WebServiceProvider.Execute(Enums.Job.Search_Preferences_Save, Request)
            If response.ServerReturnedNull Then
                ' Nothing in an Integer function becomes 0, so a null reply looks like id 0.
                Return Nothing
            Else
                ' Numeric reply text is converted to the id; other text throws.
                Return CType(response.ToString, Integer)
            End If
        End Function

        ''' <summary>
        ''' PrefsCount is sent alongside the user id, so the server limits how many records come
        ''' back, for example 5 returns at most the five it picks.
        ''' </summary>
        Public Overrides Function GetLastByUserId(ByVal UserId As Integer, ByVal PrefsCount As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.SearchPreferences)
            Dim Request As New Provider.Request
            Request.Parameters.Add("UserId", UserId)
            Request.Parameters.Add("PrefsCount", PrefsCount)
            Dim response As Provider.Response = WebServiceProvider.Execute(Enums.Job.Search_Preferences_GetLastByUserId, Request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                ' The list is rebuilt with the search preferences provider so each item is bound
                ' to it.
                Return GartaNiaObjectList(Of GartaNia.Fundamentals.Model.SearchPreferences).FromXmlString(DirectCast(Provider.SearchPreferences, ProviderBase(Of GartaNia.Fundamentals.Model.SearchPreferences)), response.ToString)
            End If
        End Function

        Public Overrides Function GetById(ByVal Id As Integer) As GartaNia.Fundamentals.Model.SearchPreferences
            Dim SearchPref As GartaNia.Fundamentals.Model.SearchPreferences = Nothing
            Dim Request As New Provider.Request
            Request.Parameters.Add("id", Id)
            Dim response As Provider.Response = WebServiceProvider.Execute(Enums.Job.Search_Preferences_GetById, Request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                ' One record is rebuilt from the reply's XML element, bound to the current
                ' provider.
                SearchPref = GartaNia.Fundamentals.Model.SearchPreferences.FromXml(Provider, response.ToXmlElement)

                Return SearchPref
            End If
        End Function
    End Class

End Namespace
