' Loads, saves and maintains dtSearch noise lists by sending Job-tagged requests through the
' provider's Execute. The loads return Nothing when the response is flagged ServerReturnedNull. A
' single list is parsed from the reply's XML element, while LoadAll parses a collection from the
' reply text. Save and ClearChangedFlag read an Integer from the reply text, and ReindexByTableId
' sends its request without reading the reply.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.dtSearch
Imports GartaNia.Fundamentals.Model.Providers

Namespace Model.Providers.WebService
Public Class DtSearchNoiseList
    Inherits GartaNia.Fundamentals.Model.Providers.DtSearchNoiseList

    Sub New(ByVal provider As Provider)
        MyBase.New(provider)
    End Sub

    Private ReadOnly Property WebServiceProvider As Provider
        Get
            Return Provider
        End Get
    End Property

    Public Overrides Function LoadByTableId(ByVal tableId As TableId) As Model.dtSearch.DtSearchNoiseList
        Dim request As New Provider.Request
        request.Parameters.Add("tableId", tableId)

        ' A null reply gives Nothing; otherwise one list is built from the reply's XML element and
        ' tied to this provider.
        Dim response As Provider.Response = WebServiceProvider.Execute(Job.LoadDtSearchNoiseListByTableId, request)
        If response.ServerReturnedNull Then
            Return Nothing
        Else
            Return Model.dtSearch.DtSearchNoiseList.FromXml(Provider, response.ToXmlElement)
        End If
    End Function

    Public Overrides Function LoadAll() As GartaNiaObjectList(Of Model.dtSearch.DtSearchNoiseList)
        Dim request As New Provider.Request

        ' An empty request is sent, so no filter is applied on this side.
        Dim response As Provider.Response = WebServiceProvider.Execute(Job.LoadDtSearchNoiseListAll, request)
        If response.ServerReturnedNull Then
            Return Nothing
        Else
            Dim list As New GartaNiaObjectList(Of Model.dtSearch.DtSearchNoiseList)
            ' The collection is parsed from the whole reply text, with the provider's
            ' DtSearchNoiseList member passed to FromXmlString.
            list = GartaNiaObjectList(Of Model.dtSearch.DtSearchNoiseList).FromXmlString(Provider.DtSearchNoiseList, response.ToString)
            Return list
        End If
    End Function

    Public Overrides Function Save(noiseList As Model.dtSearch.DtSearchNoiseList) As Integer
        Dim request As New Provider.Request
        request.Parameters.Add("dtSearchNoiseList", noiseList.ToXmlString)

        ' The list is serialized whole with ToXmlString into one parameter. The reply text is
        ' converted with CInt, which throws InvalidCastException for non-numeric text.
        Return CInt(WebServiceProvider.Execute(Job.SaveDtSearchNoiseList, request).ToString)
    End Function

    Public Overrides Function ClearChangedFlag(ByVal tableId As TableId) As Integer
        Dim request As New Provider.Request
        ' The enum is sent as its Integer value, and the Integer result is read from the reply
        ' text with CInt.
        request.Parameters.Add("tableId", CInt(tableId))

        Return CInt(WebServiceProvider.Execute(Job.ClearChangedFlagDtSearchNoise, request).ToString)
    End Function

    Public Overrides Sub ReindexByTableId(ByVal tableId As TableId)
        Dim request As New Provider.Request
        request.Parameters.Add("tableId", tableId)

        ' The reply is not read; the call is made for its effect alone.
        WebServiceProvider.Execute(Job.ReindexDtSearchNoise, request)

    End Sub
End Class
End Namespace
