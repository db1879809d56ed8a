' Builds the XML that describes and fills an archive of the data model: a table index document,
' one XSD schema per table, and one row element per record. Concrete subclasses declare their
' columns as public properties marked with ArchivableAttribute and
' ArchivableColumnPropertiesAttribute. GetTableXsd, ToXmlElement and GetRowXmlElement all find
' those columns by reflection over the runtime type. Schema and index need both attributes on a
' property, while a row value needs only the column attribute. Extra per-record custom fields come
' in through the overridable CustomColumns hooks and AddCustomColumnValuesToRow, whose element
' names start at NextColumnIndex.
Imports System.ComponentModel
Imports System.IO
Imports System.Xml
Imports Gartania.StringHelperFunctions
Imports GartaNia.Fundamentals.Enums.Designer
Imports GartaNia.Fundamentals.Model.MetaForms

Namespace Model.Archiving

	Public MustInherit Class Table

		Inherits ArchiveObject

		Friend Sub New(provider As Provider)
			MyBase.New(provider)
		End Sub

		''' <summary>
		''' The shared properties here are written as fixed header values of the index by
		''' GetTableIndexXml. Because GetProperties also returns public shared properties, the
		''' reflection loops see them too, but they add nothing since they are not PrimaryKey or
		''' List(Of ForeignKey) and carry no column attribute.
		''' </summary>
		<Archivable()>
		Public Shared ReadOnly Property Version() As String
			Get
				Return "1.0"
			End Get
		End Property

		<Archivable()>
		Public Shared ReadOnly Property DbName() As String
			Get
				Return "Gartania"
			End Get
		End Property

		<Archivable()>
		Public Shared ReadOnly Property DatabaseProduct() As String
			Get
				Return "Microsoft SQL Server"
			End Get
		End Property

		<Archivable()>
		Public Shared ReadOnly Property Views() As List(Of View)
			Get
				Return Nothing
			End Get
		End Property

