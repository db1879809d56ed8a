' Looks up, stores and purges email destination log entries by sending Job-tagged requests through
' the provider's Execute. Lookups by address come as an exact single match, an exact-match list or
' a similar-match list, and one further lookup goes by email key. Single results are parsed from
' the reply's XML element and lists from its text, with Nothing for a null reply. Save and
' DeleteObsolete do not read the reply.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Email
Imports GartaNia.Fundamentals.Model.Providers

Namespace Model.Providers.WebService.Email
Public Class DestinationLog
    Inherits GartaNia.Fundamentals.Model.Providers.Email.DestinationLog

    Sub New(ByVal provider As Provider)
        MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' Returns the base Provider; every request in this class goes through it.
    ''' </summary>
    Public ReadOnly Property WebServiceProvider As Provider
        Get
            Return Provider
        End Get
    End Property

    ''' <summary>
    ''' Visual Basic names are not case sensitive, so the provider argument hides the Provider
    ''' property inside this method. The request still runs through WebServiceProvider, but the
    ''' result is parsed against the caller's provider.
    ''' </summary>
    Public Overrides Function LoadExactMatch(ByVal provider As GartaNia.Fundamentals.Model.Provider, ByVal emailAddress As String) As Model.Email.DestinationLog
        Dim request As New Provider.Request
        request.Parameters.Add("emailAddress", emailAddress)

        Dim response As Provider.Response = WebServiceProvider.Execute(Job.LoadExactMatchEmailDestinationLog, request)
        If response.ServerReturnedNull Then
            Return Nothing
        Else
            Return Model.Email.DestinationLog.FromXml(provider, response.ToXmlElement)
        End If
    End Function

    ''' <summary>
    ''' As in LoadExactMatch, the caller's provider, not this instance's, supplies the
    ''' DestinationLog member used to parse the list.
    ''' </summary>
    Public Overrides Function LoadSimilarMatches(ByVal provider As GartaNia.Fundamentals.Model.Provider, ByVal emailAddress As String) As GartaNiaObjectList(Of Model.Email.DestinationLog)
        Dim request As New Provider.Request
        request.Parameters.Add("emailAddress", emailAddress)

        Dim response As Provider.Response = WebServiceProvider.Execute(Job.LoadSimilarEmailDestinationLogs, request)
        If response.ServerReturnedNull Then
            Return Nothing
        Else
            Dim list As New GartaNiaObjectList(Of Model.Email.DestinationLog)
            list = GartaNiaObjectList(Of Model.Email.DestinationLog).FromXmlString(provider.DestinationLog, response.ToString)
            Return list
        End If
    End Function

    Public Overrides Sub Save(destinationLog As Model.Email.DestinationLog)
        Dim request As New Provider.Request
        ' The whole entry is serialized to XML text in one parameter; nothing is read back, so the
        ' caller gets no id.
        request.Parameters.Add("destinationLog", destinationLog.ToXmlString)

        WebServiceProvider.Execute(Job.SaveEmailDestinationLog, request)
    End Sub

    ''' <summary>
    ''' Sends the same emailAddress key as LoadExactMatch but a different Job, and returns the
    ''' matches as a list parsed against the caller's provider.
    ''' </summary>
    Public Overrides Function LoadExactMatchList(provider As GartaNia.Fundamentals.Model.Provider, emailAddress As String) As GartaNiaObjectList(Of Model.Email.DestinationLog)
        Dim request As New Provider.Request
        request.Parameters.Add("emailAddress", emailAddress)

        Dim response As Provider.Response = WebServiceProvider.Execute(Job.LoadExactMatchEmailDestinationLogList, request)
        If response.ServerReturnedNull Then
            Return Nothing
        Else
            Dim list As New GartaNiaObjectList(Of Model.Email.DestinationLog)
            list = GartaNiaObjectList(Of Model.Email.DestinationLog).FromXmlString(provider.DestinationLog, response.ToString)
            Return list
        End If
    End Function

    Public Overrides Function LoadByEmailKey(emailKey As String) As Model.Email.DestinationLog
        Dim request As New Provider.Request
        request.Parameters.Add("emailKey", emailKey)

        Dim response As Provider.Response = WebServiceProvider.Execute(Job.LoadEmailDestinationLogByEmailKey, request)
        If response.ServerReturnedNull Then
            Return Nothing
        Else
            ' With no provider argument here, the result is tied to this instance's Provider.
            Return Model.Email.DestinationLog.FromXml(Provider, response.ToXmlElement)
        End If
    End Function

    Public Overrides Sub DeleteObsolete()
        Dim request As New Provider.Request

        ' No parameters are sent, so which entries count as obsolete is not decided in this
        ' method.
        WebServiceProvider.Execute(Job.DeleteObsoleteEmailDestinationLog, request)
    End Sub
End Class
End Namespace
