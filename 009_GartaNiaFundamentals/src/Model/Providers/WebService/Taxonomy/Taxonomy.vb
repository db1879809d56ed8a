' Implements the taxonomy item and taxonomy type storage operations by sending each call to the
' server as a remote job instead of touching storage directly. Every method builds a
' Provider.Request, adds named parameters, and calls Execute on the WebServiceProvider property
' with the matching Job value. List results are rebuilt from the response text through
' GartaNiaObjectList.FromXmlString. Single items are built with FromXml from the response element,
' and scalar results are converted from the response text. Neither class keeps state of its own
' beyond the provider handed to the base constructor, so calls do not depend on each other on this
' side.
Imports System.ServiceModel
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Providers.WebService

Namespace Model.Providers.WebService.Taxonomy
    ''' <summary>
    ''' Web-service variant of the taxonomy item provider, where each override sends one
    ''' Job.Taxonomy_* value. The keys given to Parameters.Add form the request sent with that job,
    ''' so renaming a key changes what the server receives.
    ''' </summary>
    Public Class Item
        Inherits Model.Providers.Taxonomy.Item

        ''' <summary>
        ''' Hands the provider to the base constructor; WebServiceProvider later reads it back
        ''' through the inherited Provider member.
        ''' </summary>
        Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' Returns the inherited Provider member, typed as Provider so that Execute can be called
        ''' on it; every request in this class is sent through here.
        ''' </summary>
        Public ReadOnly Property WebServiceProvider As Provider
            Get
                Return provider
            End Get
        End Property

        Public Overrides Sub Save(item As Model.HierachyItems.Taxonomy.Item, recordId As Integer, tableId As TableId)
            Throw New Exception("Not implemented")
        End Sub

        ''' <summary>
        ''' Links the journal item to one record of the given table; nothing is read from the
        ''' response.
        ''' </summary>
        Public Overrides Sub Save(journalItemId As Integer, recordId As Integer, tableId As TableId)
            Dim request As New Provider.Request()
            request.Parameters.Add("journalItemId", journalItemId)
            request.Parameters.Add("recordId", recordId)
            ' tableId is added as the enum value itself, while LoadByParentId and SaveList convert
            ' their enums with CInt first.
            request.Parameters.Add("tableId", tableId)

            WebServiceProvider.Execute(Job.Taxonomy_SaveSelection, request)
        End Sub

        Public Overrides Function Search(searchText As String) As GartaNiaObjectList(Of Model.HierachyItems.Taxonomy.Item)
            Dim request As New Provider.Request()
            request.Parameters.Add("searchText", searchText)

            ' Do request
            Dim response = WebServiceProvider.Execute(Job.Taxonomy_Search, request)

            ' A null reply yields Nothing rather than an empty list, so callers must check for
            ' Nothing before iterating.
            If response.ServerReturnedNull Then Return Nothing

            Dim objects As New GartaNiaObjectList(Of Model.HierachyItems.Taxonomy.Item)

            ' The whole response text is parsed as an XML list, and the provider's Item member is
            ' passed to FromXmlString along with it.
            Return Model.GartaNiaObjectList(Of Model.HierachyItems.Taxonomy.Item).FromXmlString(Me.Provider.Item, response.ToString)
        End Function

        ''' <summary>
        ''' The brackets around alias escape the VB keyword of that name; the value is sent under
        ''' the key alias.
        ''' </summary>
        Public Overrides Function LoadByAlias([alias] As String) As Model.HierachyItems.Taxonomy.Item

            Dim request As New Provider.Request()
            request.Parameters.Add("alias", [alias])

            ' Do request
            Dim response = WebServiceProvider.Execute(Job.Taxonomy_LoadByAlias, request)
            ' The response is turned into its XML element and handed to Taxonomy.Item.FromXml with
            ' the provider.
            Return Model.HierachyItems.Taxonomy.Item.FromXml(Provider, response.ToXmlElement())
        End Function

        ''' <summary>
        ''' Fetches one item by numeric id and builds it with the same FromXml path as LoadByAlias.
        ''' </summary>
        Public Overrides Function LoadById(ItemId As Integer) As Model.HierachyItems.Taxonomy.Item

            Dim request As New Provider.Request()
            request.Parameters.Add("itemId", ItemId)

            ' Do request
            Dim response = WebServiceProvider.Execute(Job.Taxonomy_LoadById, request)
            Return Model.HierachyItems.Taxonomy.Item.FromXml(Provider, response.ToXmlElement())
        End Function

        Public Overrides Function LoadByParentId(itemId As Integer, type As Model.HierachyItems.Taxonomy.Item.ItemLoadType) As GartaNiaObjectList(Of Model.HierachyItems.Taxonomy.Item)
            Dim request As New Provider.Request()
            request.Parameters.Add("itemId", itemId)
            ' The load type enum is sent as its integer value, so the server receives the number
            ' behind ItemLoadType, not its name.
            request.Parameters.Add("type", CInt(type))

            ' Do request
            Dim response = WebServiceProvider.Execute(Job.Taxonomy_LoadByParent, request)

            If response.ServerReturnedNull Then Return Nothing
            Dim objects As New GartaNiaObjectList(Of Model.HierachyItems.Taxonomy.Item)
            Return Model.GartaNiaObjectList(Of Model.HierachyItems.Taxonomy.Item).FromXmlString(Me.Provider.Item, response.ToString)
        End Function

        Public Overrides Function LoadAll() As GartaNiaObjectList(Of Model.HierachyItems.Taxonomy.Item)
            ' The request carries no parameters but is still built, because Execute takes one.
            Dim request As New Provider.Request()

            ' Do request
            Dim response = WebServiceProvider.Execute(Job.Taxonomy_LoadAll, request)

            If response.ServerReturnedNull Then Return Nothing
            Dim objects As New GartaNiaObjectList(Of Model.HierachyItems.Taxonomy.Item)
            Return Model.GartaNiaObjectList(Of Model.HierachyItems.Taxonomy.Item).FromXmlString(Me.Provider.Item, response.ToString)
        End Function

        ''' <summary>
        ''' Sends item, table and record under their own key names; nothing is read from the
        ''' response.
        ''' </summary>
        Public Overrides Sub RemoveItemSelection(itemId As Integer, tableId As TableId, recordId As Integer)
            Dim request As New Provider.Request()
            request.Parameters.Add("tableId", tableId)
            request.Parameters.Add("recordId", recordId)
            request.Parameters.Add("itemId", itemId)

            ' Do request
            WebServiceProvider.Execute(Job.Taxonomy_RemoveItemSelection, request)
        End Sub

        ''' <summary>
        ''' Returns the items selected for one record of a table, or Nothing when the server replies
        ''' with null.
        ''' </summary>
        Public Overrides Function LoadSelection(tableId As TableId, recordId As Integer) As GartaNiaObjectList(Of Model.HierachyItems.Taxonomy.Item)
            Dim request As New Provider.Request()
            request.Parameters.Add("tableId", tableId)
            request.Parameters.Add("recordId", recordId)

            ' Do request
            Dim response = WebServiceProvider.Execute(Job.Taxonomy_LoadSelection, request)

            If response.ServerReturnedNull Then Return Nothing

            Dim objects As New GartaNiaObjectList(Of Model.HierachyItems.Taxonomy.Item)
            Return Model.GartaNiaObjectList(Of Model.HierachyItems.Taxonomy.Item).FromXmlString(Me.Provider.Item, response.ToString)
        End Function

        Public Overrides Function InUse(itemId As Integer) As Boolean
            Dim request As New Provider.Request()
            request.Parameters.Add("itemId", itemId)

            ' Do request
            Dim response = WebServiceProvider.Execute(Job.Taxonomy_InUse, request)
            ' A null reply counts as not in use.
            If response.ServerReturnedNull Then Return False
            ' The response text is converted implicitly to Boolean by VB's conversion rules. Text
            ' such as True or False works, while text VB cannot convert throws
            ' InvalidCastException.
            Return response.ToString
        End Function

        Public Overrides Function ImportFromXMLFile(xMLString As String) As GartaNiaObjectList(Of Model.HierachyItems.Taxonomy.Item)
            Dim request As New Provider.Request()
            ' VB names are case-insensitive, so XMLString here is the same xMLString parameter;
            ' the string is sent unchanged.
            request.Parameters.Add("xMLString", XMLString)

            ' Do request
            Dim response = WebServiceProvider.Execute(Job.Taxonomy_ImportXMlFile, request)

            ' The server's result is parsed as an item list, with Nothing on a null reply.
            If response.ServerReturnedNull Then Return Nothing
            Dim objects As New GartaNiaObjectList(Of Model.HierachyItems.Taxonomy.Item)
            Return Model.GartaNiaObjectList(Of Model.HierachyItems.Taxonomy.Item).FromXmlString(Me.Provider.Item, response.ToString)
        End Function

        ''' <summary>
        ''' Saves one item from its individual fields and returns the integer the server sends back.
        ''' That integer is converted implicitly from the response text, and text that is not
        ''' numeric throws InvalidCastException.
        ''' </summary>
        Public Overrides Function Save(id As Integer, parentId As Integer, sAlias As String, displayName As String, description As String, selectionAllowed As Boolean, synchronizeSource As Integer, synchronizeIdentifier As String) As Integer
            Dim request As New Provider.Request()
            request.Parameters.Add("id", id)
            request.Parameters.Add("parentId", parentId)
            request.Parameters.Add("sAlias", sAlias)
            request.Parameters.Add("displayName", displayName)
            request.Parameters.Add("description", description)
            request.Parameters.Add("selectionAllowed", selectionAllowed)
            request.Parameters.Add("synchronizeSource", synchronizeSource)
            request.Parameters.Add("synchronizeIdentifier", synchronizeIdentifier)

            ' Do request
            Return WebServiceProvider.Execute(Job.Taxonomy_Save, request).ToString()
        End Function

        Public Overrides Sub DeleteList(itemList As GartaNiaObjectList(Of Model.HierachyItems.Taxonomy.Item))
            Dim request As New Provider.Request()
            ' The whole list is serialized with ToXmlString into a single text parameter, so one
            ' job call covers every item in it.
            request.Parameters.Add("itemList", DirectCast(itemList, GartaNiaObjectList(Of Model.HierachyItems.Taxonomy.Item)).ToXmlString())

            ' Do request
            WebServiceProvider.Execute(Job.Taxonomy_DeleteList, request)
        End Sub

        ''' <summary>
        ''' Deletes one item by id without reading the response.
        ''' </summary>
        Public Overrides Sub Delete(itemId As Integer)
            Dim request As New Provider.Request()
            request.Parameters.Add("itemId", itemId)

            ' Do request
            WebServiceProvider.Execute(Job.Taxonomy_Delete, request)
        End Sub

        ''' <summary>
        ''' Returns the integer the server reports for this item, converted implicitly from the
        ''' response text.
        ''' </summary>
        Public Overrides Function CheckDependence(itemId As Integer) As Integer
            Dim request As New Provider.Request()
            request.Parameters.Add("itemId", itemId)

            ' Do request
            Return WebServiceProvider.Execute(Job.Taxonomy_CheckDependence, request).ToString()
        End Function

        ''' <summary>
        ''' The reply text is converted implicitly to Boolean by VB's conversion rules.
        ''' </summary>
        Public Overrides Function DeleteDependence(itemId As Integer) As Boolean
            Dim request As New Provider.Request()
            request.Parameters.Add("itemId", itemId)

            ' Do request
            Return WebServiceProvider.Execute(Job.Taxonomy_DeleteDependence, request).ToString()
        End Function

        ''' <summary>
        ''' Sends item id, name, alias and parent id together, and converts the reply text to
        ''' Boolean.
        ''' </summary>
        Public Overrides Function CheckName(itemId As Integer, name As String, [alias] As String, ParentId As Integer) As Boolean
            Dim request As New Provider.Request()
            request.Parameters.Add("itemId", itemId)
            request.Parameters.Add("name", name)
            request.Parameters.Add("alias", [alias])
            request.Parameters.Add("parentId", ParentId)

            ' Do request
            Return WebServiceProvider.Execute(Job.Taxonomy_CheckName, request).ToString()
        End Function

    End Class
    ''' <summary>
    ''' Web-service variant of the taxonomy type provider, built the same way as Item but sending
    ''' the TaxonomyType_* jobs.
    ''' </summary>
    Public Class TaxonomyType
        Inherits Model.Providers.Taxonomy.TaxonomyType

        Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        Public ReadOnly Property WebServiceProvider As Provider
            Get
                Return provider
            End Get
        End Property

        ''' <summary>
        ''' The delete is sent as the job TaxonomyType_Remove, and the reply is ignored.
        ''' </summary>
        Public Overrides Sub Delete(taxonomyTypeId As Integer)
            Dim request As New Provider.Request()
            request.Parameters.Add("taxonomyTypeId", taxonomyTypeId)

            WebServiceProvider.Execute(Job.TaxonomyType_Remove, request)
        End Sub

        ''' <summary>
        ''' Loads the taxonomy types attached to one record of a table.
        ''' </summary>
        Public Overrides Function LoadByParent(tableId As TableId, recordId As Integer) As GartaNiaObjectList(Of Model.HierachyItems.Taxonomy.TaxonomyType)
            Dim request As New Provider.Request()
            request.Parameters.Add("tableId", tableId)
            request.Parameters.Add("recordId", recordId)

            Dim response = WebServiceProvider.Execute(Job.TaxonomyType_LoadByParent, request)
            If response.ServerReturnedNull Then Return Nothing
            Dim objects As New GartaNiaObjectList(Of Model.HierachyItems.Taxonomy.TaxonomyType)
            ' Parses the list with the provider's TaxonomyType member; a null reply has already
            ' returned Nothing.
            Return Model.GartaNiaObjectList(Of Model.HierachyItems.Taxonomy.TaxonomyType).FromXmlString(Me.Provider.TaxonomyType, response.ToString())
        End Function

        Public Overrides Sub Save(taxonomyType As Model.HierachyItems.Taxonomy.TaxonomyType)
            Dim request As New Provider.Request()
            ' The whole type object travels as its XML text, so a Nothing taxonomyType throws
            ' NullReferenceException before any request is sent.
            request.Parameters.Add("taxonomyType", taxonomyType.ToXmlString())

            WebServiceProvider.Execute(Job.TaxonomyType_Save, request)
        End Sub

        ''' <summary>
        ''' Sends the list as XML together with the record it belongs to and the log entry ids, all
        ''' in one job call.
        ''' </summary>
        Public Overrides Sub SaveList(taxonomyTypeList As GartaNiaObjectList(Of Model.HierachyItems.Taxonomy.TaxonomyType), tableId As TableId, recordId As Integer, logEntryId As Integer, logEntryDataId As Integer, logActionType As Model.Log.LogEntry.ActionType)
            Dim request As New Provider.Request()
            request.Parameters.Add("tableId", tableId)
            request.Parameters.Add("recordId", recordId)
            request.Parameters.Add("taxonomyTypeList", taxonomyTypeList.ToXmlString())
            request.Parameters.Add("logEntryId", logEntryId)
            request.Parameters.Add("logEntryDataId", logEntryDataId)
            ' logActionType is converted with CInt, so the server receives its integer value.
            request.Parameters.Add("logActionType", CInt(logActionType))

            WebServiceProvider.Execute(Job.TaxonomyType_SaveList, request)
        End Sub
    End Class
End Namespace
