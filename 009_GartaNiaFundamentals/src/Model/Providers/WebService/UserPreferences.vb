' Sends user preference requests to the web service: each implemented method packs its arguments
' into a Provider.Request, runs Execute with a Job value, and parses the reply as XML or as an
' integer, passing the provider along. A ServerReturnedNull reply maps to Nothing or 0. Save may
' call Execute twice on the same request when the server assigns a new Id to task or workflow
' studio preferences. LoadByUserIdNew logs a reply it cannot parse instead of throwing.
Imports System.Runtime.CompilerServices
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Providers

Namespace Model.Providers.WebService
Public Class UserPreferences
    Inherits Providers.Preferences.UserPreferences

    Sub New(provider As Provider)
        MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' Casts the inherited Provider to the web service type; an object built with another provider
    ''' type makes this throw InvalidCastException.
    ''' </summary>
    Public ReadOnly Property WebServiceProvider As Provider
        Get
            Return CType(Me.Provider, Provider)
        End Get
    End Property

    Public Overrides Function LoadLocationHistory(IdList As String, nodeTypeList As String) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Nodes.NodeBase)
        Dim request As New Provider.Request
        ' Both lists are passed on as the given strings, with their format left to the service,
        ' and the reply is parsed into NodeBase objects through Provider.NodeBase.
        request.Parameters.Add("IdList", IdList)
        request.Parameters.Add("nodeTypeList", nodeTypeList)

        Dim response As Provider.Response = WebServiceProvider.Execute(Job.LoadLastUsedNodesForAUser, request)
        If response.ServerReturnedNull Then
            Return Nothing
        End If

        Return GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Nodes.NodeBase).FromXmlString(Me.Provider.NodeBase, response.ToString())
    End Function

    Public Overrides Function LoadByUserIdNew(userId As Integer, type As GartaNia.Fundamentals.Model.Preferences.UserPreferencesEnum) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Preferences.UserPreferences)
        Dim request As New Provider.Request
        request.Parameters.Add("userId", userId)
        request.Parameters.Add("type", type)

        Dim response As Provider.Response = WebServiceProvider.Execute(Job.LoadPreferencesByUserIdNew, request)
        If response.ServerReturnedNull Then
            Return Nothing
        Else
            ' A reply that fails to parse is caught here, so the caller receives Nothing, the same
            ' as for a null reply, instead of an exception.
            Try
                Return GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Preferences.UserPreferences).FromXmlString(Me.Provider.UserPreferences, response.ToString())
            Catch ex As Exception
                ' The message records the userId, the type and the current stack trace, and the
                ' original exception is kept as the inner exception of the one that is logged.
                Dim msg = $"96933 - Debug: LoadByUserIdNew: userId: {userId}, type: {type.ToString}{vbCrLf}{Environment.StackTrace}"
                Dim sendException = New Exception(msg, ex)
                GartaNia.Fundamentals.Model.Log.LogException.LogFromServer(Me.Provider, sendException, True)
            End Try
        End If
        Return Nothing
    End Function

    Public Overrides Function Save(preference As GartaNia.Fundamentals.Model.Preferences.UserPreferences) As Integer
        Dim request As New Provider.Request
        request.Parameters.Add("preference", preference.ToXmlString)

        Dim response As Provider.Response = WebServiceProvider.Execute(Job.Save_PreferencesPerUser, request)
        If response.ServerReturnedNull Then
            Return 0
        Else
            ' Task and workflow studio preferences (their xml carries the Id, read back over the record's) are saved a second time when the server replies with a different
            ' Id, so the serialized preference it stores carries that Id. The second call's
            ' response is not read.
            If preference.Type = GartaNia.Fundamentals.Model.Preferences.UserPreferencesEnum.TaskPreferences OrElse preference.Type = GartaNia.Fundamentals.Model.Preferences.UserPreferencesEnum.WorkflowStudio Then
                ' Example: a new preference with Id 0 whose save is answered with "17" takes Id
                ' 17, is repacked and sent again, and 17 is returned.
                If preference.Id <> CType(response.ToString(), Integer) Then
                    preference.Id = CType(response.ToString(), Integer)
                    ' PackXml runs after the Id change and before ToXmlString, so the second
                    ' request carries xml built from the updated record.
                    preference.PackXml()
                    request.Parameters.Add("preference", preference.ToXmlString)
                    WebServiceProvider.Execute(Job.Save_PreferencesPerUser, request)
                End If
            End If
            ' Other preference types, or a reply matching the current Id, return the first reply
            ' converted to Integer.
            Return CType(response.ToString(), Integer)
        End If
    End Function

    Public Overrides Function LoadRecognitionPreferences() As GartaNia.Fundamentals.Model.Preferences.RecognitionPreferences
        Throw New NotImplementedException("LoadRecognitionPreferences")
    End Function

    Public Overrides Function LoadGenericRecognitionPreferences() As GartaNia.Fundamentals.Model.Preferences.GenericRecognitionPreferences
        Throw New NotImplementedException("LoadGenericRecognitionPreferences")
    End Function

    Public Overrides Function LoadLorsaDexRecognitionPreferences() As GartaNia.Fundamentals.Model.Preferences.LorsaDexRecognitionPreferences
        Throw New NotImplementedException("LoadLorsaDexRecognitionPreferences")
    End Function

    Public Overrides Function LoadBJRecognitionPreferences() As GartaNia.Fundamentals.Model.Preferences.BJRecognitionPreferences
        Throw New NotImplementedException("LoadBJRecognitionPreferences")
    End Function

    Public Overrides Function LoadAllByUserId(userId As Integer) As GartaNiaDictionary(Of GartaNia.Fundamentals.Model.Preferences.UserPreferencesEnum, GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Preferences.UserPreferences))
        Dim request As New Provider.Request
        request.Parameters.Add("userId", userId)

        Dim response As Provider.Response = WebServiceProvider.Execute(Job.LoadAllByUserId, request)
        If response.ServerReturnedNull Then
            Return Nothing
        End If

        ' The reply becomes a dictionary keyed by preference type, with each entry a list of
        ' preferences; FromXmlStringNew takes the string before the provider, the reverse of
        ' FromXmlString's order.
        Return GartaNiaDictionary(Of GartaNia.Fundamentals.Model.Preferences.UserPreferencesEnum, GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Preferences.UserPreferences)).FromXmlStringNew(response.ToString(), Me.Provider)
    End Function

    Public Overrides Function GetAllApplicationPreferences() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Preferences.UserPreferences)
        Throw New NotImplementedException("GetAllApplicationPreferences  is not implemented in Model.Providers.Offline.UserPreferences")
    End Function

End Class
End Namespace
