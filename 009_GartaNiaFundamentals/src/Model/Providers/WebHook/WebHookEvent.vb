' Declares the abstract store for events raised by web hooks: save one, load the pending ones,
' load those of a given hook, and delete obsolete ones. XML reading is delegated to the model's
' shared FromXml.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Providers
Imports GartaNia.Fundamentals.Model.WebHook


Namespace Model.Providers.WebHook
	Public MustInherit Class WebHookEvent
		Inherits ProviderBase(Of GartaNia.Fundamentals.Model.WebHook.WebHookEvent)


		#Region "Constructor"

		Public Sub New(provider As Provider)
			MyBase.New(provider)
		End Sub

		#End Region

		#Region "Methods"

        Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As GartaNia.Fundamentals.Model.WebHook.WebHookEvent
            Return GartaNia.Fundamentals.Model.WebHook.WebHookEvent.FromXml(Me.provider, currentElement)
        End Function
        Public MustOverride Function Save(webhook As GartaNia.Fundamentals.Model.WebHook.WebHookEvent) As Int32
        ''' <summary>
        ''' Both optional Integers default to Nothing, which for Integer is 0, so leaving out
        ''' webhookEventStartId passes 0. webhookEventsCount is ByRef, so a caller that passes a
        ''' variable receives the count in it.
        ''' </summary>
        Public MustOverride Function LoadAllByWebHookId(webhookId As Int32, Optional webhookEventStartId As Integer = Nothing, Optional ByRef webhookEventsCount As Integer = Nothing) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.WebHook.WebHookEvent)
        Public MustOverride Function LoadAllPending() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.WebHook.WebHookEvent)
		Public MustOverride Sub DeleteObsolete()

        #End Region
	End Class
End Namespace