#Region "customFields"
		Private _dbName As String
		''' <summary>
		''' Holds each custom field's raw string value for the current record.
		''' AddCustomColumnValuesToRow reads it with Item, so every field in the matching shared
		''' field list must be a key here, or a KeyNotFoundException is thrown; when the dictionary
		''' is Nothing no custom cells are added.
		''' </summary>
		Public Property CustomFieldDictionary As Dictionary(Of Field, String)

		''' <summary>
		''' Hook for subclasses to add extra column descriptions to the index; ToXmlElement treats
		''' the base result Nothing as no extra columns and appends any returned elements after the
		''' reflected ones.
		''' </summary>
		Protected Overridable Function CustomColumnsToNodeList(xmlDocument As XmlDocument) As List(Of XmlElement)
			Return Nothing
		End Function

		''' <summary>
		''' Hook for subclasses to append xs:element entries for extra columns to the rowType
		''' sequence passed in by GetTableXsd; the base adds none.
		''' </summary>
		Protected Overridable Sub CustomColumnsToXsd(row As XmlElement)
			' dit returns NOTHING
		End Sub

		''' <summary>
		''' Builds one column entry of the per-table schema. Name and type are lower-cased and the
		''' Boolean's "True"/"False" is lower-cased to the XML Schema boolean form; for example name
		''' "C1", type "Integer", nullable False give name="c1" type="xs:integer" nillable="false".
		''' </summary>
		Protected Function CreateColumnXsdElement(xmlDocument As XmlDocument,
												  name As String, type As String, nullable As Boolean) As XmlElement
			Dim element As XmlElement = xmlDocument.CreateElement("xs:element")
			element.SetAttribute("name", name.ToLower())
			element.SetAttribute("minOccurs", "1")
			element.SetAttribute("type", "xs:" & type.ToLower)
			element.SetAttribute("nillable", nullable.ToString.ToLower)
			Return element
		End Function

		''' <summary>
		''' Builds one column element of the index with its children in a fixed order; the optional
		''' functionalDescription child is added only when that text is not empty.
		''' </summary>
		Protected Function CreateColumnElement(xmlDocument As XmlDocument,
											   name As String, columnId As String, type As String, typeOriginal As String,
											   defaultValue As String, nullable As Boolean, description As String, functionalDescription As String) As XmlElement
			' columns in table
			Dim colmunElement As XmlElement = xmlDocument.CreateElement("column")
			Dim columnNameElement As XmlElement = xmlDocument.CreateElement("name")
			columnNameElement.InnerText = name
			Dim columnIdElement As XmlElement = xmlDocument.CreateElement("columnID")
			columnIdElement.InnerText = columnId
			Dim typeElement As XmlElement = xmlDocument.CreateElement("type")
			typeElement.InnerText = type
			Dim typeOriginalElement As XmlElement = xmlDocument.CreateElement("typeOriginal")
			typeOriginalElement.InnerText = typeOriginal
			Dim defaultValueElement As XmlElement = xmlDocument.CreateElement("defaultValue")
			defaultValueElement.InnerText = defaultValue
			Dim nullableElement As XmlElement
			' A DATE column is always declared nullable in the index, whatever the nullable
			' argument, which matches GetRowXmlElement writing nil for unset dates.
			If type = "DATE" Then
				nullableElement = xmlDocument.CreateElement("nullable")
				nullableElement.InnerText = "true"
			Else
				nullableElement = xmlDocument.CreateElement("nullable")
				nullableElement.InnerText = nullable.ToString.ToLower()
			End If
			Dim descriptionElement As XmlElement = xmlDocument.CreateElement("description")
			descriptionElement.InnerText = description

			Dim functionalDescriptionElement As XmlElement = xmlDocument.CreateElement("functionalDescription")
			functionalDescriptionElement.InnerText = functionalDescription

			With colmunElement
				.AppendChild(columnNameElement)
				.AppendChild(columnIdElement)
				.AppendChild(typeElement)
				.AppendChild(typeOriginalElement)
				.AppendChild(defaultValueElement)
				.AppendChild(nullableElement)
				.AppendChild(descriptionElement)
				If Not String.IsNullOrEmpty(functionalDescription) Then
					.AppendChild(functionalDescriptionElement)
				End If
			End With

			Return colmunElement
		End Function

