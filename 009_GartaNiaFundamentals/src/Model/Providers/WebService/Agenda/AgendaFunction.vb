' Supplies agenda functions from a remote service, with reads redirected to SharedOfflineProvider
' whenever CacheExists is true. Without that cache, LoadAll fetches the whole list in one service
' call and LoadById filters that list locally, so LoadById depends on LoadAll. Save, Delete, InUse
' and CheckName never consult the cache: each builds its own request and sends it through the
' web-service provider's Execute. The Boolean replies of the two checks are parsed from text.
Imports GartaNia.Fundamentals.Model.Providers.WebService
Imports System.Linq
Namespace Model.Providers.Webservice.Agenda
    Public Class AgendaFunction
        Inherits GartaNia.Fundamentals.Model.Providers.Agenda.AgendaFunction

        Public Sub New(ByVal provider As GartaNia.Fundamentals.Model.Providers.WebService.Provider)
            MyBase.New(provider)
        End Sub

        Private ReadOnly Property WebServiceProvider As GartaNia.Fundamentals.Model.Providers.WebService.Provider
            Get
                Return CType(Provider, GartaNia.Fundamentals.Model.Providers.WebService.Provider)
            End Get
        End Property

        Public Overrides Function LoadAll() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Agenda.AgendaFunction)
            ' When CacheExists is true, the offline provider answers and no service request is
            ' made.
            If CacheExists Then
                Return SharedOfflineProvider.AgendaFunction.LoadAll()
            Else
                Dim request = New GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request()
                Dim response = WebServiceProvider.Execute(Enums.Job.GartaNia_Fundamentals_Provider_AgendaFunction_LoadAll, request)
                If response.ServerReturnedNull Then
                    Return Nothing
                Else
                    ' The reply is read as an XML element and turned into a list by ListFromXml,
                    ' with this provider attached to the items.
                    Return GartaNia.Fundamentals.Model.Agenda.AgendaFunction.ListFromXml(Provider, response.ToXmlElement)
                End If
            End If
        End Function

        Public Overrides Function LoadById(ByVal functionId As Integer) As GartaNia.Fundamentals.Model.Agenda.AgendaFunction
            If CacheExists Then
                Return SharedOfflineProvider.AgendaFunction.LoadById(functionId)
            Else
                ' Downloads the full list and picks the first item whose Id matches; no match or a
                ' null list gives Nothing. Each lookup therefore costs one complete LoadAll round
                ' trip.
                Dim allAgendaFunctions = LoadAll()
                If allAgendaFunctions IsNot Nothing Then
                    Return allAgendaFunctions.Where(Function(o) o.Id = functionId).FirstOrDefault
                Else
                    Return Nothing
                End If
            End If
        End Function

        Public Overrides Function Save(ByVal agendaFunction As GartaNia.Fundamentals.Model.Agenda.AgendaFunction) As Integer
            Dim request = New GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request()
            request.Parameters.Add("agendaFunction", agendaFunction.ToXmlString)
            ' The reply text is converted to Integer on return, e.g. "7" becomes 7.
            Return WebServiceProvider.Execute(Enums.Job.GartaNia_Fundamentals_Provider_AgendaFunction_Save, request).ToString()
        End Function

        Public Overrides Sub Delete(ByVal functionId As Integer)
            Dim request = New GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request()
            request.Parameters.Add("functionId", functionId)
            WebServiceProvider.Execute(Enums.Job.GartaNia_Fundamentals_Provider_AgendaFunction_Delete, request)
        End Sub

        Public Overrides Function InUse(ByVal functionId As Integer) As Boolean
            Dim request = New GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request()
            request.Parameters.Add("functionId", functionId)
            Dim response = WebServiceProvider.Execute(Enums.Job.GartaNia_Fundamentals_Provider_AgendaFunction_InUse, request)
            If response.ServerReturnedNull Then
                Return False
            Else
                ' CBool parses reply text such as "True" or "False"; text it cannot convert raises
                ' InvalidCastException, while a null reply yields False.
                Return CBool(response.ToString())
            End If
        End Function

        ''' <summary>
        ''' Sends both the id and the proposed name; the reply is parsed the same way as in InUse,
        ''' so a null reply gives False.
        ''' </summary>
        Public Overrides Function CheckName(ByVal functionId As Integer, ByVal name As String) As Boolean
            Dim request = New GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request()
            request.Parameters.Add("functionId", functionId)
            request.Parameters.Add("name", name)
            Dim response = WebServiceProvider.Execute(Enums.Job.GartaNia_Fundamentals_Provider_AgendaFunction_CheckName, request)
            If response.ServerReturnedNull Then
                Return False
            Else
                Return CBool(response.ToString())
            End If
        End Function
    End Class
End Namespace
