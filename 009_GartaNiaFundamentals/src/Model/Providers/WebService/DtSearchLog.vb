' Forwards reads and writes of dtSearch logs to the provider. Each method packs its arguments into
' a Provider.Request under named keys and passes it with a Job value to the provider's Execute. It
' then turns the response back into a log object or an Integer. The class keeps no state of its
' own beyond the provider handed to its base constructor.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.dtSearch
Imports GartaNia.Fundamentals.Model.Providers

Namespace Model.Providers.WebService
Public Class DtSearchLog
    Inherits GartaNia.Fundamentals.Model.Providers.DtSearchLog

    Sub New(ByVal provider As Provider)
        MyBase.New(provider)
    End Sub

    Private ReadOnly Property WebServiceProvider As Provider
        Get
            Return Provider
        End Get
    End Property

    Public Overrides Function LoadByObject(ByVal recordId As Integer, ByVal tableId As TableId) As Model.dtSearch.DtSearchLog
        Dim request As New Provider.Request
        request.Parameters.Add("recordId", recordId)
        ' The TableId enum is sent as its Integer value, alongside the record id, so the pair
        ' names the logged object.
        request.Parameters.Add("tableId", CInt(tableId))

        Dim response As Provider.Response = WebServiceProvider.Execute(Job.LoadDtSearchLogByObject, request)
        ' A null reply maps to Nothing; otherwise the reply's XML element is parsed into a log
        ' tied to this provider.
        If response.ServerReturnedNull Then
            Return Nothing
        Else
            Return Model.dtSearch.DtSearchLog.FromXml(Provider, response.ToXmlElement)
        End If
    End Function

    Public Overrides Function Save(dtSearchLog As Model.dtSearch.DtSearchLog) As Integer
        Dim request As New Provider.Request
        request.Parameters.Add("dtSearchLog", dtSearchLog.ToXmlString)

        ' The reply text goes straight through CInt, so it must be numeric text or CInt throws
        ' InvalidCastException.
        Return CInt(WebServiceProvider.Execute(Job.SaveDtSearchLog, request).ToString)
    End Function
End Class
End Namespace
