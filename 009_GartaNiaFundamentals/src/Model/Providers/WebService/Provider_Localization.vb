' Web-service implementations of the localization providers for custom label items, their change
' log, labels, and label items. Each class casts the provider given to its constructor back to
' WebService.Provider and forwards calls as named Jobs through Execute with a Request of named
' parameters. Labels, label items and lists go to the server as ToXmlString text, and language
' values go as their integer in text form. Replies are parsed with FromXml or FromXmlString or
' converted with CInt or CBool, and a ServerReturnedNull reply returns Nothing. Methods declared
' Sub ignore the reply.
Imports GartaNia.Fundamentals.Enums

Namespace Model.Providers.WebService

    ''' <summary>
    ''' Custom label items: deleting one by id, deleting a list, and loading all of one language.
    ''' </summary>
    Public Class CustomLabelItem
        Inherits Model.Providers.Localization.CustomLabelItem

#Region "Contructors"
        Public Sub New(ByVal provider As WebService.Provider)
            MyBase.New(CType(provider, WebService.Provider))
        End Sub
#End Region

#Region "Properties"
        Public ReadOnly Property WebServiceProvider As WebService.Provider
            Get
                ' The constructor takes only a WebService.Provider, so this cast matches the
                ' object passed in.
                Return CType(Provider, WebService.Provider)
            End Get
        End Property
#End Region

        Public Overrides Sub Delete(labelItemId As Integer)
            Dim request As New Provider.Request()
            ' Single deletes are keyed by id, while DeleteList below sends whole items as XML.
            request.Parameters.Add("labelItemId", labelItemId)
            WebServiceProvider.Execute(Job.LocalizationCustomLabelItemsDeleteItem, request)
        End Sub

        Public Overrides Sub DeleteList(labelItemList As GartaNiaObjectList(Of Model.Localization.LabelItem))
            Dim request As New Provider.Request()
            ' The whole list is sent as one XML string, so the server receives the items
            ' themselves, not only their ids.
            request.Parameters.Add("labelItemList", labelItemList.ToXmlString())
            WebServiceProvider.Execute(Job.LocalizationCustomLabelItemsDeleteList, request)
        End Sub

        Public Overrides Function LoadByLanguage(language As GartaNia.Fundamentals.Enums.Languages) As GartaNiaObjectList(Of Model.Localization.CustomLabelItem)
            Dim request As New Provider.Request()
            ' The language goes as its integer value in text form, for example an enum member of
            ' value 3 is sent as "3".
            request.Parameters.Add("language", CInt(language).ToString())
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.LocalizationCustomLabelItemsLoadByLanguage, request)
            If response.ServerReturnedNull Then Return Nothing
            Dim result As New GartaNiaObjectList(Of Model.Localization.CustomLabelItem)
            ' The reply text is parsed into a list, with Provider.CustomLabelItem given to
            ' FromXmlString.
            Return GartaNiaObjectList(Of Model.Localization.CustomLabelItem).FromXmlString(Provider.CustomLabelItem, response.ToString())
        End Function

    End Class

    ''' <summary>
    ''' Loads the change history of custom label items.
    ''' </summary>
    Public Class CustomLabelItemChangeLog
        Inherits Model.Providers.Localization.CustomLabelItemChangeLog

#Region "Contructors"
        Public Sub New(ByVal provider As WebService.Provider)
            MyBase.New(CType(provider, WebService.Provider))
        End Sub
#End Region

#Region "Properties"
        Public ReadOnly Property WebServiceProvider As WebService.Provider
            Get
                Return CType(Provider, WebService.Provider)
            End Get
        End Property
