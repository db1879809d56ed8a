' Abstract base for merging values into Word and Excel Open XML packages, with a factory that
' picks the subclass by file type. PerformMerge first makes sure the package has a custom
' properties part, opening the file or stream with a short retry loop and closing it again, and
' then hands control to the subclass Merge. Shared helpers find or append custom property nodes by
' case-insensitive name, give new nodes the next PropertyId, and replace each value with a single
' string child. MergeProperties and MergeStandartProperties write the property set into the
' custom, core and extended parts that subclasses return. The class also extracts signing markers
' and builds Open XML validator reports.
Imports GartaNia.Fundamentals.Extensions
Imports GartaNia.Fundamentals.Model.Merge
Imports GartaNia.Fundamentals.OpenXmlExtension
Imports System.IO
Imports System.IO.Packaging
Imports System.Threading
Imports System.Xml
Imports DocumentFormat.OpenXml
Imports DocumentFormat.OpenXml.Packaging
Imports DocumentFormat.OpenXml.Validation
Imports Namespaces = GartaNia.Fundamentals.Constants.Namespaces
Imports Enums = GartaNia.Fundamentals.Enums
Imports System.Text.RegularExpressions
Imports GartaNia.Fundamentals
Imports DocumentFormat.OpenXml.ExtendedProperties
Imports Wordprocessing = DocumentFormat.OpenXml.Wordprocessing

Namespace Office2007merge
''' <summary>
''' This class serves as the base class for the DocxDocument and XlsxDocument classes.
''' The subclasses populate the custom properties and the cell formulas/values.
''' </summary>
Public MustInherit Class OfficeDocument

#Region " Constants and Variables "

#Region " Constants "

	''' <summary>
	''' Used when the custom properties part is added by hand through System.IO.Packaging; the
	''' relationship type is also how CheckCreateCustomProperties detects that the part already
	''' exists.
	''' </summary>
	Public Const DocumentRelationshipType As String = "http://schemas.openxmlformats.org/officeDocument/2006/relationships/officeDocument"
	Public Const CustomPropertiesRelationshipType As String = "http://schemas.openxmlformats.org/officeDocument/2006/relationships/custom-properties"
	Public Const CustomPropertiesSchema As String = "http://schemas.openxmlformats.org/officeDocument/2006/custom-properties"
	Public Const CustomVTypesSchema As String = "http://schemas.openxmlformats.org/officeDocument/2006/docPropsVTypes"

	''' <summary>
	''' Matched case-sensitively against StandardPropertyNames in MergeStandartProperties. Author,
	''' Comments and Status go to the core properties Creator, Description and ContentStatus;
	''' Company and Manager go to the extended properties part.
	''' </summary>
	Public Const _Author As String = "Author"
	Public Const _Category As String = "Category"
	Public Const _Comments As String = "Comments"
	Public Const _Company As String = "Company"
	Public Const _Keywords As String = "Keywords"
	Public Const _Manager As String = "Manager"
	Public Const _Subject As String = "Subject"
	Public Const _Title As String = "Title"
	Public Const _Status As String = "Status"

#End Region

#Region " Variables "

	Private _OpenXmlPropertySet As OpenXmlPropertySet
	Private _InputFileName As String
	Private _InputStream As Stream
	Private _MergeOnlyProperties As Boolean = False

#End Region

#End Region

#Region " Properties "

	Public Property OpenXmlPropertySet() As OpenXmlPropertySet
		Get
			Return _OpenXmlPropertySet
		End Get
		Set(ByVal value As OpenXmlPropertySet)
			_OpenXmlPropertySet = value
		End Set
	End Property

	Public Property InputFileName As String
		Get
			Return _InputFileName
		End Get
		Set(ByVal Value As String)
			_InputFileName = Value
		End Set
	End Property

	Public Property InputStream As Stream
		Get
			Return _InputStream
		End Get
		Set(ByVal Value As Stream)
			_InputStream = Value
		End Set
	End Property

	Public Property MergeOnlyProperties As Boolean
		Get
			Return _MergeOnlyProperties
		End Get
		Set(ByVal Value As Boolean)
			_MergeOnlyProperties = Value
		End Set
	End Property

