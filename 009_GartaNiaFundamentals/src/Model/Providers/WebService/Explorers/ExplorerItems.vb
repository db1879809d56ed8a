' Loads the items shown under one explorer node through the provider's Execute. LoadByParent
' copies all seventeen arguments into a single request, each under its own name, and runs
' LoadExplorerItemsByParent. It parses the reply's XML element into one ExplorerItems object, or
' returns Nothing for a null reply.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Explorers
Imports GartaNia.Fundamentals.Model.Providers

Namespace Model.Providers.WebService.Explorers
Public Class ExplorerItems
    Inherits GartaNia.Fundamentals.Model.Providers.Explorers.ExplorerItems

    Sub New(ByVal provider As Provider)
        MyBase.New(provider)
    End Sub

    Private ReadOnly Property WebServiceProvider As Provider
        Get
            Return Provider
        End Get
    End Property

    ''' <summary>
    ''' None of the flags, view ids or formats are acted on here; they are only forwarded. A new
    ''' input must therefore be added both to the signature and as a request entry.
    ''' </summary>
    Public Overrides Function LoadByParent(parentId As Integer, parentType As NodeType, documentViewId As Integer, fileViewId As Integer, nextNodeId As Integer, nextNodeType As NodeType, isOffline As Boolean, logAction As Boolean, loadOnlyPublishedTemplates As Boolean, isOpenedFromFavouriteTab As Boolean, isRootForOfflineFolder As Boolean, shortCutId As Integer, explorerViewId As Integer, dateFormat As String, timeFormat As String, localOffsetHoursSummer As Integer, localOffsetHoursWinter As Integer) As Model.Explorers.ExplorerItems

        Dim request As New Provider.Request
        request.Parameters.Add("parentId", parentId)
        ' parentType and nextNodeType are added as NodeType values, without CInt.
        request.Parameters.Add("parentType", parentType)
        request.Parameters.Add("documentViewId", documentViewId)
        request.Parameters.Add("fileViewId", fileViewId)
        request.Parameters.Add("nextNodeId", nextNodeId)
        request.Parameters.Add("nextNodeType", nextNodeType)
        request.Parameters.Add("isOffline", isOffline)
        request.Parameters.Add("logAction", logAction)
        request.Parameters.Add("loadOnlyPublishedTemplates", loadOnlyPublishedTemplates)
        request.Parameters.Add("isOpenedFromFavouriteTab", isOpenedFromFavouriteTab)
        request.Parameters.Add("isRootForOfflineFolder", isRootForOfflineFolder)
        request.Parameters.Add("shortCutId", shortCutId)
        request.Parameters.Add("explorerViewId", explorerViewId)
        ' The formats go as strings, and the two offsets go as separate Integers. For example,
        ' summer 2 and winter 1 are both sent unchanged, and nothing here picks between them.
        request.Parameters.Add("dateFormat", dateFormat)
        request.Parameters.Add("timeFormat", timeFormat)
        request.Parameters.Add("localOffsetHoursSummer", localOffsetHoursSummer)
        request.Parameters.Add("localOffsetHoursWinter", localOffsetHoursWinter)


        Dim response As Provider.Response = WebServiceProvider.Execute(Job.LoadExplorerItemsByParent, request)
        If response.ServerReturnedNull Then
            Return Nothing
        Else
            ' The result is built from a single XML element, not from a list.
            Return Model.Explorers.ExplorerItems.FromXml(Provider, response.ToXmlElement)
        End If
    End Function
End Class
End Namespace