#End Region

        Public Overrides Function LoadByLabelItem(ByVal labelItem As Model.Localization.LabelItem) As GartaNiaObjectList(Of Model.Localization.CustomLabelItemChangeLog)
            Dim request As New Provider.Request()
            ' The label item is serialized whole and used as the lookup key, instead of an id.
            Dim xmlLabelItem = labelItem.ToXmlString()
            request.Parameters.Add("labelItem", xmlLabelItem)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.LocalizationCustomLabelItemChangeLogLoadByLabelItem, request)
            If response.ServerReturnedNull Then Return Nothing
            Dim result As New GartaNiaObjectList(Of Model.Localization.CustomLabelItemChangeLog)
            ' The reply text is parsed into change log entries, with
            ' Provider.CustomLabelItemChangeLog given to FromXmlString.
            Return GartaNiaObjectList(Of Model.Localization.CustomLabelItemChangeLog).FromXmlString(Provider.CustomLabelItemChangeLog, response.ToString())
        End Function

    End Class

    ''' <summary>
    ''' Labels: loading, searching, checking, deleting, saving, and syncing with a label list.
    ''' </summary>
    Public Class Label
        Inherits Model.Providers.Localization.Label

#Region "Contructors"
        Public Sub New(ByVal provider As WebService.Provider)
            MyBase.New(CType(provider, WebService.Provider))
        End Sub
#End Region

#Region "Properties"
        Public ReadOnly Property WebServiceProvider As WebService.Provider
            Get
                Return CType(Provider, WebService.Provider)
            End Get
        End Property
#End Region

        ''' <summary> Loads all the entries </summary>
        Public Overrides Function LoadAll() As GartaNiaObjectList(Of Model.Localization.Label)
            Dim Request As New Provider.Request
            ' The request carries no parameters; the Job alone says what to load.
            Dim Response As Provider.Response = WebServiceProvider.Execute(Job.LocalizationLabelLoadAll, Request)
            If Response.ServerReturnedNull Then Return Nothing
            Dim result As New GartaNiaObjectList(Of Model.Localization.Label)
            Return GartaNiaObjectList(Of Model.Localization.Label).FromXmlString(Provider.Label, Response.ToString)
        End Function

        ''' <summary> Loads the customized entries </summary>
        ''' <remarks>bug 7721: we load ony cutomized labels</remarks>
        Public Overrides Function LoadCustomizedLabels() As GartaNiaObjectList(Of Model.Localization.Label)
            Dim Request As New Provider.Request
            ' Same flow as LoadAll; only the Job differs, so what counts as customized is left to
            ' the server.
            Dim Response As Provider.Response = WebServiceProvider.Execute(Job.LocalizationLabelLoadCustomized, Request)
            If Response.ServerReturnedNull Then Return Nothing
            Dim result As New GartaNiaObjectList(Of Model.Localization.Label)
            Return GartaNiaObjectList(Of Model.Localization.Label).FromXmlString(Provider.Label, Response.ToString)
        End Function

        Public Overrides Function LoadByAlias(ByVal [alias] As String) As Model.Localization.Label
            Dim Request As New Provider.Request
            ' The alias is sent under the key "alias"; other Label methods use "labelAlias".
            Request.Parameters.Add("alias", [alias])
            Dim Response As Provider.Response = WebServiceProvider.Execute(Job.LocalizationLabelLoadByAlias, Request)
            If Response.ServerReturnedNull Then Return Nothing
            If Response.ServerReturnedNull Then Return Nothing
            ' The reply is parsed as one XML element into a Label bound to this Provider.
            Return Model.Localization.Label.FromXml(Provider, Response.ToXmlElement)
        End Function

        ''' <summary>search by language and text</summary>
        ''' <remarks>To be used for "Customized"(Manual) labels only</remarks>
        Public Overrides Function SearchByLanguageAndText(searchText As String, searchEntireText As Boolean, language As GartaNia.Fundamentals.Enums.Languages) As GartaNiaObjectList(Of Model.Localization.Label)
            Dim request As New Provider.Request()
            ' With Or both comparisons run, and VB treats a Nothing string as equal to
            ' String.Empty, so both Nothing and "" return Nothing without calling the server.
            If searchText Is Nothing Or searchText = String.Empty Then Return Nothing
            request.Parameters.Add("searchText", searchText)
            ' The flag goes as Boolean.ToString text, "True" or "False".
            request.Parameters.Add("searchEntireText", searchEntireText.ToString())
            request.Parameters.Add("language", CInt(language).ToString())
            ' Sent as the search-by-alias-or-text Job; SearchByLanguageShowAll differs only in its
            ' Job.
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.LocalizationLabelSearchByAliasOrText, request)
            If response.ServerReturnedNull Then Return Nothing
            Dim result As New GartaNiaObjectList(Of Model.Localization.Label)
            Return GartaNiaObjectList(Of Model.Localization.Label).FromXmlString(Provider.Label, response.ToString())
        End Function

        ''' <summary>search by language and text without LoadCustomizedLabels flag</summary>
        ''' <remarks>To be used for all "Customized"(Manual) labels and "~Customized"(Manual) if required</remarks>
        Public Overrides Function SearchByLanguageShowAll(searchText As String, searchEntireText As Boolean, language As GartaNia.Fundamentals.Enums.Languages) As GartaNiaObjectList(Of Model.Localization.Label)
            Dim request As New Provider.Request()
            If searchText Is Nothing Or searchText = String.Empty Then Return Nothing
            request.Parameters.Add("searchText", searchText)
            request.Parameters.Add("searchEntireText", searchEntireText.ToString())
            request.Parameters.Add("language", CInt(language).ToString())
            ' Same parameters as SearchByLanguageAndText; only the Job differs.
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.LocalizationLabelSearchShowAll, request)
            If response.ServerReturnedNull Then Return Nothing
            Dim result As New GartaNiaObjectList(Of Model.Localization.Label)
            Return GartaNiaObjectList(Of Model.Localization.Label).FromXmlString(Provider.Label, response.ToString())
        End Function

        Public Overrides Function SearchAlias(searchText As String) As GartaNiaObjectList(Of Model.Localization.Label)
            Dim request As New Provider.Request()
            ' Nothing or empty text returns Nothing, as in the other searches; only the text is
            ' sent, with no language.
            If searchText Is Nothing Or searchText = String.Empty Then Return Nothing
            request.Parameters.Add("searchText", searchText)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.LocalizationLabelSearchAlias, request)
            If response.ServerReturnedNull Then Return Nothing
            Dim result As New GartaNiaObjectList(Of Model.Localization.Label)
            ' The reply is parsed into a list, with Provider.Label given to FromXmlString.
            Return GartaNiaObjectList(Of Model.Localization.Label).FromXmlString(Provider.Label, response.ToString())
        End Function

        Public Overrides Function CheckName(labelAlias As String) As Boolean
            Dim request As New Provider.Request()
            request.Parameters.Add("labelAlias", labelAlias)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.LocalizationLabelCheckName, request)
            ' A null reply returns Nothing, which becomes False for this Boolean result.
            If response.ServerReturnedNull Then Return Nothing
            ' The reply text is converted with CBool, for example "True" gives True.
            Return CBool(response.ToString())
        End Function

        Public Overrides Sub Delete(labelAlias As String)
            Dim request As New Provider.Request()
            request.Parameters.Add("labelAlias", labelAlias)
            ' Deletes by alias only, while DeleteCustoms below sends the whole label.
            WebServiceProvider.Execute(Job.LocalizationLabelDeleteLabel, request)
        End Sub

        Public Overrides Sub DeleteCustoms(label As Model.Localization.Label)
            Dim request As New Provider.Request()
            ' The label is sent whole as XML; the reply is not read.
            request.Parameters.Add("label", label.ToXmlString())
            WebServiceProvider.Execute(Job.LocalizationLabelDeleteCustoms, request)
        End Sub

        Public Overrides Function InUse(labelAlias As String) As Boolean
            Dim request As New Provider.Request()
            request.Parameters.Add("labelAlias", labelAlias)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.LocalizationLabelInUse, request)
            ' A null reply gives False, as in CheckName.
            If response.ServerReturnedNull Then Return Nothing
            Return CBool(response.ToString())
        End Function

        Public Overrides Sub SaveAllLabel(label As Model.Localization.Label)
            Dim request As New Provider.Request()
            request.Parameters.Add("label", label.ToXmlString)
            ' Sent as the save-all-manual-label Job with the whole label as XML.
            WebServiceProvider.Execute(Job.LocalizationLabelSaveAllManualLabel, request)
        End Sub

        Public Overrides Sub SaveByAlias(labelAlias As String, typeLabel As Model.Localization.Label.enTypeLabel)
            Dim request As New Provider.Request()
            request.Parameters.Add("labelAlias", labelAlias)
            ' typeLabel goes as an integer value, not as text as the language parameters do.
            request.Parameters.Add("typeLabel", CInt(typeLabel))
            WebServiceProvider.Execute(Job.LocalizationLabelSaveByAlias, request)
        End Sub

        Public Overrides Sub SynchronizeXMLAndDataBaseLabels(labelList As GartaNiaObjectList(Of Model.Localization.Label))
            Dim request As New Provider.Request()
            ' The whole label list travels as one XML string; the sync Job runs on the server and
            ' its reply is ignored.
            request.Parameters.Add("labelList", labelList.ToXmlString())
            WebServiceProvider.Execute(Job.LocalizationLabelSynchronizeXMLAndDataBaseLabels, request)
        End Sub

        Public Overrides Sub DeleteCustomsByListAndLanguage(labelList As GartaNiaObjectList(Of Model.Localization.Label), language As GartaNia.Fundamentals.Enums.Languages)
            Dim request As New Provider.Request()
            request.Parameters.Add("labelList", labelList.ToXmlString)
            ' Both the list and the language are sent, so only the custom entries of that one
            ' language are addressed.
            request.Parameters.Add("language", CInt(language).ToString)
            WebServiceProvider.Execute(Job.LocalizationLabelDeleteCustomsByListAndLanguage, request)
        End Sub

        Public Overrides Sub DeleteCustomByLabelAndLanguage(label As Model.Localization.Label, language As GartaNia.Fundamentals.Enums.Languages)
            Dim request As New Provider.Request()
            request.Parameters.Add("label", label.ToXmlString)
            request.Parameters.Add("language", CInt(language).ToString)
            ' Same as the list variant, for one label.
            WebServiceProvider.Execute(Job.LocalizationLabelDeleteCustomByLabelAndLanguage, request)
        End Sub

    End Class

    ''' <summary>
    ''' Label items: saving one and saving a list.
    ''' </summary>
    Public Class LabelItem
        Inherits Model.Providers.Localization.LabelItem

#Region "Contructors"
        Public Sub New(ByVal provider As WebService.Provider)
            MyBase.New(CType(provider, WebService.Provider))
        End Sub
#End Region

#Region "Properties"
        Public ReadOnly Property WebServiceProvider As WebService.Provider
            Get
                Return CType(Provider, WebService.Provider)
            End Get
        End Property
#End Region

        Public Overrides Function Save(labelItem As Model.Localization.LabelItem) As Integer
            Dim Request As New Provider.Request
            Request.Parameters.Add("labelItem", labelItem.ToXmlString)
            Dim Response As Provider.Response = WebServiceProvider.Execute(Job.LocalizationLabelItemSave, Request)
            ' A null reply returns Nothing, which becomes 0 for this Integer result.
            If Response.ServerReturnedNull Then Return Nothing
            ' The reply text is converted with CInt, for example "17" gives 17.
            Return CInt(Response.ToString)
        End Function

        Public Overrides Sub SaveList(labelItemList As GartaNiaObjectList(Of Model.Localization.LabelItem))
            Dim Request As New Provider.Request
            ' The list is sent as one XML string; unlike Save, no value comes back.
            Request.Parameters.Add("labelItemList", labelItemList.ToXmlString)
            WebServiceProvider.Execute(Job.LocalizationLabelItemSaveList, Request)
        End Sub

    End Class

End Namespace
