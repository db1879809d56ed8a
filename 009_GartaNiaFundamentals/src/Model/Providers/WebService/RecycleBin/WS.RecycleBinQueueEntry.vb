' Sends recycle-bin queue entry operations to the remote service and turns the replies back into
' local values. Each method puts its arguments into a request as named parameters and runs one job
' through the web service provider. It then converts the reply text into an integer, a Boolean, a
' single queue entry or a list. The provider passed to the constructor is shared by all methods
' and is reached through WebServiceProvider. A null reply becomes Nothing for object and list
' results and False for the two Boolean checks. No method depends on another having been called
' first.
Imports GartaNia.Fundamentals.Common
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model


Namespace Model.Providers.WebService.RecycleBin

    ''' <summary>
    ''' Web service version of the recycle-bin queue entry provider; every override is one round
    ''' trip to the server with no local caching.
    ''' </summary>
    Public Class QueueEntry
        Inherits GartaNia.Fundamentals.Model.Providers.RecycleBin.QueueEntry
        ''' <summary>
        ''' The constructor only accepts the web service provider, so the cast in WebServiceProvider
        ''' succeeds for instances built here.
        ''' </summary>
        Sub New(ByVal provider As GartaNia.Fundamentals.Model.Providers.WebService.Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' Get webservice provider.
        ''' </summary>
        ''' <value>The web service provider.</value>
        Public ReadOnly Property WebServiceProvider() As Provider
            Get
                ' Casts the inherited Provider back to the web service type so that Execute is
                ' available; with any other provider type this would throw InvalidCastException.
                Return CType(Provider, Provider)
            End Get
        End Property

        ''' <summary>
        ''' Save the queue entry.
        ''' </summary>
        Public Overrides Function Save(ByVal queueEntry As GartaNia.Fundamentals.Model.RecycleBin.QueueEntry, Optional ByVal deletedDocumentsIds As String = "") As Integer
            Dim Request As New Provider.Request
            ' The entry travels as its XML string form, and the server rebuilds the object from
            ' it.
            Request.Parameters.Add("queueEntry", queueEntry.ToXmlString())
            Request.Parameters.Add("deletedDocumentsIds", deletedDocumentsIds)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.RecycleBinQueueEntrySave, Request)
            If response.ServerReturnedNull Then
                ' Returning Nothing from an Integer function yields 0, so callers see 0 when the
                ' server sends back null.
                Return Nothing
            Else
                ' The reply text must be numeric, for example "42" becomes 42; other text makes
                ' CInt throw.
                Return CInt(response.ToString)
            End If
        End Function

        Public Overrides Function LoadAll(ByVal type As Model.RecycleBin.QueueEntry.QueueEntryType, ByVal status As Model.RecycleBin.QueueEntry.QueueEntryStatus) As GartaNiaObjectList(Of Model.RecycleBin.QueueEntry)
            Dim Request As New Provider.Request
            ' Enum values are sent as their underlying integers, so the server must use the same
            ' numbering.
            Request.Parameters.Add("type", CInt(type))
            Request.Parameters.Add("status", CInt(status))
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.RecycleBinQueueEntryLoadAll, Request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Dim dnList As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.RecycleBin.QueueEntry)
                ' Each entry in the list is built with the recycle-bin queue entry provider, so
                ' the loaded entries are bound to this provider chain.
                Return GartaNiaObjectList(Of GartaNia.Fundamentals.Model.RecycleBin.QueueEntry).FromXmlString(DirectCast(Provider.RecycleBinQueueEntry, ProviderBase(Of GartaNia.Fundamentals.Model.RecycleBin.QueueEntry)), response.ToString)
            End If
        End Function

        Public Overrides Function LoadDocumentIdList(ByVal id As Integer, ByVal lastDocumentId As Integer) As GartaNiaObjectList(Of Integer)
            Dim Request As New Provider.Request
            Request.Parameters.Add("id", id)
            Request.Parameters.Add("lastDocumentId", lastDocumentId)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.RecycleBinQueueEntryLoadDocumentIdList, Request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Dim dnList As New GartaNiaObjectList(Of Integer)
                ' The integer list is parsed straight from the reply XML; no provider is needed
                ' for plain integers.
                Return GartaNiaObjectList(Of Integer).FromXmlString(response.ToString)
            End If
        End Function

        Public Overrides Function LoadDocumentIdListDeletedFromRecycleBin(id As Integer, lastDocumentId As Integer) As GartaNiaObjectList(Of Integer)
            Dim Request As New Provider.Request
            Request.Parameters.Add("id", id)
            Request.Parameters.Add("lastDocumentId", lastDocumentId)
            ' Same parameters as LoadDocumentIdList but a different job, so only the server
            ' decides which ids each call returns.
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.RecycleBinQueueEntryLoadDocumentIdListDeletedFromRecycleBin, Request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Dim dnList As New GartaNiaObjectList(Of Integer)
                Return GartaNiaObjectList(Of Integer).FromXmlString(response.ToString)
            End If
        End Function

        Public Overrides Function DeleteDocumentFromRecycleBinQueue(ByVal documentId As Integer) As Boolean
            Dim Request As New Provider.Request
            Request.Parameters.Add("documentId", documentId)
            ' The response is not read, so the method returns True whenever Execute returns
            ' without throwing.
            WebServiceProvider.Execute(Job.RecycleBinQueueEntryDeleteDocumentFromRecycleBinQueue, Request)

            Return True
        End Function

        Public Overrides Function LoadById(ByVal id As Integer) As Model.RecycleBin.QueueEntry
            Dim Request As New Provider.Request
            Request.Parameters.Add("id", id)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.RecycleBinQueueEntryLoadById, Request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                ' Rebuilds a single entry from the reply's XML element, bound to the current
                ' provider.
                Return GartaNia.Fundamentals.Model.RecycleBin.QueueEntry.FromXml(Provider, response.ToXmlElement)
            End If
        End Function

        Public Overrides Function AllDocumentsInDeletionQueue(documentIDsList As String) As Boolean
            Dim Request As New Provider.Request
            Request.Parameters.Add("documentIDsList", documentIDsList)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.RecycleBinQueueEntryLoadAllDocumentsInDeletionQueue, Request)
            If response.ServerReturnedNull Then
                ' A null reply is read as "not all documents are queued".
                Return False
            Else
                ' CBool accepts Boolean text such as "True" or numeric text such as "1"; any other
                ' text throws.
                Return CBool(response.ToString)
            End If
        End Function

        Public Overrides Function AllDocumentsAreDeletedFromRB(documentIDsList As String) As Boolean
            Dim Request As New Provider.Request
            Request.Parameters.Add("documentIDsList", documentIDsList)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.RecycleBinQueueEntryAllDocumentsAreDeletedFromRB, Request)
            If response.ServerReturnedNull Then
                Return False
            Else
                ' Same conversion rules as AllDocumentsInDeletionQueue; a null reply is taken as
                ' False.
                Return CBool(response.ToString)
            End If
        End Function

    End Class
End Namespace