#End Region

		''' <summary>
		''' Assembles the complete index document and returns it as a string. rowsInTables must hold
		''' a count for each of the thirteen ArchiveTable keys read below, otherwise the dictionary
		''' lookup throws. The schemaLocation value pairs the namespace with pathToXsd, with
		''' backslashes turned into forward slashes, so "Schemas\index.xsd" becomes
		''' "Schemas/index.xsd".
		''' </summary>
		Public Shared Function GetTableIndexXml(pathToXsd As String, rowsInTables As Dictionary(Of ArchiveTable, Integer), sqlQueries As String) As String
			Dim indexDocument As XmlDocument = New XmlDocument()

			Dim declaration As XmlDeclaration = indexDocument.CreateXmlDeclaration("1.0", "utf-8", String.Empty)

			Dim siardDiark As XmlElement = indexDocument.CreateElement("siardDiark")
			siardDiark.SetAttribute("xmlns", "http://www.sa.dk/xmlns/diark/1.0")
			Dim schemaLocationAttribute As XmlAttribute = indexDocument.CreateAttribute("xsi", "schemaLocation", "http://www.w3.org/2001/XMLSchema-instance")
			schemaLocationAttribute.Value = "http://www.sa.dk/xmlns/diark/1.0 " & pathToXsd.Replace("\", "/")
			schemaLocationAttribute.Prefix = "xsi"
			siardDiark.Attributes.Append(schemaLocationAttribute)

			indexDocument.AppendChild(siardDiark)
			' The declaration can only be placed relative to an existing node, so it is inserted
			' before the root after the root has been appended.
			indexDocument.InsertBefore(declaration, siardDiark)

			Dim versionElement As XmlElement = indexDocument.CreateElement("version")
			versionElement.InnerText = Table.Version
			Dim dbNameElement As XmlElement = indexDocument.CreateElement("dbName")
			dbNameElement.InnerText = Table.DbName
			Dim databaseProductElement As XmlElement = indexDocument.CreateElement("databaseProduct")
			databaseProductElement.InnerText = Table.DatabaseProduct
			Dim tables As XmlElement = indexDocument.CreateElement("tables")
			With siardDiark
				.AppendChild(versionElement)
				.AppendChild(dbNameElement)
				.AppendChild(databaseProductElement)
				.AppendChild(tables)
			End With

			' add archivable tables from GartaNia data model
			With tables

				' remaining tables are ordered by trial and error in order to meet foreign key constraints ;-)
				.AppendChild(Document.Instance.ToXmlElement(indexDocument, rowsInTables(ArchiveTable.Document)))
				.AppendChild(File.Instance.ToXmlElement(indexDocument, rowsInTables(ArchiveTable.File)))
				.AppendChild(Company.Instance.ToXmlElement(indexDocument, rowsInTables(ArchiveTable.Company)))
				.AppendChild(Person.Instance.ToXmlElement(indexDocument, rowsInTables(ArchiveTable.Person)))
				.AppendChild(Location.Instance.ToXmlElement(indexDocument, rowsInTables(ArchiveTable.Location)))
				.AppendChild(LocationType.Instance.ToXmlElement(indexDocument, rowsInTables(ArchiveTable.LocationType)))
				.AppendChild(FileStatus.Instance.ToXmlElement(indexDocument, rowsInTables(ArchiveTable.FileStatus)))
				.AppendChild(FileType.Instance.ToXmlElement(indexDocument, rowsInTables(ArchiveTable.FileType)))
				.AppendChild(FileNote.Instance.ToXmlElement(indexDocument, rowsInTables(ArchiveTable.FileNote)))
				.AppendChild(User.Instance.ToXmlElement(indexDocument, rowsInTables(ArchiveTable.User)))
				.AppendChild(DocumentNote.Instance.ToXmlElement(indexDocument, rowsInTables(ArchiveTable.DocumentNote)))
				.AppendChild(DocumentStatus.Instance.ToXmlElement(indexDocument, rowsInTables(ArchiveTable.DocumentStatus)))
				.AppendChild(DocumentType.Instance.ToXmlElement(indexDocument, rowsInTables(ArchiveTable.DocumentType)))
			End With

			' When query XML is supplied, it is parsed into its own document; LoadXml throws on
			' malformed text. Setting XmlResolver to Nothing keeps the parser from resolving
			' external resources such as DTDs.
			If Not String.IsNullOrEmpty(sqlQueries) Then
				Dim deleteDocument As New XmlDocument()
				deleteDocument.XmlResolver = Nothing
				deleteDocument.LoadXml(sqlQueries)
				Dim queryNodes As XmlNodeList = deleteDocument.DocumentElement.SelectNodes("//Deleted")

				' Every element named Deleted, at any depth, is removed before import, so those
				' entries never reach the index.
				For Each node As XmlNode In queryNodes
					node.ParentNode.RemoveChild(node)
				Next

				' ImportNode with deep set to True copies the whole query tree into the index
				' document, because a node can only be appended to the document that owns it; it
				' lands after the tables element.
				Dim newNode As XmlNode = indexDocument.ImportNode(deleteDocument.DocumentElement, True)
				indexDocument.DocumentElement.AppendChild(newNode)
			End If

			Return indexDocument.OuterXml

		End Function

		''' <summary>
		''' Builds the schema for one table file. The root declares a "table" element holding zero
		''' or more "row" elements of the named rowType. rowType's sequence gets one element per
		''' property carrying both attributes, in the order GetProperties returns them, followed by
		''' whatever CustomColumnsToXsd appends. tableName is put into both the default and the
		''' target namespace.
		''' </summary>
		Public Function GetTableXsd(tableName As String) As XmlDocument
			Dim xsdDocument As XmlDocument = New XmlDocument()
			Dim declaration As XmlDeclaration = xsdDocument.CreateXmlDeclaration("1.0", "utf-8", String.Empty)

			Dim xsSchema As XmlElement = xsdDocument.CreateElement("xs:schema")
			xsSchema.SetAttribute("xmlns:xs", "http://www.w3.org/2001/XMLSchema")
			xsSchema.SetAttribute("xmlns", "http://www.sa.dk/xmlns/siard/1.0/schema0/" & tableName & ".xsd")
			xsSchema.SetAttribute("targetNamespace", "http://www.sa.dk/xmlns/siard/1.0/schema0/" & tableName & ".xsd")
			xsSchema.SetAttribute("elementFormDefault", "qualified")
			xsSchema.SetAttribute("attributeFormDefault", "unqualified")

			' XmlDeclatation
			xsdDocument.AppendChild(xsSchema)
			xsdDocument.InsertBefore(declaration, xsSchema)

			Dim xsElement As XmlElement = xsdDocument.CreateElement("xs:element")
			xsElement.SetAttribute("name", "table")

			Dim xsComplexType As XmlElement = xsdDocument.CreateElement("xs:complexType")
			Dim xsSequence As XmlElement = xsdDocument.CreateElement("xs:sequence")
			xsComplexType.AppendChild(xsSequence)
			Dim xsRowElement As XmlElement = xsdDocument.CreateElement("xs:element")
			xsRowElement.SetAttribute("name", "row")
			xsRowElement.SetAttribute("type", "rowType")
			xsRowElement.SetAttribute("maxOccurs", "unbounded")
			xsRowElement.SetAttribute("minOccurs", "0")
			xsSequence.AppendChild(xsRowElement)

			xsElement.AppendChild(xsComplexType)
			xsSchema.AppendChild(xsElement)

			Dim xsRowType As XmlElement = xsdDocument.CreateElement("xs:complexType")
			xsRowType.SetAttribute("name", "rowType")
			xsSchema.AppendChild(xsRowType)

			Dim xsRowTypeSequence As XmlElement = xsdDocument.CreateElement("xs:sequence")
			xsRowType.AppendChild(xsRowTypeSequence)


			For Each propertyInfo As Reflection.PropertyInfo In Me.GetType.GetProperties
				Dim attributes() As Object = propertyInfo.GetCustomAttributes(False)
				If Not attributes Is Nothing Then
					Dim gartaniaAttribute As ArchivableAttribute = Nothing
					Dim columnAttribute As ArchivableColumnPropertiesAttribute = Nothing
					For Each customAttribute As Attribute In attributes
						If TypeOf customAttribute Is ArchivableAttribute Then
							gartaniaAttribute = CType(customAttribute, ArchivableAttribute)
						End If
						If TypeOf customAttribute Is ArchivableColumnPropertiesAttribute Then
							columnAttribute = CType(customAttribute, ArchivableColumnPropertiesAttribute)
						End If
					Next
					' A property needs both attributes to become a schema column; its ColumnId
					' becomes the element name and TypeOriginal the xs type.
					If Not gartaniaAttribute Is Nothing AndAlso
						Not columnAttribute Is Nothing Then
						Dim xsColumnElement As XmlElement = CreateColumnXsdElement(xsdDocument,
																				   columnAttribute.ColumnId, columnAttribute.TypeOriginal, columnAttribute.Nullable)
						xsRowTypeSequence.AppendChild(xsColumnElement)
					End If
				End If
			Next

			CustomColumnsToXsd(xsRowTypeSequence)

			Return xsdDocument
		End Function

		''' <summary>
		''' Maps a field type to the type name written in the archive. The four string-like types
		''' and any value not listed all fall through to the same wide character type.
		''' </summary>
		Public Shared Function BaseFieldTypeToAchiveType(type As BaseFieldType) As String
			Select Case type
				Case BaseFieldType.Integer
					Return "INTEGER"
				Case BaseFieldType.Decimal
					Return "FLOAT"
				Case BaseFieldType.Date
					Return "DATE"
				Case BaseFieldType.String,
					BaseFieldType.Select,
					BaseFieldType.PdfStrip,
					BaseFieldType.HtmlStrip
					Return "NATIONAL CHARACTER VARYING(100000)"
			End Select

			Return "NATIONAL CHARACTER VARYING(100000)"
		End Function

		''' <summary>
		''' Maps a field type to the source database type name reported as the original type;
		''' unlisted values fall back to the string type, as in BaseFieldTypeToAchiveType.
		''' </summary>
		Public Shared Function BaseFieldTypeToOriginalType(type As BaseFieldType) As String
			Select Case type
				Case BaseFieldType.Integer
					Return "bigint"
				Case BaseFieldType.Decimal
					Return "float"
				Case BaseFieldType.Date
					Return "datetime"
				Case BaseFieldType.String,
					BaseFieldType.Select,
					BaseFieldType.PdfStrip,
					BaseFieldType.HtmlStrip
					Return "nvarchar(2000)"
			End Select

			Return "nvarchar(2000)"
		End Function

		''' <summary>
		''' Builds this table's index entry. The children are name, folder and description, then the
		''' columns container, then primary key and foreign keys in property order, then rows
		''' holding rowCount. Columns is appended early but filled during the loop and afterwards
		''' with the custom columns.
		''' </summary>
		Protected Overloads Function ToXmlElement(xmlDocument As XmlDocument,
												  rowCount As Integer) As XmlElement

			Dim tableNode As XmlElement = xmlDocument.CreateElement("table")

			Dim tableNameNode As XmlElement = xmlDocument.CreateElement("name")
			tableNameNode.InnerText = Me.TableName

			Dim tableFolderNode As XmlElement = xmlDocument.CreateElement("folder")
			tableFolderNode.InnerText = Me.Folder

			Dim descriptionNode As XmlElement = xmlDocument.CreateElement("description")
			descriptionNode.InnerText = Me.TableDescription

			With tableNode
				.AppendChild(tableNameNode)
				.AppendChild(tableFolderNode)
				.AppendChild(descriptionNode)
			End With

			Dim columns As XmlElement = xmlDocument.CreateElement("columns")
			tableNode.AppendChild(columns)
			For Each propertyInfo As Reflection.PropertyInfo In Me.GetType.GetProperties

				Dim attributes() As Object = propertyInfo.GetCustomAttributes(False)
				If Not attributes Is Nothing Then
					Dim gartaniaAttribute As ArchivableAttribute = Nothing
					Dim columnAttribute As ArchivableColumnPropertiesAttribute = Nothing

					For Each customAttribute As Attribute In attributes
						If TypeOf customAttribute Is ArchivableAttribute Then
							gartaniaAttribute = CType(customAttribute, ArchivableAttribute)
						End If
						If TypeOf customAttribute Is ArchivableColumnPropertiesAttribute Then
							columnAttribute = CType(customAttribute, ArchivableColumnPropertiesAttribute)
						End If
					Next

					If Not gartaniaAttribute Is Nothing AndAlso
						Not columnAttribute Is Nothing Then

						Dim columnElement As XmlElement = CreateColumnElement(xmlDocument,
																				columnAttribute.Name, columnAttribute.ColumnId, columnAttribute.Type,
																				 columnAttribute.TypeOriginal, columnAttribute.DefaultValue, columnAttribute.Nullable,
																				 columnAttribute.Description, columnAttribute.FunctionalDescription)
						columns.AppendChild(columnElement)

					ElseIf Not gartaniaAttribute Is Nothing Then
						If propertyInfo.PropertyType.Equals(GetType(PrimaryKey)) Then
							Dim tablePrimaryKey As PrimaryKey = propertyInfo.GetValue(Me, Nothing)
							tableNode.AppendChild(tablePrimaryKey.ToXmlElement(xmlDocument))
						ElseIf propertyInfo.PropertyType.Equals(GetType(List(Of ForeignKey))) Then
							Dim tableForeignKeys As List(Of ForeignKey) = propertyInfo.GetValue(Me, Nothing)
							If Not tableForeignKeys Is Nothing Then
								Dim foreignKeysElement As XmlElement = xmlDocument.CreateElement("foreignKeys")
								For Each tableForeignKey As ForeignKey In tableForeignKeys
									foreignKeysElement.AppendChild(tableForeignKey.ToXmlElement(xmlDocument))
								Next
								tableNode.AppendChild(foreignKeysElement)
							End If
						End If
					End If

				End If
			Next

			Dim columnItem As List(Of XmlElement) = CustomColumnsToNodeList(xmlDocument)
			If columnItem IsNot Nothing Then
				For Each item As XmlElement In columnItem
					columns.AppendChild(item)
				Next
			End If

			Dim rows As XmlElement = xmlDocument.CreateElement("rows")
			rows.InnerText = rowCount.ToString()
			tableNode.AppendChild(rows)

			Return tableNode
		End Function

		''' <summary>
		''' Turns the current record into a row element with one child per property carrying the
		''' column attribute, named by its ColumnId. Values are cleaned of characters illegal in
		''' XML, trimmed and passed through XMLEncode. A result that ends up empty is marked
		''' IsEmpty, so it is written as a self-closing element.
		''' </summary>
		Public Function GetRowXmlElement(xmlDocument As XmlDocument) As XmlElement
			Dim rowNode As XmlElement = xmlDocument.CreateElement("row")

			For Each propertyInfo As Reflection.PropertyInfo In Me.GetType.GetProperties

				Dim propertyAttributes() As Object = propertyInfo.GetCustomAttributes(False)

				If Not propertyAttributes Is Nothing Then
					Dim columnAttribute As ArchivableColumnPropertiesAttribute = Nothing
					For Each propertyAttribute As Attribute In propertyAttributes
						If TypeOf propertyAttribute Is ArchivableColumnPropertiesAttribute Then
							columnAttribute = CType(propertyAttribute, ArchivableColumnPropertiesAttribute)
						End If
					Next

					If Not columnAttribute Is Nothing Then
						Dim columnNode As XmlElement = xmlDocument.CreateElement(columnAttribute.ColumnId)

						' A Nothing value is only allowed for nullable columns, where it becomes
						' xsi:nil="true"; for a non-nullable column the export stops with an
						' exception naming the property.
						If propertyInfo.GetValue(Me, Nothing) Is Nothing Then
							If Not columnAttribute.Nullable Then
								Throw New InvalidOperationException($"Property '{columnAttribute.Name}' is marked as not nullable but its value is Nothing.")
							Else
								Dim nilAttribute As XmlAttribute = xmlDocument.CreateAttribute("xsi", "nil", "http://www.w3.org/2001/XMLSchema-instance")
								nilAttribute.Value = "true"
								columnNode.SetAttributeNode(nilAttribute)
							End If
						ElseIf columnAttribute.Type = "DATE" Then
							' A date at or below DateTime.MinValue counts as unset and becomes nil
							' when the column is nullable; other dates are written in the
							' yyyy-MM-dd form required by xs:date.
							If CDate(propertyInfo.GetValue(Me, Nothing)) <= DateTime.MinValue Then
								If columnAttribute.Nullable Then
									Dim nilAttribute As XmlAttribute = xmlDocument.CreateAttribute("xsi", "nil", "http://www.w3.org/2001/XMLSchema-instance")
									nilAttribute.Value = "true"
									columnNode.SetAttributeNode(nilAttribute)
									columnNode.IsEmpty = True
								End If
							Else
								columnNode.InnerText = CDate(propertyInfo.GetValue(Me, Nothing)).ToString("yyyy-MM-dd")
							End If
						ElseIf columnAttribute.Type.ToLower = "float" Then
							' handle if float has comma in it, the replace with dot
							' CORE-3016
							columnNode.InnerText = Providers.Database.Note.XMLEncode(StringHelperFunctions.String.RemoveIllegalXMLChars(propertyInfo.GetValue(Me, Nothing).ToString.Replace(",", ".")).Trim())
							If String.IsNullOrEmpty(columnNode.InnerText) Then
								columnNode.IsEmpty = True
							End If
						ElseIf IntegerColumnIsNullable(columnAttribute) Then
							' CORE-3163
							If propertyInfo.GetValue(Me, Nothing).ToString() = "0" Then
								Dim nilAttribute As XmlAttribute = xmlDocument.CreateAttribute("xsi", "nil", "http://www.w3.org/2001/XMLSchema-instance")
								nilAttribute.Value = "true"
								columnNode.SetAttributeNode(nilAttribute)
								columnNode.IsEmpty = True
							Else
								Dim propertyInfoString As String = StringHelperFunctions.String.RemoveIllegalXMLChars(propertyInfo.GetValue(Me, Nothing).ToString()).Trim()
								' filter out all environment where is surrogate to pass the validation
								columnNode.InnerText = Providers.Database.Note.XMLEncode(RemoveSurrogates(propertyInfoString))
								If String.IsNullOrEmpty(columnNode.InnerText) Then
									columnNode.IsEmpty = True
								End If
							End If
						Else
							columnNode.InnerText = Providers.Database.Note.XMLEncode(StringHelperFunctions.String.RemoveIllegalXMLChars(propertyInfo.GetValue(Me, Nothing).ToString()).Trim())
							If String.IsNullOrEmpty(columnNode.InnerText) Then
								columnNode.IsEmpty = True
							End If
						End If

						rowNode.AppendChild(columnNode)
					End If
				End If
			Next

			Return rowNode
		End Function

		''' <summary>
		''' Removes every UTF-16 surrogate code unit, so a character outside the Basic Multilingual
		''' Plane, stored as a pair of units, disappears completely instead of being split.
		''' </summary>
		Private Function RemoveSurrogates(input As String) As String
			Return System.Text.RegularExpressions.Regex.Replace(input, "[\uD800-\uDFFF]", "")
		End Function

		''' <summary>
		''' True only for columns whose type is "integer" in any letter case and that are marked
		''' nullable.
		''' </summary>
		Private Function IntegerColumnIsNullable(columnAttribute As ArchivableColumnPropertiesAttribute) As Boolean
			If columnAttribute.Type.ToLower() = "integer" AndAlso
				columnAttribute.Nullable Then
				Return True
			Else
				Return False
			End If
		End Function

		''' <summary>
		''' Appends this record's custom field values to an existing row element, using the shared
		''' field list of the record's runtime type. The cells are named "c" followed by
		''' NextColumnIndex plus the field's position, so with NextColumnIndex 7 the fields become
		''' c7, c8 and so on. Empty values become xsi:nil.
		''' </summary>
		Public Function AddCustomColumnValuesToRow(row As XmlElement) As XmlElement

			Dim columnIndex As Integer = 0

			Dim rowDocument As XmlDocument = row.OwnerDocument
			Dim customFieldValue As String

			Dim customFields As GartaNiaObjectList(Of Field) = Nothing

			If TypeOf Me Is Company Then
				customFields = Company.CustomFieldSharedList
			End If

			If TypeOf Me Is Person Then
				customFields = Person.CustomFieldSharedList
			End If

			If TypeOf Me Is Document Then
				customFields = Document.CustomFieldSharedList
			End If

			If TypeOf Me Is File Then
				customFields = File.CustomFieldSharedList
			End If

			If CustomFieldDictionary IsNot Nothing Then
				For Each customField As Field In customFields
					customFieldValue = Me.CustomFieldDictionary.Item(customField)

					' New elements must come from the row's owner document to be appended to the
					' row, which is why rowDocument is used instead of a fresh document.
					Dim cFieldNode As XmlElement = rowDocument.CreateElement("c" & (NextColumnIndex + columnIndex).ToString())

					If customField.Type = BaseFieldType.Date Then
						' For date fields, if no date handle the same way as null fields
						' otherwise transform the date to the xs:date format
						If Not String.IsNullOrEmpty(Me.CustomFieldDictionary.Item(customField)) Then
							' Stored dates must be exactly in day-month-year form with dashes, or
							' ParseExact throws a FormatException. They are rewritten as
							' year-month-day for xs:date.
							Dim date2 As Date = Date.ParseExact(Me.CustomFieldDictionary.Item(customField), "dd-MM-yyyy", System.Globalization.CultureInfo.InvariantCulture)
							cFieldNode.InnerText = date2.ToString("yyyy-MM-dd")
						Else
							' nullable values
							Dim nilAttribute As XmlAttribute = rowDocument.CreateAttribute("xsi", "nil", "http://www.w3.org/2001/XMLSchema-instance")
							nilAttribute.Value = "true"
							cFieldNode.SetAttributeNode(nilAttribute)
							cFieldNode.IsEmpty = True
						End If

					ElseIf customField.Type = BaseFieldType.Decimal Then
						' For float fields, CORE-3016
						If String.IsNullOrEmpty(customFieldValue) Then
							' nullable values
							Dim nilAttribute As XmlAttribute = rowDocument.CreateAttribute("xsi", "nil", "http://www.w3.org/2001/XMLSchema-instance")
							nilAttribute.Value = "true"
							cFieldNode.SetAttributeNode(nilAttribute)
						Else
							' As in GetRowXmlElement, decimal commas become dots, so a stored
							' "12,75" is written as "12.75".
							cFieldNode.InnerText = Providers.Database.Note.XMLEncode(StringHelperFunctions.String.RemoveIllegalXMLChars(customFieldValue).Replace(",", ".").Trim())
							If String.IsNullOrEmpty(cFieldNode.InnerText) Then
								cFieldNode.IsEmpty = True
							End If
						End If

					Else
						If String.IsNullOrEmpty(Me.CustomFieldDictionary.Item(customField)) Then
							' nullable values
							Dim nilAttribute As XmlAttribute = rowDocument.CreateAttribute("xsi", "nil", "http://www.w3.org/2001/XMLSchema-instance")
							nilAttribute.Value = "true"
							cFieldNode.SetAttributeNode(nilAttribute)
						Else
							cFieldNode.InnerText = Providers.Database.Note.XMLEncode(StringHelperFunctions.String.RemoveIllegalXMLChars(Me.CustomFieldDictionary.Item(customField)).Trim())
							If String.IsNullOrEmpty(cFieldNode.InnerText) Then
								cFieldNode.IsEmpty = True
							End If
						End If
					End If

					' The index advances for every field, including nil ones, so the cell names
					' stay aligned with the field order of the shared list.
					columnIndex += 1

					row.AppendChild(cFieldNode)
				Next
			End If
			Return row
		End Function

#Region "define naming conventions and indexes of the tables that should be included in the archive"

		''' <summary>
		''' The abstract members below supply the table's name, folder, description and keys.
		''' ToXmlElement reads them directly or by reflection through their Archivable marker.
		''' </summary>
		<Archivable()>
		Public MustOverride ReadOnly Property TableName() As String

		<Archivable()>
		Public MustOverride ReadOnly Property Folder() As String

		<Archivable()>
		Public MustOverride ReadOnly Property TableDescription() As String

		<Archivable()>
		Public MustOverride ReadOnly Property PrimaryKey() As PrimaryKey

		<Archivable()>
		Public MustOverride ReadOnly Property ForeignKeys() As List(Of ForeignKey)

		''' <summary>
		''' The first number used for the names of custom field cells in AddCustomColumnValuesToRow.
		''' It carries no Archivable marker, so the reflection loops never treat it as table
		''' structure.
		''' </summary>
		Public MustOverride ReadOnly Property NextColumnIndex As Integer

#End Region

	End Class

End Namespace