#End Region

#Region " Constructor "

	''' <summary>
	''' Both constructors normalize the property set before storing it. Because only array elements
	''' are rewritten, the caller's own arrays see the changes too.
	''' </summary>
	Protected Sub New(ByVal inputFileName As String, ByVal openXmlPropertySet As OpenXmlPropertySet)
		FixMergeProperties(openXmlPropertySet)
		_InputFileName = inputFileName
		_OpenXmlPropertySet = openXmlPropertySet
	End Sub

	''' <summary>
	''' When no file name is set, OpenCustomPropertiesPackage opens this stream instead, with
	''' ReadWrite access, so the stream has to allow both reading and writing.
	''' </summary>
	Protected Sub New(ByVal inputStream As Stream, ByVal openXmlPropertySet As OpenXmlPropertySet)
		FixMergeProperties(openXmlPropertySet)
		_InputStream = inputStream
		_OpenXmlPropertySet = openXmlPropertySet
	End Sub

#End Region

#Region " Methods "
	''' <summary>
	''' Word is tested before Excel. Any other file returns Nothing, so callers must check the
	''' result before calling PerformMerge.
	''' </summary>
	Public Shared Function Create(ByVal inputFileName As String, ByVal openXmlPropertySet As OpenXmlPropertySet) As OfficeDocument
		If OpenXmlDocument.IsNewOfficeWordDocument(inputFileName) Then
			Return New DocxDocument(inputFileName, openXmlPropertySet)
		ElseIf OpenXmlDocument.IsNewOfficeExcelDocument(inputFileName) Then
			Return New XlsxDocument(inputFileName, openXmlPropertySet)
		End If
		Return Nothing
	End Function

	''' <summary>
	''' In this method we make certain manipulations with document before merge
	''' </summary>
	Public Sub PerformMerge()
		' The package opened here is closed before Merge runs. As a result, Merge sees a package
		' that already holds a custom properties part whenever custom properties are to be
		' assigned.
		CheckCreateCustomProperties()
		Merge()
	End Sub

	''' <summary>
	''' Perform the merge to the document
	''' </summary>
	Public MustOverride Sub Merge()

	''' <summary>
	''' Writes the custom and standard property values into the custom properties part.
	''' </summary>
	Protected Sub MergeProperties(openXmlDocument As OpenXmlPackage)
		Dim customProperties As CustomFilePropertiesPart
		' Everything in this method, including the standard names, is written only when at least
		' one custom name exists. Names, values and types are parallel arrays indexed by the same
		' position.
		If Not OpenXmlPropertySet.CustomPropertyNames Is Nothing AndAlso OpenXmlPropertySet.CustomPropertyNames.Length <> 0 Then
			customProperties = GetCustomProperties(openXmlDocument)
			For i As Integer = 0 To OpenXmlPropertySet.CustomPropertyNames.Length - 1
				Try
					' GetCustomProperty finds or appends the node, and InsertPropertyValue
					' replaces its value. Any exception, including an IndexOutOfRange from a
					' shorter values or types array, skips just this entry.
					InsertPropertyValue(GetCustomProperty(customProperties, OpenXmlPropertySet.CustomPropertyNames(i)), OpenXmlPropertySet.CustomPropertyValues(i), OpenXmlPropertySet.CustomPropertyValueTypes(i))
				Catch ex As Exception
					'Ignore exceptions on invalid property names
				End Try
			Next

			If (Not OpenXmlPropertySet.StandardPropertyNames Is Nothing AndAlso OpenXmlPropertySet.StandardPropertyNames.Length > 0) Then

				For j As Integer = 0 To OpenXmlPropertySet.StandardPropertyNames.Length - 1
					Try
						' Standard names are also stored as custom properties here, in addition to
						' the core and extended values that MergeStandartProperties writes.
						InsertPropertyValue(GetCustomProperty(customProperties, OpenXmlPropertySet.StandardPropertyNames(j)), OpenXmlPropertySet.StandardPropertyValues(j), OpenXmlPropertySet.StandardPropertyValueTypes(j))
					Catch ex As Exception
						'Ignore exceptions on invalid property names
					End Try
				Next
			End If
			'Save the merged properties back.
			If customProperties.Properties IsNot Nothing Then
				customProperties.Properties.Save()
			Else
				' Properties is still Nothing only if no name reached GetCustomProperty's creation
				' step, for example when every name was empty. In that case the part is deleted
				' instead of being saved empty.
				openXmlDocument.DeletePart(customProperties)
			End If
		End If
	End Sub

	''' <summary>
	''' Each known name is located with Array.IndexOf, so with duplicate names the first occurrence
	''' wins. Names other than the nine constants are ignored here, and StandardPropertyValues must
	''' be at least as long as the names array.
	''' </summary>
	Protected Sub MergeStandartProperties(openXmlDocument As OpenXmlPackage)
		If OpenXmlPropertySet.StandardPropertyNames Is Nothing OrElse OpenXmlPropertySet.StandardPropertyNames.Length = 0 Then
			Exit Sub
		End If

		Dim i As Integer
		' A Nothing result only skips the core properties; Company and Manager are still processed
		' below.
		Dim props = GetPackageProperties(openXmlDocument)
		If props IsNot Nothing Then
			If OpenXmlPropertySet.StandardPropertyNames.Contains(_Author) Then
				i = Array.IndexOf(OpenXmlPropertySet.StandardPropertyNames, _Author)
				props.Creator = OpenXmlPropertySet.StandardPropertyValues(i)
			End If
			If OpenXmlPropertySet.StandardPropertyNames.Contains(_Category) Then
				i = Array.IndexOf(OpenXmlPropertySet.StandardPropertyNames, _Category)
				props.Category = OpenXmlPropertySet.StandardPropertyValues(i)
			End If
			If OpenXmlPropertySet.StandardPropertyNames.Contains(_Comments) Then
				i = Array.IndexOf(OpenXmlPropertySet.StandardPropertyNames, _Comments)
				props.Description = OpenXmlPropertySet.StandardPropertyValues(i)
			End If
			If OpenXmlPropertySet.StandardPropertyNames.Contains(_Subject) Then
				i = Array.IndexOf(OpenXmlPropertySet.StandardPropertyNames, _Subject)
				props.Subject = OpenXmlPropertySet.StandardPropertyValues(i)
			End If
			If OpenXmlPropertySet.StandardPropertyNames.Contains(_Status) Then
				i = Array.IndexOf(OpenXmlPropertySet.StandardPropertyNames, _Status)
				props.ContentStatus = OpenXmlPropertySet.StandardPropertyValues(i)
			End If
			If OpenXmlPropertySet.StandardPropertyNames.Contains(_Keywords) Then
				i = Array.IndexOf(OpenXmlPropertySet.StandardPropertyNames, _Keywords)
				props.Keywords = OpenXmlPropertySet.StandardPropertyValues(i)
			End If
			If OpenXmlPropertySet.StandardPropertyNames.Contains(_Title) Then
				i = Array.IndexOf(OpenXmlPropertySet.StandardPropertyNames, _Title)
				props.Title = OpenXmlPropertySet.StandardPropertyValues(i)
			End If
		End If

		' Missing Company or Manager elements are created before their text is set. If the part or
		' its root is absent, both values are silently dropped and nothing is saved.
		Dim extendedPart = GetExtendedFileProperties(openXmlDocument)
		If extendedPart IsNot Nothing AndAlso extendedPart.Properties IsNot Nothing Then
			If OpenXmlPropertySet.StandardPropertyNames.Contains(_Company) Then
				i = Array.IndexOf(OpenXmlPropertySet.StandardPropertyNames, _Company)
				If extendedPart.Properties.Company Is Nothing Then
					extendedPart.Properties.Company = New Company()
				End If
				extendedPart.Properties.Company.Text = OpenXmlPropertySet.StandardPropertyValues(i)
			End If
			If OpenXmlPropertySet.StandardPropertyNames.Contains(_Manager) Then
				i = Array.IndexOf(OpenXmlPropertySet.StandardPropertyNames, _Manager)
				If extendedPart.Properties.Manager Is Nothing Then
					extendedPart.Properties.Manager = New Manager()
				End If
				extendedPart.Properties.Manager.Text = OpenXmlPropertySet.StandardPropertyValues(i)
			End If

			extendedPart.Properties.Save()
		End If
	End Sub

	''' <summary>
	''' Callers dereference the returned part's Properties without checking the part itself, so
	''' implementations must return a part object rather than Nothing.
	''' </summary>
	Protected MustOverride Function GetCustomProperties(openXmlDocument As OpenXmlPackage) As CustomFilePropertiesPart

	''' <summary>
	''' May return Nothing; MergeStandartProperties then skips the core properties.
	''' </summary>
	Protected MustOverride Function GetPackageProperties(openXmlDocument As OpenXmlPackage) As IPackageProperties

	''' <summary>
	''' May return Nothing, or a part without a root; both cases skip Company and Manager.
	''' </summary>
	Protected MustOverride Function GetExtendedFileProperties(openXmlDocument As OpenXmlPackage) As ExtendedFilePropertiesPart

	''' <summary>
	''' In this method, check if custom properties exists. Create them if they don't exists
	''' </summary>
	Private Sub CheckCreateCustomProperties()
		' The part is added only when custom properties will actually be assigned; InputFileName
		' is opened here, or InputStream when no file name is set.
		If OpenXmlPropertySet Is Nothing OrElse Not OpenXmlPropertySet.AssignProperties OrElse OpenXmlPropertySet.CustomPropertyNames Is Nothing OrElse OpenXmlPropertySet.CustomPropertyNames.Length = 0 Then Exit Sub
		Dim openXmlDocument As Package
		Try
			' Waits up to 3000 ms in 500 ms steps, which allows at most six attempts. The sixth
			' failure brings the counter to 3000, the loop ends and the result is Nothing.
			openXmlDocument = OpenCustomPropertiesPackage(3000)
			If openXmlDocument IsNot Nothing Then
				' Only package-level relationships of the custom-properties type are counted.
				' Adding the part only when none exists lets PerformMerge run repeatedly without
				' creating duplicate parts.
				If (From r As PackageRelationship In openXmlDocument.GetRelationshipsByType(CustomPropertiesRelationshipType)).Count = 0 Then
					AddCustomFilePropertiesPart(openXmlDocument)
				End If
			End If
		Catch
		Finally
			' Any failure while opening or adding the part is swallowed. Closing the package
			' writes an added part back to the file or stream.
			If openXmlDocument IsNot Nothing Then openXmlDocument.Close()
		End Try
	End Sub

	Private Function OpenCustomPropertiesPackage(waitTimeForLockedFiles As Integer) As Package
		Dim result As Package = Nothing
		Dim startTime As Integer = 0
		Const sleepTime As Integer = 500
		While startTime < waitTimeForLockedFiles
			Try
				' A non-empty file name takes precedence; the stream is used only when no file
				' name is set.
				If String.IsNullOrEmpty(InputFileName) AndAlso InputStream IsNot Nothing Then
					result = Package.Open(InputStream, FileMode.Open, FileAccess.ReadWrite)
				Else
					result = Package.Open(InputFileName, FileMode.Open, FileAccess.ReadWrite)
				End If
			Catch ex As FileFormatException
				'do nothing because this is not the type of open XML file we are interested in.
			Catch ex As Exception
				' A FileFormatException means the input is not a package, so it falls through to
				' Exit While without retrying. Any other exception, such as a file locked by
				' another process, sleeps and tries again.
				Thread.Sleep(sleepTime)
				startTime += sleepTime
				Continue While
			End Try
			Exit While
		End While
		Return result
	End Function

	''' <summary>
	''' Add a CustomFilePropertiesPart to the package.
	''' </summary>
	''' <param name="openXmlDocument">Package where the CustomFilePropertiesPart is added.</param>
	''' <returns>Recently added CustomFilePropertiesPart</returns>
	Public Function AddCustomFilePropertiesPart(ByVal openXmlDocument As Package) As PackagePart
		Dim nt As New NameTable()
		Dim nsManager As New XmlNamespaceManager(nt)
		nsManager.AddNamespace("d", CustomPropertiesSchema)
		nsManager.AddNamespace("vt", CustomVTypesSchema)
		' The part URI is fixed. CreatePart throws if a part already exists at that URI;
		' CheckCreateCustomProperties calls this method only when no custom-properties
		' relationship is present.
		Dim customDocumentUri As New Uri("/docProps/custom.xml", UriKind.Relative)
		Dim customXmlDoc As New XmlDocument(nt)
		Dim node As XmlNode = Nothing

		'The current value for the content type for custom file properties part as taken from generated OpenXML documents.
		Dim customPart As PackagePart = openXmlDocument.CreatePart(customDocumentUri, "application/vnd.openxmlformats-officedocument.custom-properties+xml")

		'The root node "Properties" needs to be added and initialized.
		node = customXmlDoc.CreateElement("Properties", CustomPropertiesSchema)
		' The vt prefix is declared on the root as a plain xmlns attribute, matching custom.xml
		' files in which each value is a vt-typed element.
		node.Attributes.Append(customXmlDoc.CreateAttribute("xmlns:vt"))
		node.Attributes("xmlns:vt").Value = CustomVTypesSchema
		customXmlDoc.AppendChild(node)

		'The relationship for the custom properties part needs to be added.
		openXmlDocument.CreateRelationship(customDocumentUri, TargetMode.Internal, CustomPropertiesRelationshipType)

		' FileMode.Create truncates the part stream, so the part holds only the empty Properties
		' root.
		customXmlDoc.Save(customPart.GetStream(FileMode.Create, FileAccess.Write))
		Return customPart
	End Function

	'--------------------------------------------------------------------------------------------
	''' <summary>
	''' Gets or adds the CustomProperty node for the property name.
	''' </summary>
	Public Shared Function GetCustomProperty(ByVal customProperties As CustomFilePropertiesPart, ByVal propertyName As String) As DocumentFormat.OpenXml.CustomProperties.CustomDocumentProperty
		' Null or empty names return Nothing, which InsertPropertyValue treats as a no-op.
		If String.IsNullOrEmpty(propertyName) Then Return Nothing

		Dim result As DocumentFormat.OpenXml.CustomProperties.CustomDocumentProperty = Nothing
		If customProperties.Properties IsNot Nothing Then
			For Each prop As DocumentFormat.OpenXml.CustomProperties.CustomDocumentProperty In customProperties.Properties
				' Both sides are lowercased and the first match wins, so a request for "Title"
				' reuses an existing node named "title".
				If prop.Name.Value.ToLower() = propertyName.ToLower() Then
					result = prop
					Exit For
				End If
			Next
		Else
			' A part without a root gets a new empty Properties element so that the new node can
			' be appended to it.
			customProperties.Properties = New DocumentFormat.OpenXml.CustomProperties.Properties()
		End If

		If result Is Nothing Then
			result = New DocumentFormat.OpenXml.CustomProperties.CustomDocumentProperty()
			result.Name = propertyName
			result.LinkTarget = Nothing
			'See ECM-114.
			'In the sample generated documents xls there is nothing before "{}" in the FormatId attribute
			result.FormatId = "{D5CDD505-2E9C-101B-9397-08002B2CF9AE}"
			' The new node is given one more than the highest PropertyId already present, and
			' never less than 2.
			result.PropertyId = GetLastCustomPropertyId(customProperties)
			customProperties.Properties.AppendChild(Of DocumentFormat.OpenXml.CustomProperties.CustomDocumentProperty)(result)
		End If
		Return result
	End Function

	''' <summary>
	''' Gets the PropertyId for a new CustomProperty node.
	''' </summary>
	Public Shared Function GetLastCustomPropertyId(ByVal customProperties As CustomFilePropertiesPart) As Integer
		' Traced: with no nodes, 0 + 1 = 1, which is raised to 2; with existing ids 2 and 5 the
		' result is 6. Gaps in the numbering are left as they are.
		Dim Result As Integer = 0
		If customProperties.Properties IsNot Nothing Then
			For Each Prop As DocumentFormat.OpenXml.CustomProperties.CustomDocumentProperty In customProperties.Properties
				If Prop.PropertyId.Value > Result Then
					Result = Prop.PropertyId
				End If
			Next
		End If
		Result += 1
		If Result < 2 Then
			Result = 2 'The first Id must be greater than 1
		End If
		Return Result
	End Function

	''' <summary>
	''' Replaces or inserts the value for the custom property. The custom property nodes use the Union method to allow only one typed node.
	''' </summary>
	Public Shared Sub InsertPropertyValue(ByVal customProperty As DocumentFormat.OpenXml.CustomProperties.CustomDocumentProperty, ByVal newValue As String, ByVal newValueType As Enums.MergeValueType)
		' A Nothing property, which comes from an empty name, is ignored. A Nothing value is
		' written as an empty string.
		If customProperty Is Nothing Then Exit Sub
		If newValue Is Nothing Then newValue = String.Empty
		' Removing every child first leaves exactly one typed value, so a property that held a
		' number or date before becomes a string.
		customProperty.RemoveAllChildren()
		If newValueType = Enums.MergeValueType.FormattedText Then
			' FormattedText values have their formatting removed by RemoveFormatting. Every other
			' type is stored as plain text, unchanged.
			customProperty.VTLPWSTR = New DocumentFormat.OpenXml.VariantTypes.VTLPWSTR(FormattedText.RemoveFormatting(newValue))
		Else 'Plain text by default.
			customProperty.VTLPWSTR = New DocumentFormat.OpenXml.VariantTypes.VTLPWSTR(newValue)
		End If
	End Sub

	''' <summary>
	''' Extract the signing properties from the document
	''' </summary>
	Public Function ExtractSigningProperties() As SigningProperties
		' Works only from InputFileName, which is opened read-write because the three marker
		' properties are deleted after they are read. Returns Nothing for files that are neither
		' Word nor Excel.
		Dim result As New SigningProperties
		Dim document As OpenXmlPackage
		If OpenXmlDocument.IsNewOfficeWordDocument(InputFileName) Then
			document = WordprocessingDocument.Open(InputFileName, True)
		ElseIf OpenXmlDocument.IsNewOfficeExcelDocument(InputFileName) Then
			document = SpreadsheetDocument.Open(InputFileName, True)
		Else
			Return Nothing
		End If
		Dim customProperties As CustomFilePropertiesPart
		Dim customProperty As DocumentFormat.OpenXml.CustomProperties.CustomDocumentProperty
		Dim s_RoletypeId, s_SkipRequestSigningForm, s_SkipSigningMarkerEditor As String
		Using document
			customProperties = GetCustomProperties(document)
			If customProperties.Properties IsNot Nothing Then
				' GetCustomProperty appends a node when the name is missing, so this lookup never
				' returns Nothing. An absent marker yields empty text, and Remove deletes the node
				' that was just added, leaving the document unchanged for that marker.
				customProperty = GetCustomProperty(customProperties, "##SigningRoleTypeId##")
				If customProperty IsNot Nothing Then
					s_RoletypeId = customProperty.InnerText
					customProperty.Remove()
				End If
				customProperty = GetCustomProperty(customProperties, "##SkipRequestSigningForm##")
				If customProperty IsNot Nothing Then
					s_SkipRequestSigningForm = customProperty.InnerText
					customProperty.Remove()
				End If
				customProperty = GetCustomProperty(customProperties, "##SkipSigningMarkerEditor##")
				If customProperty IsNot Nothing Then
					s_SkipSigningMarkerEditor = customProperty.InnerText
					customProperty.Remove()
				End If
				' The removals are saved before Using disposes the package.
				customProperties.Properties.Save()
			End If
		End Using
		If Not String.IsNullOrEmpty(s_RoletypeId) Then
			' Only non-empty text is parsed; text that is not an integer makes TryParse write
			' zero.
			Integer.TryParse(s_RoletypeId, result.RoletypeId)
		End If
		Dim b As Boolean
		' Boolean.TryParse accepts "true" and "false" in any letter case; any other text leaves
		' the flag unchanged.
		If Not String.IsNullOrEmpty(s_SkipRequestSigningForm) AndAlso Boolean.TryParse(s_SkipRequestSigningForm, b) Then
			result.SkipForm = b
		End If
		If Not String.IsNullOrEmpty(s_SkipSigningMarkerEditor) AndAlso Boolean.TryParse(s_SkipSigningMarkerEditor, b) Then
			result.SkipWSME = b
		End If

		Return result
	End Function

	''' <summary>
	''' Replaces every character that is neither a digit nor a minus sign with a period. For
	''' example, "-3,75" becomes "-3.75". Empty or null input returns an empty string.
	''' </summary>
	Public Shared Function FixDouble(doubleValue As String) As String
		If String.IsNullOrEmpty(doubleValue) Then
			Return String.Empty
		End If

		Dim chars As Char() = doubleValue.ToCharArray()
		For i As Integer = 0 To chars.Length - 1
			If Not IsNumeric(chars(i)) AndAlso chars(i) <> "-"c Then
				chars(i) = "."c
			End If
		Next

		Return New String(chars)
	End Function

	''' <summary>
	''' Normalizes line endings to CRLF. Traced: "a\nb" becomes "a\r\nb"; "a\r\nb" first becomes
	''' "a\r\r\nb" and the second Replace turns it back into "a\r\nb".
	''' </summary>
	Public Shared Function FixNewValue(newValue As String) As String
		If String.IsNullOrEmpty(newValue) Then
			Return newValue
		End If

		Return newValue.Replace(vbLf, vbCrLf).Replace(vbCr & vbCr, vbCr)
	End Function

	'ECM-1495
	Public Shared Function ValidateDocument(filepath As String) As String
		If String.IsNullOrEmpty(filepath) Then
			Return "Path is empty!"
		End If
		If Path.GetExtension(filepath).ToLower() = ".xlsx" Then
			Return ValidateExcelDocument(filepath)
		End If

		If Path.GetExtension(filepath).ToLower() = ".docx" Then
			Return ValidateWordDocument(filepath)
		End If
		Return "Unable to validate file if this extension!"
	End Function
	''' <summary>
	''' Each error becomes a numbered block with one field per line, and the report ends with
	''' "count=N", so a valid document yields just "count=0". An exception during validation
	''' replaces the whole report with the exception message.
	''' </summary>
	Public Shared Function ValidateWordDocument(filepath As String) As String
		Dim result As String = String.Empty
		Using wordDoc As WordprocessingDocument = WordprocessingDocument.Open(filepath, True)
			Try
				Dim validator As New OpenXmlValidator()
				Dim count As Integer = 0
				For Each e As ValidationErrorInfo In validator.Validate(wordDoc)
					count += 1
					result += "Error " & count & vbCrLf
					result += "Description: " & e.Description & vbCrLf
					result += "ErrorType: " & CInt(e.ErrorType) & vbCrLf
					result += "Node: " & e.Node.ToString() & vbCrLf
					result += "Path: " & e.Path.XPath & vbCrLf
					result += "Part: " & e.Part.Uri.ToString()
					result += vbCrLf & vbCrLf
				Next
				result += String.Format("count={0}", count)
			Catch ex As Exception
				result = ex.Message
			End Try
			wordDoc.Dispose()
		End Using
		Return result
	End Function

	''' <summary>
	''' Same report as the Word version, but the fields of each error are run together on one line,
	''' with a line break only between errors.
	''' </summary>
	Public Shared Function ValidateExcelDocument(filepath As String) As String
		Dim result As String = String.Empty
		Using spreadDoc As SpreadsheetDocument = SpreadsheetDocument.Open(filepath, True)
			Try
				Dim validator As New OpenXmlValidator()
				Dim count As Integer = 0
				For Each e As ValidationErrorInfo In validator.Validate(spreadDoc)
					count += 1
					result += "Error " & count
					result += "Description: " & e.Description
					result += "ErrorType: " & CInt(e.ErrorType)
					result += "Node: " & e.Node.ToString()
					result += "Path: " & e.Path.XPath
					result += "Part: " & e.Part.Uri.ToString()
					result += vbCrLf
				Next
				result += String.Format("count={0}", count)
			Catch ex As Exception
				result = ex.Message
			End Try
			spreadDoc.Dispose()
		End Using
		Return result
	End Function

	'ECM-1810
	Public Function ValidateCorruptedWordDocument(filepath As String) As String
		Dim result As String = String.Empty
		Using wordDoc As WordprocessingDocument = WordprocessingDocument.Open(filepath, True)
			Dim body = wordDoc.MainDocumentPart.Document.Body
			Dim run = New Wordprocessing.Run(New OpenXmlElement() {New Wordprocessing.Text("some text")})
			body.Append(run)
			Try
				Dim validator As New OpenXmlValidator()
				Dim count As Integer = 0
				For Each e As ValidationErrorInfo In validator.Validate(wordDoc)
					count += 1
					result += "Error " & count
					result += "Description: " & e.Description
					result += "ErrorType: " & CInt(e.ErrorType)
					result += "Node: " & e.Node.ToString()
					result += "Path: " & e.Path.XPath
					result += "Part: " & e.Part.Uri.ToString()
					result += vbCrLf
				Next
				result += String.Format("count={0}", count)
			Catch ex As Exception
				Console.WriteLine(ex.Message)
			End Try
		End Using
		Return result
	End Function

#End Region

#Region " Private Methods "

	''' <summary>
	''' Merge names are lowercased in place, and null entries are skipped in all three arrays.
	''' </summary>
	Private Sub FixMergeProperties(ByRef openXmlPropertySet As OpenXmlPropertySet)
		If openXmlPropertySet Is Nothing Then
			Return
		End If
		Dim i As Int32
		If openXmlPropertySet.MergeNames IsNot Nothing Then
			For i = 0 To openXmlPropertySet.MergeNames.Length - 1
				If openXmlPropertySet.MergeNames(i) IsNot Nothing Then
					openXmlPropertySet.MergeNames(i) = openXmlPropertySet.MergeNames(i).ToLower()
				End If
			Next
		End If

		If openXmlPropertySet.MergeValues IsNot Nothing Then
			For i = 0 To openXmlPropertySet.MergeValues.Length - 1
				If openXmlPropertySet.MergeValues(i) IsNot Nothing Then
					' The lookbehind converts only a line feed that is not already preceded by a
					' carriage return. For example, "a\nb\r\nc" becomes "a\r\nb\r\nc".
					openXmlPropertySet.MergeValues(i) = Regex.Replace(openXmlPropertySet.MergeValues(i), "(?<!\r)\n", vbCrLf)
				End If
			Next
		End If

		If openXmlPropertySet.CustomPropertyValues IsNot Nothing Then
			For i = 0 To openXmlPropertySet.CustomPropertyValues.Length - 1
				If openXmlPropertySet.CustomPropertyValues(i) IsNot Nothing Then
					' Custom property values get the same CRLF normalization before
					' MergeProperties writes them.
					openXmlPropertySet.CustomPropertyValues(i) = Regex.Replace(openXmlPropertySet.CustomPropertyValues(i), "(?<!\r)\n", vbCrLf)
				End If
			Next
		End If
	End Sub

#End Region

End Class

End Namespace
