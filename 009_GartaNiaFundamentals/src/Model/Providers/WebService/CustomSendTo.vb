' Forwards custom send-to items to web-service jobs: delete, save, load all, load by item type,
' and load grouped by type for the current user. It keeps no cache. Each call builds a Request,
' runs one CustomSendTo job and turns the reply text into an Integer, a list or a dictionary. A
' null server reply gives Nothing from every load.
Imports GartaNia.Fundamentals.Model.Providers.WebService
Imports GartaNia.Fundamentals.Enums

Namespace Model.Providers.WebService


    Public Class CustomSendTo
        Inherits Model.Providers.CustomSendTo

        Sub New(provider As GartaNia.Fundamentals.Model.Providers.WebService.Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' This accessor is private, unlike the public one in the currency providers, so only this
        ''' class reaches Execute through it.
        ''' </summary>
        Private ReadOnly Property WebServiceProvider As GartaNia.Fundamentals.Model.Providers.WebService.Provider
            Get
                Return Provider
            End Get
        End Property

        Public Overrides Function Delete(id As Integer) As Integer
            Dim request As New GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request
            request.Parameters.Add("id", id)

            Dim response = WebServiceProvider.Execute(Job.CustomSendTo_Command_Delete, request)

            ' The reply text is converted to Integer by implicit conversion, so a non-numeric
            ' reply throws InvalidCastException.
            Return response.ToString
        End Function


        Public Overrides Function LoadAll() As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Model.CustomSendTo)
            Dim request As New GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request

            Dim response = WebServiceProvider.Execute(Job.CustomSendTo_Command_LoadAll, request)

            If response.ServerReturnedNull Then
                Return Nothing
            End If

            Dim toReturn As New GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Model.CustomSendTo)
            ' Parsed with Provider.CustomSendTo as the item factory, the same one LoadByTypeId
            ' uses.
            Return GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Model.CustomSendTo).FromXmlString(Provider.CustomSendTo, response.ToString)
        End Function

        Public Overrides Function LoadByTypeId(ByVal typeId As Model.CustomSendTo.ItemType) As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Model.CustomSendTo)
            Dim request As New GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request
            ' The enum is sent as its underlying integer value.
            request.Parameters.Add("typeId", CInt(typeId))

            Dim response = WebServiceProvider.Execute(Job.CustomSendTo_Command_LoadByTypeId, request)

            If response.ServerReturnedNull Then
                Return Nothing
            End If

            Dim toReturn As New GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Model.CustomSendTo)
            Return GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Model.CustomSendTo).FromXmlString(Provider.CustomSendTo, response.ToString)
        End Function

        Public Overrides Function Save(customSendTo As Model.CustomSendTo) As Integer
            Dim request As New GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request
            ' The parameter key is CustomSendTo with a capital C, unlike the lower-case keys the
            ' other methods use.
            request.Parameters.Add("CustomSendTo", customSendTo.ToXmlString)

            Dim response = WebServiceProvider.Execute(Job.CustomSendTo_Command_Save, request)

            ' Uses the same implicit Integer conversion as Delete.
            Return response.ToString
        End Function

        Public Overrides Function LoadAllByCurrentUserId() As GartaNia.Fundamentals.Model.GartaNiaDictionary(Of Model.CustomSendTo.ItemType, GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Model.CustomSendTo))
            ' No user id is sent, so the server decides which user's items are returned.
            Dim request As New GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request

            Dim response = WebServiceProvider.Execute(Job.CustomSendTo_Command_LoadAllByCurrentUserId, request)

            If response.ServerReturnedNull Then
                Return Nothing
            End If

            ' The reply is parsed into a dictionary keyed by ItemType, with one list per type, by
            ' FromXmlStringNew, which takes the text first and the provider second, the reverse of
            ' the list parser's order.
            Return GartaNia.Fundamentals.Model.GartaNiaDictionary(Of Model.CustomSendTo.ItemType, GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Model.CustomSendTo)).FromXmlStringNew(response.ToString, Provider)

        End Function
    End Class
End Namespace
