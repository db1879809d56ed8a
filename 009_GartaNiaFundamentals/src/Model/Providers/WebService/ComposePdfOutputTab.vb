' Stores and reads output tab definitions for PDF composing through the web service; each
' operation builds a Provider.Request with named parameters and sends it with its matching Job
' value. LoadAll and LoadById answer from the shared offline provider when CacheExists reports a
' cache. Otherwise LoadById fetches the whole list through LoadAll and searches it in memory.
' Sorting can be saved for one tab by id and position, or for a whole serialized list in a single
' request.
Imports GartaNia.Fundamentals.Enums

Namespace Model.Providers.WebService
    Public Class ComposePdfOutputTab
        Inherits Providers.ComposePdfOutputTab

        Public Sub New(ByVal ownerProvider As Provider)
            MyBase.new(ownerProvider)
        End Sub

        Public ReadOnly Property WebServiceProvider As Provider
            Get
                Return CType(Provider, Provider)
            End Get
        End Property

        Public Overrides Function Save(ByVal outputTab As Model.ComposePdfOutputTab) As Integer
            Dim request As New Provider.Request()
            request.Parameters.Add("composePdfOutputTab", outputTab.ToXmlString())
            Dim response = WebServiceProvider.Execute(Job.WebService_ComposePdfOutputTab_Save, request)

            ' The reply text goes through CInt, so non-numeric text throws InvalidCastException.
            Return CInt(response.ToString())
        End Function

        Public Overrides Sub Delete(ByVal composePdfOutputTabId As Integer)
            Dim request As New Provider.Request()
            request.Parameters.Add("composePdfOutputTabId", composePdfOutputTabId)
            WebServiceProvider.Execute(Job.WebService_ComposePdfOutputTab_Delete, request)
        End Sub

        Public Overrides Function LoadById(ByVal composePdfOutputTabId As Integer) As Model.ComposePdfOutputTab
            If CacheExists() Then
                Return SharedOfflineProvider.ComposePdfOutputTab.LoadById(composePdfOutputTabId)
            End If

            ' Without a cache, every tab is fetched and then searched in memory. FirstOrDefault
            ' gives Nothing when no tab has the id, and a null server reply also ends in Nothing.
            Dim tabs = LoadAll()

            If tabs IsNot Nothing Then
                Return tabs.Where(Function(o) o.ComposePdfOutputTabId = composePdfOutputTabId).FirstOrDefault()
            End If

            Return Nothing
        End Function

        Public Overrides Function LoadAll() As GartaNiaObjectList(Of Model.ComposePdfOutputTab)
            If CacheExists() Then
                Return SharedOfflineProvider.ComposePdfOutputTab.LoadAll
            End If

            Dim request As New Provider.Request()
            Dim response = WebServiceProvider.Execute(Job.WebService_ComposePdfOutputTab_LoadAll, request)
            ' A null reply gives Nothing rather than an empty list.
            If response.ServerReturnedNull Then
                Return Nothing
            End If

            Dim list As New GartaNiaObjectList(Of Model.ComposePdfOutputTab)
            Return GartaNiaObjectList(Of Model.ComposePdfOutputTab).FromXmlString(Provider.ComposePdfOutputTab, response.ToString)
        End Function

        Public Overrides Function CheckName(ByVal composePdfOutputTabId As Integer, ByVal name As String) As Boolean
            Dim request As New Provider.Request()
            request.Parameters.Add("composePdfOutputTabId", composePdfOutputTabId)
            request.Parameters.Add("name", name)
            Dim response = WebServiceProvider.Execute(Job.WebService_ComposePdfOutputTab_CheckName, request)
            ' A null reply counts as False.
            If response.ServerReturnedNull Then
                Return False
            End If

            Return CBool(response.ToString())
        End Function

        Public Overrides Sub SaveSorting(ByVal composePdfOutputTabId As Integer, ByVal sorting As Integer)
            Dim request As New Provider.Request()
            request.Parameters.Add("composePdfOutputTabId", composePdfOutputTabId)
            request.Parameters.Add("sorting", sorting)
            WebServiceProvider.Execute(Job.WebService_ComposePdfOutputTab_SaveSorting, request)
        End Sub

        Public Overrides Sub SaveSorting(list As GartaNiaObjectList(Of Model.ComposePdfOutputTab))
            ' A Nothing list sends no request at all, while an empty list is still serialized and
            ' sent with the SaveList job.
            If list Is Nothing Then
                Return
            End If

            Dim request As New Provider.Request()
            request.Parameters.Add("list", list.ToXmlString())
            WebServiceProvider.Execute(Job.WebService_ComposePdfOutputTab_SaveList, request)
        End Sub

    End Class
End Namespace
