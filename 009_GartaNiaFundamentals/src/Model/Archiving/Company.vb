' Describes the archived Company table: its name, folder, description and keys, fourteen fixed
' columns c1 to c14 declared through attributes on properties, and custom columns numbered after
' them. LoadMetaFields fills a list of custom fields that every Company instance shares. The two
' column overrides then walk that list in the same order with the same counter, so the schema
' element and the column description made for a field get the same c-name. LoadMetaFields has to
' run before either override, or they add no custom columns. LoadNext hands row loading to the
' provider.
Imports System.Security.Principal
Imports System.Xml
Imports GartaNia.Fundamentals.Model.MetaForms

Namespace Model.Archiving
  Public Class Company
    Inherits Table
    ''' <summary>
    ''' One past the highest fixed column, c14, so the first custom field becomes c15, the second
    ''' c16, and so on. It has to grow with any new fixed column, or custom names would collide with
    ''' fixed ones.
    ''' </summary>
    Public Const NextColumnIndex_Value As Integer = 15
    ''' <summary>
    ''' Shared by all Company instances. LoadMetaFields fills it only while it is Nothing, and both
    ''' column overrides read it, so its order decides which custom field gets which c-number.
    ''' </summary>
    Public Shared Property CustomFieldSharedList As GartaNiaObjectList(Of Field)
#Region "TableInfo"
    <Archivable()> Public Overrides ReadOnly Property TableName As String
      Get
        Return "Company"
      End Get
    End Property
    <Archivable()> Public Overrides ReadOnly Property Folder As String
      Get
        Return "table3"
      End Get
    End Property
    <Archivable()> Public Overrides ReadOnly Property TableDescription As String
      Get
        Return "Table which contains companies"
      End Get
    End Property
    <Archivable()> Public Overrides ReadOnly Property PrimaryKey As PrimaryKey
      Get
        Return New PrimaryKey("PK_CompanyId", "CompanyId")
      End Get
    End Property
    <Archivable()> Public Overrides ReadOnly Property ForeignKeys As List(Of ForeignKey)
      Get
        ' Both audit columns point at UserId in UserTable. The constraint names differ only in the
        ' referencing column.
        Return New List(Of ForeignKey) From {New ForeignKey("FK_UserTable_UserId_Company_CreatedBy", "UserTable", "CreatedBy", "UserId"),
                                            New ForeignKey("FK_UserTable_UserId_Company_LastEditedBy", "UserTable", "LastEditedBy", "UserId")}
      End Get
    End Property
    Public Overrides ReadOnly Property NextColumnIndex As Integer
      Get
        Return NextColumnIndex_Value
      End Get
    End Property
#End Region
    ''' <summary>
    ''' Each read builds a new Company with a Nothing provider. The table-info members above return
    ''' constants and work on it, while LoadMetaFields would pass that Nothing provider on.
    ''' </summary>
    Public Shared ReadOnly Property Instance As Company
      Get
        Return New Company(Nothing)
      End Get
    End Property
    Friend Sub New(ByVal provider As Provider)
      MyBase.New(provider)
    End Sub
#Region "Property CompanyId"
    <Archivable()>
    <ArchivableColumnProperties("CompanyId", "c1", "INTEGER", "bigint", "", False, "Company identifier", "")>
    Public Property CompanyId As Integer
#End Region
#Region "Property DisplayName"
    Public Const DisplayNameMaxLength As Integer = 255
    <Archivable()>
    <ArchivableColumnProperties("DisplayName", "c2", "NATIONAL CHARACTER VARYING(255)", "nvarchar(255)", "", False, "Company display name", "")>
    Public Property DisplayName As String
#End Region
#Region "Property UrlAddress"
    Public Const UrlAddressMaxLength As Integer = 255
    <Archivable()>
    <ArchivableColumnProperties("UrlAddress", "c3", "NATIONAL CHARACTER VARYING(255)", "nvarchar(255)", "", False, "Company URL address", "")>
    Public Property UrlAddress As String
#End Region
#Region "Property Created"
    <Archivable()>
    <ArchivableColumnProperties("Created", "c4", "DATE", "datetime", "", False, "Company creation date", "")>
    Public Property Created As Date
#End Region
#Region "Property CreatedBy"
    <Archivable()>
    <ArchivableColumnProperties("CreatedBy", "c5", "INTEGER", "bigint", "", False, "User who created company", "")>
    Public Property CreatedBy As Integer
#End Region
#Region "Property LastEdited"
    <Archivable()>
    <ArchivableColumnProperties("LastEdited", "c6", "DATE", "datetime", "", False, "Company last edition date", "")>
    Public Property LastEdited As Date
#End Region
#Region "Property LastEditedBy"
    <Archivable()>
    <ArchivableColumnProperties("LastEditedBy", "c7", "INTEGER", "bigint", "", False, "User who last edited company", "")>
    Public Property LastEditedBy As Integer
#End Region
#Region "Property Account"
    Public Const AccountMaxLength As Integer = 255
    <Archivable()>
    <ArchivableColumnProperties("Account", "c8", "NATIONAL CHARACTER VARYING(255)", "nvarchar(255)", "", True, "Company account", "")>
    Public Property Account As String
#End Region
#Region "Property Email"
    Public Const EmailMaxLength As Integer = 255
    <Archivable()>
    <ArchivableColumnProperties("Email", "c9", "NATIONAL CHARACTER VARYING(255)", "nvarchar(255)", "", True, "Company email", "")>
    Public Property Email As String
#End Region
#Region "Property Street"
    <Archivable()>
    <ArchivableColumnProperties("Street", "c10", "NATIONAL CHARACTER VARYING(2000)", "nvarchar(MAX)", "", True, "Company street", "")>
    Public Property Street As String
#End Region
#Region "Property ZipCode"
    Public Const ZipCodeMaxLength As Integer = 20
    <Archivable()>
    <ArchivableColumnProperties("ZipCode", "c11", "NATIONAL CHARACTER VARYING(20)", "nvarchar(20)", "", True, "Company zip code", "")>
    Public Property ZipCode As String
#End Region
#Region "Property City"
    Public Const CityMaxLength As Integer = 50
    <Archivable()>
    <ArchivableColumnProperties("City", "c12", "NATIONAL CHARACTER VARYING(50)", "nvarchar(50)", "", True, "Company city", "")>
    Public Property City As String
#End Region
#Region "Property Region"
    Public Const RegionMaxLength As Integer = 50
    <Archivable()>
    <ArchivableColumnProperties("Region", "c13", "NATIONAL CHARACTER VARYING(50)", "nvarchar(50)", "", True, "Company region", "")>
    Public Property Region As String
#End Region
#Region "Property Country"
    Public Const CountryMaxLength As Integer = 50
    <Archivable()>
    <ArchivableColumnProperties("Country", "c14", "NATIONAL CHARACTER VARYING(50)", "nvarchar(50)", "", True, "Company country", "")>
    Public Property Country As String
#End Region
#Region "methods"
    ''' <summary>
    ''' Loads the fields meant for contacts usage from the provider once. Later calls from any
    ''' instance keep the first result, even when they carry a different provider.
    ''' </summary>
    Public Sub LoadMetaFields()
      If CustomFieldSharedList Is Nothing Then
        CustomFieldSharedList = New GartaNiaObjectList(Of Field)
        CustomFieldSharedList = Field.LoadForArchiving(Provider, ArchivingFieldUsage.OnContacts)
      End If
    End Sub
    ''' <summary>
    ''' Appends one schema element per custom field to the row, named c plus NextColumnIndex plus
    ''' the field's position, and typed from the field's Type. With three fields it adds c15, c16
    ''' and c17. It adds nothing when the list has not been loaded.
    ''' </summary>
    Protected Overrides Sub CustomColumnsToXsd(row As XmlElement)
      Dim counter As Integer = 0
      Dim xmldoc As XmlDocument = row.OwnerDocument
      Dim columnElement As XmlElement
      If CustomFieldSharedList IsNot Nothing Then
        For Each field As Field In CustomFieldSharedList
          columnElement = CreateColumnXsdElement(xmldoc, "c" & (NextColumnIndex + counter), BaseFieldTypeToOriginalType(field.Type), True)
          row.AppendChild(columnElement)
          counter += 1
        Next
      End If
    End Sub
    ''' <summary>
    ''' Builds the column descriptions in the same order and numbering as CustomColumnsToXsd,
    ''' carrying each field's name, archive type, original type and description. The two methods
    ''' must stay in step so that each c-name stands for the same field in both outputs.
    ''' </summary>
    Protected Overrides Function CustomColumnsToNodeList(xmlDocument As XmlDocument) As List(Of XmlElement)
      Dim result = New List(Of XmlElement)
      Dim columnElement As XmlElement
      Dim counter As Integer = 0
      If CustomFieldSharedList IsNot Nothing Then
        For Each field As Field In CustomFieldSharedList
          columnElement = CreateColumnElement(xmlDocument, field.Name, "c" & (NextColumnIndex + counter),
                                              BaseFieldTypeToAchiveType(field.Type),
                                              BaseFieldTypeToOriginalType(field.Type),
                                              "",
                                              True, field.Description, "")
          result.Add(columnElement)
          counter += 1
        Next
      End If
      Return result
    End Function
    ''' <summary>
    ''' Returns the next batch of companies from the provider's company archive state, starting at
    ''' startId. A Nothing provider raises ArgumentNullException rather than a null reference error.
    ''' </summary>
    Public Shared Function LoadNext(provider As Provider, startId As Integer) As GartaNiaDictionary(Of Integer, Company)
      If provider IsNot Nothing Then
        Return provider.StateArchiveCompany.LoadNext(startId)
      Else
        Throw New ArgumentNullException(NameOf(provider))
      End If
    End Function

#End Region
  End Class

End Namespace
