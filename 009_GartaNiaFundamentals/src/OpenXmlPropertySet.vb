' Holds document property and merge data as parallel name, value and value-type arrays, plus four
' optional property groups and three flags. One constructor copies the arrays out of a
' Merge.OfficeInteraction. ToXml and the shared FromXml round-trip everything through one element
' named OpenXmlPropertySet. GetFieldValueByName looks up merge values by name and relies on
' MergeNames and MergeValues lining up index for index.
Imports System.Xml
Imports GartaNia.Fundamentals.Model.Merge
Imports GartaNia.Fundamentals.Model

Public Class OpenXmlPropertySet
	Inherits GartaNiaObject

	Private customPropertyNamesField As String()
	Private customPropertyValuesField As String()
	Private _customPropertyValueTypes As Integer()
	Private standardPropertyNamesField As String()
	Private standardPropertyValuesField As String()
	Private _standardPropertyValueTypes As Integer()

	''' <summary>
	''' This -1 remains when FromXml finds no max_Worksheet_Length attribute.
	''' </summary>
	Public Property Max_Worksheet_Length() As Long = -1
	Public Property PerformMerge() As Boolean
	Public Property AssignProperties() As Boolean
	Public Property Contact() As OpenXmlContactProperties
	Public Property Document() As OpenXmlDocumentProperties
	Public Property File() As OpenXmlFileProperties
	Public Property OrganizationalUnit() As OpenXmlOrganizationalUnitProperties
	Public Property MergeNames() As String()
	Public Property MergeValues() As String()
	Public Property MergeValueTypes() As Integer()

	Public Property CustomPropertyNames As String()
		Get
			Return customPropertyNamesField
		End Get
		Set(ByVal value As String())
			customPropertyNamesField = value
		End Set
	End Property

	Public Property CustomPropertyValues As String()
		Get
			Return customPropertyValuesField
		End Get
		Set(ByVal value As String())
			customPropertyValuesField = value
		End Set
	End Property

	Public Property CustomPropertyValueTypes As Integer()
		Get
			Return _customPropertyValueTypes
		End Get
		Set(ByVal value As Integer())
			_customPropertyValueTypes = value
		End Set
	End Property

	Public Property StandardPropertyNames() As String()
		Get
			Return standardPropertyNamesField
		End Get
		Set(ByVal value As String())
			standardPropertyNamesField = value
		End Set
	End Property

	Public Property StandardPropertyValues() As String()
		Get
			Return standardPropertyValuesField
		End Get
		Set(ByVal value As String())
			standardPropertyValuesField = value
		End Set
	End Property

	Public Property StandardPropertyValueTypes() As Integer()
		Get
			Return _standardPropertyValueTypes
		End Get
		Set(ByVal value As Integer())
			_standardPropertyValueTypes = value
		End Set
	End Property

	Public Sub New()
		MyBase.New(Nothing)
	End Sub

	''' <summary>
	''' Copies the nine name, value and type arrays from officeInteraction, leaving the four groups
	''' as Nothing and the flags at their defaults. Passing Nothing throws NullReferenceException on
	''' the first member read.
	''' </summary>
	Public Sub New(officeInteraction As Merge.OfficeInteraction)
		Me.New()
		CustomPropertyNames = officeInteraction.customProperties
		CustomPropertyValues = officeInteraction.customValues
		CustomPropertyValueTypes = officeInteraction.customValuesType
		StandardPropertyNames = officeInteraction.standardProperties
		StandardPropertyValues = officeInteraction.standardValues
		StandardPropertyValueTypes = officeInteraction.standardValuesType
		MergeNames = officeInteraction.mergeProperties
		MergeValues = officeInteraction.mergeValues
		MergeValueTypes = officeInteraction.mergeValuesType
	End Sub

	''' <summary>
	''' Array.IndexOf finds the first exact, case-sensitive match in MergeNames and returns the
	''' MergeValues entry at the same index. For example, names {"A","B"} with values {"1","2"} give
	''' "2" for "B" but String.Empty for "b". MergeValues must be at least as long as MergeNames, or
	''' a late match throws IndexOutOfRangeException.
	''' </summary>
	Public Shared Function GetFieldValueByName(ByVal openXMLPropertySet As OpenXmlPropertySet, ByVal fieldName As String) As String
		Dim index As Integer
		If Not openXMLPropertySet.MergeNames Is Nothing Then
			index = Array.IndexOf(openXMLPropertySet.MergeNames, fieldName)
			If index >= 0 Then
				Return openXMLPropertySet.MergeValues(index)
			End If
		End If
		Return String.Empty
	End Function

	Public Function GetXmlData() As String
		If Not Me Is Nothing Then
			Return Me.ToXmlString
		End If
		Return String.Empty
	End Function

	''' <summary>
	''' Writes the flags as attributes, each group that is not Nothing under its own child name,
	''' then every array under a fixed key. FromXml reads the same keys, including those ending in
	''' Field, so a key must change on both sides together.
	''' </summary>
	Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
		Dim currentElement As XmlElement = MyBase.ToXml(parentElement)
		SetAttribute(currentElement, "max_Worksheet_Length", Max_Worksheet_Length)
		SetAttribute(currentElement, "performMerge", PerformMerge)
		SetAttribute(currentElement, "assignProperties", AssignProperties)
		If (Not Contact Is Nothing) Then
			Contact.ToXml(currentElement, "contact")
		End If
		If (Not Document Is Nothing) Then
			Document.ToXml(currentElement, "document")
		End If
		If (Not File Is Nothing) Then
			File.ToXml(currentElement, "file")
		End If
		If (Not OrganizationalUnit Is Nothing) Then
			OrganizationalUnit.ToXml(currentElement, "organizationalUnit")
		End If

		SaveArrayToXml(currentElement, "MergeNames", MergeNames)
		SaveArrayToXml(currentElement, "MergeValues", MergeValues)
		SaveArrayToXml(currentElement, "MergeValueTypes", MergeValueTypes)
		SaveArrayToXml(currentElement, "customPropertyNamesField", customPropertyNamesField)
		SaveArrayToXml(currentElement, "customPropertyValuesField", customPropertyValuesField)
		SaveArrayToXml(currentElement, "customPropertyValueTypes", CustomPropertyValueTypes)
		SaveArrayToXml(currentElement, "standardPropertyNamesField", standardPropertyNamesField)
		SaveArrayToXml(currentElement, "standardPropertyValuesField", standardPropertyValuesField)
		SaveArrayToXml(currentElement, "standardPropertyValueTypes", StandardPropertyValueTypes)

		Return currentElement
	End Function

	''' <summary>
	''' Accepts only an element named exactly OpenXmlPropertySet. Attributes are applied only when
	''' present, so missing ones leave -1, False and False, and each group is read only if a child
	''' element with its name exists.
	''' </summary>
	Public Shared Function FromXml(ByVal currentElement As XmlElement) As OpenXmlPropertySet
		If currentElement.Name <> GetType(OpenXmlPropertySet).Name Then Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(OpenXmlPropertySet).Name, currentElement.Name))
		Dim openXmlPropertySet As New OpenXmlPropertySet
		With openXmlPropertySet
			If (currentElement.HasAttribute("max_Worksheet_Length")) Then
				.Max_Worksheet_Length = GetLong(currentElement, "max_Worksheet_Length")
			End If
			If (currentElement.HasAttribute("performMerge")) Then
				.PerformMerge = GetBoolean(currentElement, "performMerge")
			End If
			If (currentElement.HasAttribute("assignProperties")) Then
				.AssignProperties = GetBoolean(currentElement, "assignProperties")
			End If
			' Item returns the first child element named contact; OpenXmlPropertiesBase.FromXml
			' then reads the element named after the group type inside it.
			If (Not currentElement.Item("contact") Is Nothing) Then
				.Contact = OpenXmlPropertiesBase.FromXml(Of OpenXmlContactProperties)(currentElement, "contact")
			End If
			If (Not currentElement.Item("document") Is Nothing) Then
				.Document = OpenXmlPropertiesBase.FromXml(Of OpenXmlDocumentProperties)(currentElement, "document")
			End If
			If (Not currentElement.Item("file") Is Nothing) Then
				.File = OpenXmlPropertiesBase.FromXml(Of OpenXmlFileProperties)(currentElement, "file")
			End If
			If (Not currentElement.Item("organizationalUnit") Is Nothing) Then
				.OrganizationalUnit = OpenXmlPropertiesBase.FromXml(Of OpenXmlOrganizationalUnitProperties)(currentElement, "organizationalUnit")
			End If

			' The arrays are read whether or not their keys exist, so the result for a missing key
			' depends on GetStringArrayFromXml and GetIntegerArrayFromXml.
			.MergeNames = GetStringArrayFromXml(currentElement, "MergeNames")
			.MergeValues = GetStringArrayFromXml(currentElement, "MergeValues")
			.MergeValueTypes = GetIntegerArrayFromXml(currentElement, "MergeValueTypes")
			.customPropertyNamesField = GetStringArrayFromXml(currentElement, "customPropertyNamesField")
			.customPropertyValuesField = GetStringArrayFromXml(currentElement, "customPropertyValuesField")
			.CustomPropertyValueTypes = GetIntegerArrayFromXml(currentElement, "customPropertyValueTypes")
			.standardPropertyNamesField = GetStringArrayFromXml(currentElement, "standardPropertyNamesField")
			.standardPropertyValuesField = GetStringArrayFromXml(currentElement, "standardPropertyValuesField")
			.StandardPropertyValueTypes = GetIntegerArrayFromXml(currentElement, "standardPropertyValueTypes")
		End With
		Return openXmlPropertySet
	End Function

	Public Overrides Sub Reload()

	End Sub
End Class
