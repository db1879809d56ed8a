' Describes the Person archive table: its name, folder, description, primary key, two foreign keys
' to UserTable and seventeen fixed columns c1–c17. Attributes on each property give the column's
' source name, identifier and two type strings. Custom fields held in a shared list are appended
' after the fixed columns as c18, c19 and so on, both in the XSD row and in the column node list.
' Both methods walk that same list, so their numbering lines up. LoadMetaFields must run before
' export for custom columns to appear. LoadNext reads persons through the provider's
' StateArchivePerson, and PrimaryKey writes a key's name and column as a small XML element.
Imports GartaNia.Fundamentals.Model.MetaForms.ArchivingFieldUsage
Imports System.Xml
Imports GartaNia.Fundamentals.Model.MetaForms
Imports System.Collections.Generic

Namespace Model.Archiving

    Public Class Person
        Inherits Model.Archiving.Table


        ''' <summary>
        ''' Friend, so only this assembly creates persons with a provider; the provider goes to
        ''' Table and is later read by LoadMetaFields through Me.Provider.
        ''' </summary>
        Friend Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' Each access builds a new Person with no provider, so it can report the table metadata,
        ''' but LoadMetaFields called on it would pass Nothing to Field.LoadForArchiving.
        ''' </summary>
        Public Shared ReadOnly Property Instance() As Person
            Get
                Return New Person(Nothing)
            End Get
        End Property

        ''' <summary>
        ''' Shared by every Person instance: filled once by LoadMetaFields and read by both custom
        ''' column methods; while it is Nothing, no custom columns are produced.
        ''' </summary>
        Public Shared Property CustomFieldSharedList As GartaNiaObjectList(Of Field)

        ''' <summary>
        ''' Custom columns are numbered from this value, which is one past the last fixed column
        ''' c17.
        ''' </summary>
        Public Overrides ReadOnly Property NextColumnIndex As Integer
            Get
                Return NextColumnIndex_Value
            End Get
        End Property

        <Archivable()>
        Public Overrides ReadOnly Property TableName As String
            Get
                Return "Person"
            End Get
        End Property

        <Archivable()>
        Public Overrides ReadOnly Property Folder As String
            Get
                Return "table4"
            End Get
        End Property

        <Archivable()>
        Public Overrides ReadOnly Property TableDescription As String
            Get
                Return "Table which contains persons"
            End Get
        End Property

        <Archivable()>
        Public Overrides ReadOnly Property PrimaryKey As PrimaryKey
            Get
                ' A new PrimaryKey is built on every read, naming PersonId as the key column.
                Return New PrimaryKey("PK_PersonId", "PersonId")
            End Get
        End Property

        <Archivable()>
        Public Overrides ReadOnly Property ForeignKeys As List(Of ForeignKey)
            Get
                ' Both keys point at UserTable.UserId, one from CreatedBy and one from
                ' LastEditedBy; the list is rebuilt on every read, so changing the returned list
                ' does not affect later reads.
                Return New List(Of ForeignKey) From {
                    New ForeignKey("FK_UserTable_UserId_Person_CreatedBy", "UserTable", "CreatedBy", "UserId"),
                    New ForeignKey("FK_UserTable_UserId_Person_LastEditedBy", "UserTable", "LastEditedBy", "UserId")
                }
            End Get
        End Property

        ' --- next column index ----------
        'Index: 1-17
        ' ---------------------------------

        ''' <summary>
        ''' The PersonId is an auto-incrementing value, the first one will be assigned automatically
        ''' </summary>
        <Archivable()>
        <ArchivableColumnProperties("PersonId", "c1", "INTEGER", "bigint", "", False, "Person identifier", "")>
        Public Property PersonId As Integer

        ''' <summary>
        ''' Each MaxLength constant matches the size in its column's type strings; Street has no
        ''' constant because its types are 2000 and MAX.
        ''' </summary>
        Public Const DisplayNameMaxLength As Integer = 255

        ''' <summary>
        ''' The DisplayName is not required
        ''' </summary>
        <Archivable()>
        <ArchivableColumnProperties("DisplayName", "c2", "NATIONAL CHARACTER VARYING(255)", "nvarchar(255)", "", False, "Person display name", "")>
        Public Property DisplayName As String

        Public Const FirstNameMaxLength As Integer = 100

        ''' <summary>
        ''' The FirstName is required
        ''' </summary>
        <Archivable()>
        <ArchivableColumnProperties("FirstName", "c3", "NATIONAL CHARACTER VARYING(100)", "nvarchar(100)", "", False, "Person first name", "")>
        Public Property FirstName As String

        Public Const LastNameMaxLength As Integer = 100

        ''' <summary>
        ''' The LastName is required
        ''' </summary>
        <Archivable()>
        <ArchivableColumnProperties("LastName", "c4", "NATIONAL CHARACTER VARYING(100)", "nvarchar(100)", "", False, "Person last name", "")>
        Public Property LastName As String

        Public Const UrlAddressMaxLength As Integer = 255

        ''' <summary>
        ''' The UrlAddress is not required
        ''' </summary>
        <Archivable()>
        <ArchivableColumnProperties("UrlAddress", "c5", "NATIONAL CHARACTER VARYING(255)", "nvarchar(255)", "", False, "Person URL address", "")>
        Public Property UrlAddress As String

        ''' <summary>
        ''' The Created datetime is optional and has 4 decimals
        ''' </summary>
        <Archivable()>
        <ArchivableColumnProperties("Created", "c6", "DATE", "datetime", "", False, "Person creation date", "")>
        Public Property Created As DateTime

        ''' <summary>
        ''' The CreatedBy is optional
        ''' </summary>
        <Archivable()>
        <ArchivableColumnProperties("CreatedBy", "c7", "INTEGER", "bigint", "", False, "User who created person", "")>
        Public Property CreatedBy As Integer

        ''' <summary>
        ''' The LastEdited datetime is optional and has 4 decimals
        ''' </summary>
        <Archivable()>
        <ArchivableColumnProperties("LastEdited", "c8", "DATE", "datetime", "", False, "Person last edition date", "")>
        Public Property LastEdited As DateTime

        ''' <summary>
        ''' The LastEditedBy is optional
        ''' </summary>
        <Archivable()>
        <ArchivableColumnProperties("LastEditedBy", "c9", "INTEGER", "bigint", "", False, "User who last edited person", "")>
        Public Property LastEditedBy As Integer

        Public Const AccountMaxLength As Integer = 255

        ''' <summary>
        ''' The Account is optional
        ''' </summary>
        <Archivable()>
        <ArchivableColumnProperties("Account", "c10", "NATIONAL CHARACTER VARYING(255)", "nvarchar(255)", "", True, "Person account", "")>
        Public Property Account As String

        Public Const EmailMaxLength As Integer = 255

        ''' <summary>
        ''' The Email is optional
        ''' </summary>
        <Archivable()>
        <ArchivableColumnProperties("Email", "c11", "NATIONAL CHARACTER VARYING(255)", "nvarchar(255)", "", True, "Person email", "")>
        Public Property Email As String

        ''' <summary>
        ''' The Street is optional
        ''' </summary>
        <Archivable()>
        <ArchivableColumnProperties("Street", "c12", "NATIONAL CHARACTER VARYING(2000)", "nvarchar(MAX)", "", True, "Person street", "")>
        Public Property Street As String

        Public Const ZipCodeMaxLength As Integer = 20

        ''' <summary>
        ''' The ZipCode is optional
        ''' </summary>
        <Archivable()>
        <ArchivableColumnProperties("ZipCode", "c13", "NATIONAL CHARACTER VARYING(20)", "nvarchar(20)", "", True, "Person zip code", "")>
        Public Property ZipCode As String

        Public Const CityMaxLength As Integer = 50

        ''' <summary>
        ''' The City is optional
        ''' </summary>
        <Archivable()>
        <ArchivableColumnProperties("City", "c14", "NATIONAL CHARACTER VARYING(50)", "nvarchar(50)", "", True, "Person city", "")>
        Public Property City As String

        Public Const RegionMaxLength As Integer = 50

        ''' <summary>
        ''' The Region is optional
        ''' </summary>
        <Archivable()>
        <ArchivableColumnProperties("Region", "c15", "NATIONAL CHARACTER VARYING(50)", "nvarchar(50)", "", True, "Person region", "")>
        Public Property Region As String

        Public Const CountryMaxLength As Integer = 50

        ''' <summary>
        ''' The Country is optional
        ''' </summary>
        <Archivable()>
        <ArchivableColumnProperties("Country", "c16", "NATIONAL CHARACTER VARYING(50)", "nvarchar(50)", "", True, "Person country", "")>
        Public Property Country As String

        ''' <summary>
        ''' The CPR is optional
        ''' </summary>
        <Archivable()>
        <ArchivableColumnProperties("CPR", "c17", "NATIONAL CHARACTER VARYING(50)", "nvarchar(50)", "", True, "Person CPR", "")>
        Public Property CPR As String

        ''' <summary>
        ''' Adds one XSD column element per custom field to the given row, creating each element in
        ''' the row's own document so it can be appended there.
        ''' </summary>
        Protected Overrides Sub CustomColumnsToXsd(ByVal row As XmlElement)
            Dim column As XmlElement
            Dim cnt As Integer = 0
            Dim xmlDocument As XmlDocument = row.OwnerDocument

            If CustomFieldSharedList IsNot Nothing Then
                For Each field As Field In CustomFieldSharedList
                    ' In VB, + binds tighter than &, so the identifier is "c" followed by
                    ' NextColumnIndex + cnt; with two custom fields the columns become c18 and
                    ' c19.
                    column = CreateColumnXsdElement(xmlDocument, "c" & NextColumnIndex + cnt,
                                                    BaseFieldTypeToOriginalType(field.Type), True)
                    row.AppendChild(column)
                    cnt += 1
                Next
            End If
        End Sub

        ''' <summary>
        ''' Builds the full column descriptions for the custom fields (name, cN identifier, two
        ''' types, flag and description), numbered exactly as CustomColumnsToXsd numbers the same
        ''' list.
        ''' </summary>
        Protected Overrides Function CustomColumnsToNodeList(ByVal xmlDocument As XmlDocument) As List(Of XmlElement)
            Dim columns As New List(Of XmlElement)
            Dim column As XmlElement
            Dim cnt As Integer = 0

            If CustomFieldSharedList IsNot Nothing Then
                For Each field As Field In CustomFieldSharedList
                    ' The field type is converted twice, once to an archive type and once to an
                    ' original type; the XSD above uses only the original type.
                    column = CreateColumnElement(xmlDocument, field.Name, "c" & NextColumnIndex + cnt,
                                                 BaseFieldTypeToAchiveType(field.Type),
                                                 BaseFieldTypeToOriginalType(field.Type),
                                                 "", True, field.Description, "")
                    columns.Add(column)
                    cnt += 1
                Next
            End If

            Return columns
        End Function

        ''' <summary>
        ''' Loads the custom fields only while the shared list is still Nothing; later calls, from
        ''' any instance and with any provider, keep the first list.
        ''' </summary>
        Public Sub LoadMetaFields()
            If CustomFieldSharedList Is Nothing Then
                ' OnContacts, from the imported ArchivingFieldUsage, selects which fields are
                ' loaded for this table.
                CustomFieldSharedList = Field.LoadForArchiving(Me.Provider, OnContacts)
            End If
        End Sub

        ''' <summary>
        ''' Returns a dictionary of persons keyed by integer, as produced by the provider's
        ''' StateArchivePerson for startId; this method only checks the provider and passes startId
        ''' through.
        ''' </summary>
        Public Shared Function LoadNext(ByVal provider As Provider, ByVal startId As Integer) As GartaNiaDictionary(Of Integer, Person)
            ' Checked here so a missing provider fails with a clear argument error instead of a
            ' null dereference on the next line.
            If provider Is Nothing Then Throw New ArgumentNullException("provider")

            Return provider.StateArchivePerson.LoadNext(startId)
        End Function

        ''' <summary>
        ''' Must stay one past the highest fixed cN; if a fixed column c18 were added without
        ''' raising this value, the first custom field would get the same identifier.
        ''' </summary>
        Public Const NextColumnIndex_Value As Integer = 18


    End Class

    ''' <summary>
    ''' Describes a primary key by constraint name and column name; it passes no provider to
    ''' ArchiveObject.
    ''' </summary>
    Public Class PrimaryKey
        Inherits Model.Archiving.ArchiveObject


        Public Sub New(ByVal name As String, ByVal column As String)
            MyBase.New(Nothing)
            Me.Name = name
            Me.Column = column
        End Sub


        <Archivable()>
        Public Property Name As String

        <Archivable()>
        Public Property Column As String


        ''' <summary>
        ''' Produces a primaryKey element with a name child followed by a column child; the element
        ''' is created in the given document but not appended, so the caller must attach it.
        ''' </summary>
        Public Function ToXmlElement(ByVal xmlDocument As XmlDocument) As XmlElement
            Dim primaryKey As XmlElement = xmlDocument.CreateElement("primaryKey")
            Dim name As XmlElement = xmlDocument.CreateElement("name")
            name.InnerText = Me.Name
            Dim column As XmlElement = xmlDocument.CreateElement("column")
            column.InnerText = Me.Column
            primaryKey.AppendChild(name)
            primaryKey.AppendChild(column)
            Return primaryKey
        End Function

    End Class

End Namespace
