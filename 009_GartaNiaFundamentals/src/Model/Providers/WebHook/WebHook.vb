' Declares the abstract store for web hooks. Hooks load singly by id, all at once, or by a string
' of ids within one TableId. LoadAllHomogeneous returns the set that shares a TableId, a
' WebHookEventType and a type id. IsValidName checks a name together with a hook id, and XML
' reading is delegated to the model's shared FromXml.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Providers
Imports GartaNia.Fundamentals.Model.WebHook


Namespace Model.Providers.WebHook
	Public MustInherit Class WebHook
		Inherits ProviderBase(Of GartaNia.Fundamentals.Model.WebHook.WebHook)


		#Region "Constructor"

		Public Sub New(provider As Provider)
			MyBase.New(provider)
		End Sub

		#End Region

		#Region "Methods"
        Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As GartaNia.Fundamentals.Model.WebHook.WebHook
            Return GartaNia.Fundamentals.Model.WebHook.WebHook.FromXml(Me.provider, currentElement)
        End Function
		Public MustOverride Function Save(webhook As GartaNia.Fundamentals.Model.WebHook.WebHook) As Int32
		Public MustOverride Function LoadAll() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.WebHook.WebHook)
		Public MustOverride Function LoadById(webHookId As Int32) As GartaNia.Fundamentals.Model.WebHook.WebHook
        ''' <summary>
        ''' Ids come as one string and are scoped by the TableId argument.
        ''' </summary>
        Public MustOverride Function LoadByTableIdListIDs(idList As String, tableId As TableId) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.WebHook.WebHook)
        Public MustOverride Function LoadAllHomogeneous(tableId As TableId, eventType As WebHookEventType, typeId As Int32) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.WebHook.WebHook)
		Public MustOverride Sub Delete(webHookId As Int32)
        Public MustOverride Function IsValidName(name As String, webHookId As Int32) As Boolean
        #End Region
    End Class
End Namespace
