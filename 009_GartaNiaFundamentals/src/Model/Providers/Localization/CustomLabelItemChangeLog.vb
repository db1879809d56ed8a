' Abstract provider for the change log of custom labels. Subclasses load the log entries for a
' given LabelItem, and XML parsing is delegated to the change log model type.
Imports System.Xml

Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Localization

Namespace Model.Providers.Localization
	Public MustInherit Class CustomLabelItemChangeLog
		Inherits ProviderBase(Of Model.Localization.CustomLabelItemChangeLog)

#Region "Properties"

#End Region

#Region "Methods"

		''' <summary>
		''' Takes the label item object rather than an id, so the implementation chooses which of
		''' its values select the log entries.
		''' </summary>
		Public MustOverride Function LoadByLabelItem(labelItem As Model.Localization.LabelItem) As GartaNiaObjectList(Of Model.Localization.CustomLabelItemChangeLog)

#End Region

#Region "Constructor and methods"

		Sub New(provider As Provider)
			MyBase.New(provider)
		End Sub

		Overrides Function FromXml(currentElement As XmlElement) As Model.Localization.CustomLabelItemChangeLog
			Return Model.Localization.CustomLabelItemChangeLog.FromXml(Me.Provider, currentElement)
		End Function

#End Region

	End Class
End Namespace
