' Forwards custom time periods to web-service jobs for loading, saving, deleting and name checks,
' and keeps no local cache. Each method packs its arguments into a Request and runs one
' CustomTimePeriod job. The reply is then converted: lists come from its text with
' Provider.CustomTimePeriod as the item factory, single periods from its XML element, and ids or
' flags from implicit conversion of the text.
Imports GartaNia.Fundamentals.Model.Providers.Utilities
Imports GartaNia.Fundamentals.Model.Providers.WebService
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model

Namespace Model.Providers.WebService


    Public Class CustomTimePeriod
        Inherits Model.Providers.CustomTimePeriod

        Sub New(provider As GartaNia.Fundamentals.Model.Providers.WebService.Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' This accessor is private, so code outside the class reaches the provider only through
        ''' the inherited member.
        ''' </summary>
        Private ReadOnly Property WebServiceProvider As GartaNia.Fundamentals.Model.Providers.WebService.Provider
            Get
                Return Provider
            End Get
        End Property

        Public Overrides Function LoadAll(loadOnlyEnabledItems As Boolean) As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Model.CustomTimePeriod)
            Dim request As New Provider.Request
            ' The flag is sent unchanged, so filtering to enabled items happens on the server.
            request.Parameters.Add("loadOnlyEnabledItems", loadOnlyEnabledItems)

            Dim response = WebServiceProvider.Execute(Job.CustomTimePeriod_Command_LoadAll, request)

            ' A null reply gives Nothing rather than an empty list.
            If response.ServerReturnedNull Then
                Return Nothing
            End If

            Dim toReturn As New GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Model.CustomTimePeriod)
            Return GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Model.CustomTimePeriod).FromXmlString(Provider.CustomTimePeriod, response.ToString)
        End Function

        Public Overrides Function Save(customTimePeriod As Model.CustomTimePeriod) As Integer
            Dim request As New Provider.Request
            request.Parameters.Add("customTimePeriod", customTimePeriod.ToXmlString)

            Dim response = WebServiceProvider.Execute(Job.CustomTimePeriod_Command_Save, request)

            ' A non-numeric reply throws InvalidCastException during the implicit conversion to
            ' Integer.
            Return response.ToString
        End Function


        Public Overrides Function Delete(customTimePeriodId As Integer) As Integer
            Dim request As New Provider.Request
            request.Parameters.Add("customTimePeriodId", customTimePeriodId)

            Dim response = WebServiceProvider.Execute(Job.CustomTimePeriod_Command_Delete, request)

            ' Delete also returns the reply converted to Integer, so it fails the same way on a
            ' non-numeric reply.
            Return response.ToString
        End Function


        Public Overrides Function LoadByName(name As String) As Model.CustomTimePeriod
            Dim request As New Provider.Request
            request.Parameters.Add("name", name)

            Dim response = WebServiceProvider.Execute(Job.CustomTimePeriod_Command_LoadByName, request)

            ' Both single loads return Nothing on a null reply and otherwise build the period from
            ' the reply's XML element.
            If response.ServerReturnedNull Then
                Return Nothing
            End If

            Return GartaNia.Fundamentals.Model.CustomTimePeriod.FromXml(Provider, response.ToXmlElement)
        End Function

        Public Overrides Function LoadById(id As Integer) As Model.CustomTimePeriod
            Dim request As New Provider.Request
            ' The id is sent under the plain key id.
            request.Parameters.Add("id", id)

            Dim response = WebServiceProvider.Execute(Job.CustomTimePeriod_Command_LoadById, request)

            If response.ServerReturnedNull Then
                Return Nothing
            End If

            Return GartaNia.Fundamentals.Model.CustomTimePeriod.FromXml(Provider, response.ToXmlElement)
        End Function

        Public Overrides Function CheckName(name As String) As Boolean

            Dim request As New Provider.Request
            request.Parameters.Add("name", name)

            Dim response = WebServiceProvider.Execute(Job.CustomTimePeriod_Command_CheckName, request)

            ' The reply text is converted to Boolean: True, False or a number convert, with
            ' nonzero giving True, and anything else throws InvalidCastException.
            Return response.ToString
        End Function
    End Class
End Namespace
