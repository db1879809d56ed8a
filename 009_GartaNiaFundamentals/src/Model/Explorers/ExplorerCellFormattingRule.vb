' Holds one formatting rule for explorer cells: a condition (as code and as XML), the font and
' back colors to apply, and the parent node the rule belongs to. Rules are stored through the
' provider's ExplorerCellFormattingRule member (Save, LoadByParent,
' LoadByExplorerColumnDescriptorId, Delete). They are also round-tripped through XML attributes by
' ToXml and FromXml, where colors travel as ARGB integers. Shared helpers list the field types and
' built-in fields a condition may use. The document-only and file-only checks scan a condition's
' text for the labels of built-in fields from the matching designer range.
Imports GartaNia.Fundamentals.Enums
Imports System.Drawing
Imports GartaNia.Fundamentals.Enums.Designer
Imports System.Text.RegularExpressions
Imports GartaNia.Fundamentals.Model.MicrosoftOfficeProperty

Namespace Model.Explorers
Public Class ExplorerCellFormattingRule
	Inherits GartaNiaObject

	Private _ExplorerCellFormattingRuleId As Integer
	Private _ParentId As Integer
	Private _ParentNodeType As NodeType
	Private _FontColor As Color
	Private _BackColor As Color
	''' <summary>
	''' XmlCondition starts as an empty string while _Code starts as Nothing; FieldNames and the
	''' only-rule checks treat a Nothing code like an empty one.
	''' </summary>
	Private _XmlCondition As String = ""
	Private _Code As String
	Private _IsApplied As Boolean

#Region "Ctor"
	''' <summary>
	''' The constructor is private, so instances come only from Create or FromXml, and both reject a
	''' null provider.
	''' </summary>
	Private Sub New(provider As Provider)
		MyBase.New(provider)
	End Sub

	Public Shared Function Create(provider As Provider) As ExplorerCellFormattingRule
		If provider Is Nothing Then Throw New ArgumentNullException("provider")

		Return New ExplorerCellFormattingRule(provider)
	End Function
#End Region

	Public Property ExplorerCellFormattingRuleId As Integer
		Get
			Return _ExplorerCellFormattingRuleId
		End Get
		Set(value As Integer)
			_ExplorerCellFormattingRuleId = value
		End Set
	End Property

	Public Property ParentId As Integer
		Get
			Return _ParentId
		End Get
		Set(value As Integer)
			_ParentId = value
		End Set
	End Property

	Public Property ParentNodeType As NodeType
		Get
			Return _ParentNodeType
		End Get
		Set(value As NodeType)
			_ParentNodeType = value
		End Set
	End Property

	Public Property FontColor As Color
		Get
			Return _FontColor
		End Get
		Set(value As Color)
			_FontColor = value
		End Set
	End Property

	''' <summary>
	''' ARGB integer view of FontColor used for persistence; setting it rebuilds FontColor from the
	''' integer, e.g. -65536 (0xFFFF0000) gives opaque red.
	''' </summary>
	Public Property ArgbFontColor As Integer
		Get
			Return FontColor.ToArgb()
		End Get
		Set(value As Integer)
			FontColor = Color.FromArgb(value)
		End Set
	End Property

	Public Property BackColor As Color
		Get
			Return _BackColor
		End Get
		Set(value As Color)
			_BackColor = value
		End Set
	End Property

	''' <summary>
	''' ARGB integer view of BackColor, converted the same way as ArgbFontColor.
	''' </summary>
	Public Property ArgbBackColor As Integer
		Get
			Return BackColor.ToArgb()
		End Get
		Set(value As Integer)
			BackColor = Color.FromArgb(value)
		End Set
	End Property

	Public Property XmlCondition As String
		Get
			Return _XmlCondition
		End Get
		Set(value As String)
			_XmlCondition = value
		End Set
	End Property

	Public Property Code As String
		Get
			Return _Code
		End Get
		Set(value As String)
			_Code = value
		End Set
	End Property

	''' <summary>
	''' A new list is built on every read, so changes to the returned list do not affect the rule.
	''' </summary>
	Public ReadOnly Property FieldNames As List(Of String)
		Get
			Dim fieldNameList As New List(Of String)
			If Not String.IsNullOrEmpty(_Code) Then
				' Matches bracketed word tokens, e.g. "[Status] = 1 AND [Owner] <> [Status]"
				' yields Status, Owner, Status, keeping duplicates in order; because \w excludes
				' spaces, "[Client Name]" is not matched.
				Dim expression As New Regex("\[\w+\]")
				Dim matches As MatchCollection = expression.Matches(_Code)
				For Each match As Match In matches
					' A \w+ match cannot contain brackets, so the two trims remove exactly the
					' enclosing pair.
					fieldNameList.Add(match.Value.Trim("["c).Trim("]"c))
				Next
			End If
			Return fieldNameList
		End Get
	End Property

	''' <summary>
	''' True when Code mentions the label of an offered built-in field from the file designer range.
	''' </summary>
	Public ReadOnly Property IsProjectOnlyRule As Boolean
		Get
			Return IsConditionSupportedForFilesOnly(Provider, Code)
		End Get
	End Property

	''' <summary>
	''' True when Code mentions the label of an offered built-in field from the document designer
	''' range.
	''' </summary>
	Public ReadOnly Property IsDocumentOnlyRule As Boolean
		Get
			Return IsConditionSupportedForDocumentsOnly(Provider, Code)
		End Get
	End Property

	Public Property IsApplied As Boolean
		Get
			Return _IsApplied
		End Get
		Set(value As Boolean)
			_IsApplied = value
		End Set
	End Property

#Region "Xml"
	''' <summary>
	''' Attribute keys are abbreviated, and FromXml reads the same keys, so a key renamed here must
	''' also be renamed there.
	''' </summary>
	Public Overrides Function ToXml(parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
		Dim element As System.Xml.XmlElement = MyBase.ToXml(parentElement)

		SetAttribute(element, "id", ExplorerCellFormattingRuleId)
		SetAttribute(element, "pId", ParentId)
		SetAttribute(element, "pT", CInt(ParentNodeType))
		SetAttribute(element, "xC", XmlCondition)
		SetAttribute(element, "c", Code)
		SetAttribute(element, "fC", ArgbFontColor)
		SetAttribute(element, "bC", ArgbBackColor)
		SetAttribute(element, "a", IsApplied)
		Return element
	End Function

	Public Shared Function FromXml(provider As Provider, currentElement As System.Xml.XmlElement) As ExplorerCellFormattingRule
		If provider Is Nothing Then Throw New ArgumentNullException("provider")

		' Rejects any element whose tag name differs from the class name before reading
		' attributes.
		If currentElement.Name <> GetType(ExplorerCellFormattingRule).Name Then
			Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(ExplorerCellFormattingRule).Name, currentElement.Name))
		End If

		Dim rule As New ExplorerCellFormattingRule(provider)
		With rule
			.ExplorerCellFormattingRuleId = GetInteger(currentElement, "id")
			.XmlCondition = GetString(currentElement, "xC")
			.Code = GetString(currentElement, "c")
			.ArgbFontColor = GetInteger(currentElement, "fC")
			.ArgbBackColor = GetInteger(currentElement, "bC")
			.IsApplied = GetBoolean(currentElement, "a")
			' pId and pT are optional; when absent, ParentId stays 0 and ParentNodeType stays the
			' NodeType value 0.
			If currentElement.Attributes("pId") IsNot Nothing Then
				.ParentId = GetInteger(currentElement, "pId")
			End If
			If currentElement.Attributes("pT") IsNot Nothing Then
				.ParentNodeType = CType(GetInteger(currentElement, "pT"), NodeType)
			End If
		End With
		Return rule
	End Function

	''' <summary>
	''' Wraps an element named after the runtime type inside a root "font" element; with a null font
	''' the inner element carries no attributes.
	''' </summary>
	Private Function PackFontXml(fontToPack As Font) As String
		Dim xmlDoc As New System.Xml.XmlDocument
		Dim fontElement As System.Xml.XmlElement = xmlDoc.CreateElement("font")
		Dim objectElement As System.Xml.XmlElement = fontElement.OwnerDocument.CreateElement(Me.GetType().Name)
		fontElement.AppendChild(objectElement)
		xmlDoc.AppendChild(fontElement)
		If fontToPack IsNot Nothing Then
			SetAttribute(objectElement, "fontName", fontToPack.Name)
			SetAttribute(objectElement, "emSize", fontToPack.Size)
			SetAttribute(objectElement, "fontStyle", fontToPack.Style)
			SetAttribute(objectElement, "graphicsUnit", fontToPack.Unit)
			SetAttribute(objectElement, "gdiCharSet", fontToPack.GdiCharSet)
		End If
		Return xmlDoc.OuterXml
	End Function

	''' <summary>
	''' Null or empty input returns Nothing, as does missing fontName or any failure while reading
	''' attributes or constructing the Font, because the Catch swallows it.
	''' </summary>
	Private Shared Function UnPackFontXml(xml As String) As Font
		If String.IsNullOrEmpty(xml) Then
			Return Nothing
		End If
		Dim xmlDoc As New System.Xml.XmlDocument
		xmlDoc.XmlResolver = Nothing
		xmlDoc.LoadXml(xml)

		Dim currentElement As System.Xml.XmlElement
		Dim fontElement As System.Xml.XmlElement = TryCast(xmlDoc.SelectSingleNode("font"), System.Xml.XmlElement)
		' Uses the first child of the "font" root; if that child is not an element, TryCast yields
		' Nothing and the method returns Nothing. Without a "font" root it falls back to the
		' document element itself.
		If fontElement IsNot Nothing AndAlso fontElement.HasChildNodes AndAlso fontElement.ChildNodes.Count > 0 Then
			currentElement = TryCast(fontElement.ChildNodes(0), System.Xml.XmlElement)
		Else
			currentElement = TryCast(xmlDoc.SelectSingleNode("/*"), System.Xml.XmlElement)
		End If

		If currentElement IsNot Nothing AndAlso currentElement.HasAttribute("fontName") Then
			Try
				Dim name As String = GetString(currentElement, "fontName")
				Dim emSize As Single = GetSingle(currentElement, "emSize")
				Dim style As FontStyle = CType(GetInteger(currentElement, "fontStyle"), FontStyle)
				Dim unit As GraphicsUnit = CType(GetInteger(currentElement, "graphicsUnit"), GraphicsUnit)
				Dim gdiCharSet As Byte = GetByte(currentElement, "gdiCharSet")
				Return New Font(name, emSize, style, unit, gdiCharSet)
			Catch
			End Try
		End If
		Return Nothing
	End Function
#End Region

	''' <summary>
	''' Saves this instance. Throws an exception if saving fails.
	''' </summary>
	Public Function Save() As Integer
		' Stores the id the provider returns, so after saving a new rule,
		' ExplorerCellFormattingRuleId holds its assigned id; provider exceptions propagate.
		ExplorerCellFormattingRuleId = Provider.ExplorerCellFormattingRule.Save(Me)
		Return ExplorerCellFormattingRuleId
	End Function

	Public Shared Function LoadByParent(provider As Provider, parentId As Integer, parentType As NodeType) As GartaNiaObjectList(Of ExplorerCellFormattingRule)
		Return provider.ExplorerCellFormattingRule.LoadByParent(parentId, parentType)
	End Function

	Public Shared Function LoadByExplorerColumnDescriptorId(provider As Provider, explorerColumnDescriptorId As Integer) As GartaNiaObjectList(Of ExplorerCellFormattingRule)
		Return provider.ExplorerCellFormattingRule.LoadByExplorerColumnDescriptorId(explorerColumnDescriptorId)
	End Function

	Public Sub Delete()
		' Deletes by the current id only; the in-memory object keeps its values.
		Provider.ExplorerCellFormattingRule.Delete(ExplorerCellFormattingRuleId)
	End Sub

#Region "Clone"
	''' <summary>
	''' Shadows the base Clone to return a typed result; the DirectCast relies on the base Clone
	''' producing an ExplorerCellFormattingRule.
	''' </summary>
	Public Shadows Function Clone() As ExplorerCellFormattingRule
		Return DirectCast(MyBase.Clone, ExplorerCellFormattingRule)
	End Function
#End Region

	''' <summary>
	''' Field base types that a formatting condition may reference.
	''' </summary>
	Public Shared Function GetAvailabelBaseFieldTypeList() As BaseFieldType()
		Return New BaseFieldType() {
			BaseFieldType.Axis,
			BaseFieldType.List,
			BaseFieldType.Number,
			BaseFieldType.DropDownList,
			BaseFieldType.RadioButtonList,
			BaseFieldType.CheckBoxList,
			BaseFieldType.CheckBox,
			BaseFieldType.Date
		}
	End Function

	Public Shared Function GetAvailabelSystemFieldList() As List(Of GartaniaBuiltInField)
		Dim fieldList As New List(Of GartaniaBuiltInField)
		fieldList.Add(GartaniaBuiltInField.SystemStatus)
		fieldList.Add(GartaniaBuiltInField.ClientName)
		fieldList.Add(GartaniaBuiltInField.ProjectName)
		fieldList.Add(GartaniaBuiltInField.PrimaryReferenceNumber)
		fieldList.Add(GartaniaBuiltInField.SecondaryReferenceNumber)
		fieldList.Add(GartaniaBuiltInField.CprNumber)

		fieldList.Add(GartaniaBuiltInField.DocumentName)
		fieldList.Add(GartaniaBuiltInField.DocumentStatus)
		fieldList.Add(GartaniaBuiltInField.WipAuthor)
		fieldList.Add(GartaniaBuiltInField.WipUsername)
		fieldList.Add(GartaniaBuiltInField.PublishedBy)
		fieldList.Add(GartaniaBuiltInField.UpdatedAt)
		fieldList.Add(GartaniaBuiltInField.PublishDate)
		fieldList.Add(GartaniaBuiltInField.PublishNumber)
		fieldList.Add(GartaniaBuiltInField.TemplateName)
		fieldList.Add(GartaniaBuiltInField.PageCount)

		fieldList.Add(GartaniaBuiltInField.ExtraInfomation01)
		fieldList.Add(GartaniaBuiltInField.ExtraInfomation02)
		fieldList.Add(GartaniaBuiltInField.SentToPrinting)
		fieldList.Add(GartaniaBuiltInField.PrintingLocation)
		' Walks the values strictly between the document designer area markers and keeps only
		' Axis-typed fields, leaving out the project row and column headings.
		For fieldType As GartaniaBuiltInField = GartaniaBuiltInField.DocumentDesigner_Area + 1 To GartaniaBuiltInField.DocumentDesigner_AreaEnd - 1
			If Converting.ConvertToBaseFieldType(fieldType) = BaseFieldType.Axis AndAlso fieldType <> GartaniaBuiltInField.ProjectRowheading AndAlso fieldType <> GartaniaBuiltInField.ProjectColumnHeading Then
				fieldList.Add(fieldType)
			End If
		Next

		' Same walk over the file designer area markers, with no exclusions.
		For fieldType As GartaniaBuiltInField = GartaniaBuiltInField.FileDesigner_Area + 1 To GartaniaBuiltInField.FileDesigner_AreaEnd - 1
			If Converting.ConvertToBaseFieldType(fieldType) = BaseFieldType.Axis Then
				fieldList.Add(fieldType)
			End If
		Next

		Return fieldList
	End Function

	''' <summary>
	''' Returns True if the specified condition condition be applied to documents
	''' </summary>
	Public Shared Function IsConditionSupportedForDocumentsOnly(provider As Provider, condition As String) As Boolean
		' An empty or Nothing condition is never document-only.
		If String.IsNullOrEmpty(condition) Then Return False

		' Both sides are lowercased, so matching ignores case; the match is a plain substring
		' test, so a label that appears inside a longer word or literal also counts.
		condition = condition.ToLower()
		Dim testValue As String
		Dim fieldList As List(Of GartaniaBuiltInField) = GetAvailabelSystemFieldList()
		For fieldType As GartaniaBuiltInField = GartaniaBuiltInField.DocumentDesigner_Area + 1 To GartaniaBuiltInField.DocumentDesigner_AreaEnd - 1
			' Only fields that the system field list offers are tested, so the excluded row and
			' column headings never make a condition document-only.
			If fieldList.Contains(fieldType) Then
				testValue = EnumValueToLabel.EnumValueToString(provider, fieldType).ToLower()
				If condition.Contains(testValue) Then
					Return True
				End If
			End If
		Next
		Return False
	End Function

	''' <summary>
	''' Returns True if the specified condition condition be applied to projects
	''' </summary>
	Public Shared Function IsConditionSupportedForFilesOnly(provider As Provider, condition As String) As Boolean
		' Mirror of the document check, scanning the file designer range instead; an empty
		' condition returns False.
		If String.IsNullOrEmpty(condition) Then Return False

		condition = condition.ToLower()
		Dim testValue As String
		Dim fieldList As List(Of GartaniaBuiltInField) = GetAvailabelSystemFieldList()
		For fieldType As GartaniaBuiltInField = GartaniaBuiltInField.FileDesigner_Area + 1 To GartaniaBuiltInField.FileDesigner_AreaEnd - 1
			If fieldList.Contains(fieldType) Then
				testValue = EnumValueToLabel.EnumValueToString(provider, fieldType).ToLower()
				If condition.Contains(testValue) Then
					Return True
				End If
			End If
		Next
		Return False
	End Function

	''' <summary>
	''' Rules are reloaded through the shared Load functions rather than in place, so this override
	''' does nothing.
	''' </summary>
	Public Overrides Sub Reload()
		' Not supported.
	End Sub

End Class
End Namespace
