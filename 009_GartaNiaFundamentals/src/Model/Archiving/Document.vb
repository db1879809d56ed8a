' Describes the archived Document table: its name, folder, description, primary key, seven foreign
' keys and twenty-six fixed columns c1 to c26, declared through attributes on properties, followed
' by custom columns numbered from c27. LoadMetaFields loads the document custom fields once into a
' list that all Document instances share. CustomColumnsToXsd and CustomColumnsToNodeList then walk
' that list in the same order with the same counter, so each custom field gets the same c-name in
' the schema and in the column list. The second of these also relabels the e-mail sender,
' recipient and subject fields. Shared helpers load documents by period, test file extensions and
' turn a direction number into text.
Imports System.Xml
Imports GartaNia.Fundamentals.Model.MetaForms

Namespace Model.Archiving
  Public Class Document
    Inherits Table
#Region "dummy"
    ''' <summary>
    ''' One past the last fixed column, c26, so custom fields start at c27. It has to grow together
    ''' with any new fixed column.
    ''' </summary>
    Public Const NextColumnIndex_Value As Integer = 27
#End Region
    Public Overrides ReadOnly Property NextColumnIndex As Integer
      Get
        Return NextColumnIndex_Value
      End Get
    End Property
    ''' <summary>
    ''' Each read returns a new Document with a Nothing provider, which is enough for the constant
    ''' table-info members.
    ''' </summary>
    Public Shared ReadOnly Property Instance As Document
      Get
        Return New Document(Nothing)
      End Get
    End Property
    Public Sub New(provider As Provider)
      MyBase.New(provider)
    End Sub
#Region "TableInfo"
    <Archivable()>
    Public Overrides ReadOnly Property TableName As String
      Get
        Return "Document"
      End Get
    End Property
    <Archivable()>
    Public Overrides ReadOnly Property Folder As String
      Get
        Return "table1"
      End Get
    End Property
    <Archivable()>
    Public Overrides ReadOnly Property TableDescription As String
      Get
        Return "Table which contains documents"
      End Get
    End Property
    <Archivable()>
    Public Overrides ReadOnly Property PrimaryKey As PrimaryKey
      Get
        ' The key is VirtualDocumentId (c23), not DocumentId (c1).
        Return New PrimaryKey("PK_VirtualDocumentId", "VirtualDocumentId")
      End Get
    End Property
    <Archivable()>
    Public Overrides ReadOnly Property ForeignKeys As List(Of ForeignKey)
      Get
        ' The category key refers to the column name DocumentCategoryId, which is the archived
        ' name of the DocumentTypeId property. Three of the keys point at UserTable.UserId, one
        ' for each audit column.
        Return New List(Of ForeignKey) From {
          New ForeignKey("FK_Location_Document_LocationId", "Location", "LocationId", "LocationId"),
          New ForeignKey("FK_File_Document_FileId", "File", "FileId", "FileId"),
          New ForeignKey("FK_DocumentCategory_DocumentCategoryId", "DocumentCategory", "DocumentCategoryId", "DocumentCategoryId"),
          New ForeignKey("FK_UserTable_UserId_Document_CreatedBy", "UserTable", "CreatedBy", "UserId"),
          New ForeignKey("FK_UserTable_UserId_Document_LastEditedBy", "UserTable", "LastEditedBy", "UserId"),
          New ForeignKey("FK_DocumentStatus_DocumentStatusId", "DocumentStatus", "DocumentStatusId", "DocumentStatusId"),
          New ForeignKey("FK_UserTable_UserId_Document_Properties_LastEditedBy", "UserTable", "Properties_LastEditedBy", "UserId")
         }
      End Get
    End Property
#End Region

#Region "Property DocumentId"
    <Archivable()>
    <ArchivableColumnProperties("DocumentId", "c1", "INTEGER", "bigint", "", True, "Document identifier", "Dokumentidentifikation")>
    Public Property DocumentId As Integer
#End Region
#Region "Property LocationId"
    <Archivable()>
    <ArchivableColumnProperties("LocationId", "c2", "INTEGER", "bigint", "", False, "Document parent location", "")>
    Public Property LocationId As Integer
#End Region
#Region "Property FileId"
    <Archivable()>
    <ArchivableColumnProperties("FileId", "c3", "INTEGER", "bigint", "", False, "File identifier", "")>
    Public Property FileId As Integer
#End Region
#Region "Property Title"
    Public Const TitleMaxLength As Integer = 255
    <Archivable()>
    <ArchivableColumnProperties("Title", "c4", "NATIONAL CHARACTER VARYING(255)", "nvarchar(255)", "", False, "Document title", "Dokumenttitel")>
    Public Property Title As String
#End Region
#Region "Property Extension"
    Public Const ExtensionMaxLength As Integer = 50
    <Archivable()>
    <ArchivableColumnProperties("Extension", "c5", "NATIONAL CHARACTER VARYING(50)", "nvarchar(50)", "", False, "Document extension", "")>
    Public Property Extension As String
#End Region
#Region "Property DocumentTypeId"
    ''' <summary>
    ''' The property name and the archived column name differ here. Code uses DocumentTypeId, while
    ''' the archive and the category foreign key use DocumentCategoryId.
    ''' </summary>
    <Archivable()>
    <ArchivableColumnProperties("DocumentCategoryId", "c6", "INTEGER", "bigint", "", False, "Document category", "")>
    Public Property DocumentTypeId As Integer
#End Region
#Region "Property Created"
    <Archivable()>
    <ArchivableColumnProperties("Created", "c7", "DATE", "datetime", "", False, "Document created date", "")>
    Public Property Created As Date
#End Region
#Region "Property CreatedBy"
    <Archivable()>
    <ArchivableColumnProperties("CreatedBy", "c8", "INTEGER", "bigint", "", False, "Document created by", "")>
    Public Property CreatedBy As Integer
#End Region
#Region "Property LastEdited"
    <Archivable()>
    <ArchivableColumnProperties("LastEdited", "c9", "DATE", "datetime", "", False, "Document last edited", "Dokumentdato")>
    Public Property LastEdited As Date
#End Region
#Region "Property LastEditedBy"
    <Archivable()>
    <ArchivableColumnProperties("LastEditedBy", "c10", "INTEGER", "bigint", "", False, "Document last edited by", "")>
    Public Property LastEditedBy As Integer
#End Region
#Region "Property Summary"
    Public Const SummaryMaxLength As Integer = 300
    <Archivable()>
    <ArchivableColumnProperties("Summary", "c11", "NATIONAL CHARACTER VARYING(300)", "nvarchar(300)", "", False, "Document summary", "")>
    Public Property Summary As String
#End Region
#Region "Property Number"
    Public Const NumberMaxLength As Integer = 30
    <Archivable()>
    <ArchivableColumnProperties("Number", "c12", "NATIONAL CHARACTER VARYING(30)", "nvarchar(30)", "", False, "Document number", "")>
    Public Property Number As String
#End Region
#Region "Property DocumentStatusId"
    Private _DocumentStatusId As Integer
    <Archivable()>
    <ArchivableColumnProperties("DocumentStatusId", "c13", "INTEGER", "bigint", "", False, "Document status", "")>
    Public Property DocumentStatusId As Integer
      Get
        Return _DocumentStatusId
      End Get
      Set(value As Integer)
        _DocumentStatusId = value
        ' A status of 0 is stored as 1, so the property never reads back 0 after a set. Setting 0
        ' gives 1, and setting 4 keeps 4. Before any set, the backing field still holds 0.
        If _DocumentStatusId = 0 Then
          _DocumentStatusId = 1
        End If
      End Set
    End Property
#End Region
#Region "Property Properties_LastEdited"
    <Archivable()>
    <ArchivableColumnProperties("Properties_lastEdited", "c14", "DATE", "datetime", "", False, "Document properties last edited", "")>
    Public Property Properties_LastEdited As Date
#End Region
#Region "Property Properties_LastEditedBy"
    <Archivable()>
    <ArchivableColumnProperties("Properties_LastEditedBy", "c15", "INTEGER", "bigint", "", False, "Document properties last edited by", "")>
    Public Property Properties_LastEditedBy As Integer
#End Region
#Region "Property Description"
    Public Const DescriptionMaxLength As Integer = 300
    <Archivable()>
    <ArchivableColumnProperties("Description", "c16", "NATIONAL CHARACTER VARYING(300)", "nvarchar(300)", "", False, "Document description", "")>
    Public Property Description As String
#End Region
#Region "Property DeliveryType"
    <Archivable()>
    <ArchivableColumnProperties("DeliveryType", "c17", "INTEGER", "bigint", "1", False, "Delivery Type", "Lagringsform")>
    Public Property DeliveryType As Integer
#End Region
#Region "Property DocumentDirection"
    <Archivable()>
    <ArchivableColumnProperties("DocumentDirection", "c18", "NATIONAL CHARACTER VARYING(30)", "nvarchar(30)", "", False, "Document direction", "")>
    Public Property DocumentDirection As String
#End Region
#Region "Property AutomaticDiscardingCode"
    <Archivable()>
    <ArchivableColumnProperties("AutomaticDiscardingCode", "c19", "NATIONAL CHARACTER VARYING(100)", "nvarchar(100)", "", True, "Automatic discarding code", "")>
    Public Property AutomaticDiscardingCode As String
#End Region
#Region "Property AutomaticDiscardingDate"
    <Archivable()>
    <ArchivableColumnProperties("AutomaticDiscardingDate", "c20", "DATE", "datetime", "", True, "Automatic discarding date", "")>
    Public Property AutomaticDiscardingDate As Date
#End Region
#Region "Property IdentityCPR"
    <Archivable()>
    <ArchivableColumnProperties("IdentityCPR", "c21", "NATIONAL CHARACTER VARYING(50)", "nvarchar(50)", "", True, "IdentityCPR", "")>
    Public Property IdentityCPR As String
#End Region
#Region "Property IdentityName"
    <Archivable()>
    <ArchivableColumnProperties("IdentityName", "c22", "NATIONAL CHARACTER VARYING(100)", "nvarchar(100)", "", True, "IdentityName", "")>
    Public Property IdentityName As String
#End Region
#Region "Property VirtualDocumentId"
    <Archivable()>
    <ArchivableColumnProperties("VirtualDocumentId", "c23", "INTEGER", "bigint", "", False, "Entydiget ikke-betydningsbærende ID (primærnøgle)", "")>
    Public Property VirtualDocumentId As Integer
#End Region
#Region "Property IncludedInAPrevPeriod"
    ''' <summary>
    ''' The initializer gives new objects the same 2 that the column attribute lists for this
    ''' property.
    ''' </summary>
    <Archivable()>
    <ArchivableColumnProperties("IncludedInAPrevPeriod", "c24", "INTEGER", "bigint", "2", False, "Beskriver om dokumentet er afleveret i en tidligere arkiveringsversion", "Afleveret")>
    Public Property IncludedInAPrevPeriod As Integer = 2
#End Region
#Region "Property ArchivingDiscardingCode"
    <Archivable()>
    <ArchivableColumnProperties("ArchivingDiscardingCode", "c25", "INTEGER", "bigint", "", True, "Kode for kassationsårsag", "Kassation")>
    Public Property ArchivingDiscardingCode As Integer = 0
#End Region
#Region "Property ReasonForArchiveDiscarding"
    <Archivable()>
    <ArchivableColumnProperties("ReasonForArchiveDiscarding", "c26", "NATIONAL CHARACTER VARYING(500)", "nvarchar(500)", "", True, "Årsag til kassation", "")>
    Public Property ReasonForArchiveDiscarding As String
#End Region
    ''' <summary>
    ''' Shared across all Document instances and separate from Company's list. LoadMetaFields fills
    ''' it only while it is Nothing, and the two column overrides read it in its stored order.
    ''' </summary>
    Public Shared Property CustomFieldSharedList As GartaNiaObjectList(Of Field)
    ''' <summary>
    ''' These members carry no Archivable or column attributes, so they have no c-number among the
    ''' fixed columns.
    ''' </summary>
    Public Property RealDocumentId As Integer
    Public Property ParentId As Integer
    Public Property ParentTypeId As Integer
    Public Property ReadyForArchiving As Integer
#Region "VersionCreated"
    Public Property VersionCreated As Date
#End Region
#Region "VersionCreatedBy"
    Public Property VersionCreatedBy As Integer
#End Region
    ''' <summary>
    ''' Adds one schema element per custom field, named c27, c28 and so on in list order, with its
    ''' type derived from the field's Type. It adds nothing if LoadMetaFields has not run or loaded
    ''' no fields.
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
    ''' Loads the fields meant for documents once. Later calls keep the first list whatever provider
    ''' they carry, and an instance from Instance would pass a Nothing provider on.
    ''' </summary>
    Public Sub LoadMetaFields()
      If CustomFieldSharedList Is Nothing Then
        CustomFieldSharedList = New GartaNiaObjectList(Of Field)
        CustomFieldSharedList = Field.LoadForArchiving(Provider, ArchivingFieldUsage.OnDocument)
      End If
    End Sub
    ''' <summary>
    ''' Produces the column description for each custom field, using the same counter as
    ''' CustomColumnsToXsd, so the nth field is named c(26+n) in both outputs. For example, the
    ''' third field becomes c29.
    ''' </summary>
    Protected Overrides Function CustomColumnsToNodeList(xmlDocument As XmlDocument) As List(Of XmlElement)
      Dim result = New List(Of XmlElement)
      Dim columnElement As XmlElement
      Dim counter As Integer = 0
      If CustomFieldSharedList IsNot Nothing Then
        For Each field As Field In CustomFieldSharedList
          ' Stays empty for fields not matched below and is passed as the last argument of
          ' CreateColumnElement.
          Dim ecmName As String = String.Empty
          ' Both sides are lowered before comparing, so any capitalisation of these five names
          ' matches. A field whose name is written in all capitals still gets the shared value.
          If field.Name.ToLower = "OutlookFrom".ToLower OrElse
           field.Name.ToLower = "outlookTo".ToLower OrElse
           field.Name.ToLower = "outlookCC".ToLower OrElse
           field.Name.ToLower = "outlookBCC".ToLower OrElse
           field.Name.ToLower = "outlookToFrom".ToLower Then
            ecmName = "Afsender_modtager"
          End If
          ' Four of the five names above, plus the subject field, get a fixed description. This
          ' writes to the Field object itself, so the new text stays in the shared list after the
          ' call. The combined sender-and-recipient name keeps its own description, and the
          ' subject field gets a description but no ecmName.
          If field.Name.ToLower = "OutlookFrom".ToLower Then
            field.Description = "Email afsender"
          End If
          If field.Name.ToLower = "outlookTo".ToLower Then
            field.Description = "Email modtager"
          End If
          If field.Name.ToLower = "outlookCC".ToLower Then
            field.Description = "Email kopi modtager"
          End If
          If field.Name.ToLower = "outlookBCC".ToLower Then
            field.Description = "Email kopi skjult modtager"
          End If
          If field.Name.ToLower = "outlookSubject".ToLower Then
            field.Description = "Email emne"
          End If
          ' The description passed here is the one possibly replaced above, and ecmName is empty
          ' unless the name matched the five-name check.
          columnElement = CreateColumnElement(xmlDocument, field.Name, "c" & (NextColumnIndex + counter),
                                              BaseFieldTypeToAchiveType(field.Type),
                                              BaseFieldTypeToOriginalType(field.Type),
                                              "",
                                              True, field.Description, ecmName)
          result.Add(columnElement)
          counter += 1
        Next
      End If
      Return result
    End Function

    ''' <summary>
    ''' Delegates to the provider's document archive state with the period, state, start id and
    ''' context flag unchanged. A Nothing provider raises ArgumentNullException.
    ''' </summary>
    Public Shared Function LoadByPeriod(provider As Provider, periodId As Integer, state As Integer, startId As Integer, getContextDocumentation As Boolean) As GartaNiaDictionary(Of Integer, Document)
      If provider IsNot Nothing Then
        Return provider.StateArchiveDocument.LoadByPeriod(periodId, state, startId, getContextDocumentation)
      Else
        Throw New ArgumentNullException(NameOf(provider))
      End If
    End Function
    'Liste med filendelser af værdien bilag
    Public Shared Function CheckDocumentExtension(filename As String) As Boolean
      ' Lowercases the whole name and checks its ending against each listed suffix. Report.PDF
      ' gives True and notes.txt gives False. Every EndsWith is evaluated because Or does not
      ' short-circuit, and a Nothing filename throws at ToLower.
      Dim name As String = filename.ToLower
      Return name.EndsWith("doc") Or
           name.EndsWith("docx") Or
           name.EndsWith("xls") Or
           name.EndsWith("xlsx") Or
           name.EndsWith("xlsm") Or
           name.EndsWith("ppt") Or
           name.EndsWith("pptx") Or
           name.EndsWith("vsd") Or
           name.EndsWith("vsx") Or
           name.EndsWith("vsx") Or
           name.EndsWith("vss") Or
           name.EndsWith("mpp") Or
           name.EndsWith("pdf") Or
           name.EndsWith("msg") Or
           name.EndsWith("bmp") Or
           name.EndsWith("jpg") Or
           name.EndsWith("jpeg") Or
           name.EndsWith("png") Or
           name.EndsWith("gif") Or
           name.EndsWith("tif") Or
           name.EndsWith("tiff")
    End Function
    ''' <summary>
    ''' Compares the number with the DocumentDirectionEnum members and returns the matching member's
    ''' own name as text. Any value that matches no member gives an empty string.
    ''' </summary>
    Public Shared Function DocumentDirectionToString(docDirection As Integer) As String
      If docDirection = DocumentDirectionEnum.Indgående Then
        Return "Indgående"
      ElseIf docDirection = DocumentDirectionEnum.Udgående Then
        Return "Udgående"
      ElseIf docDirection = DocumentDirectionEnum.Internt Then
        Return "Internt"
      Else
        Return String.Empty
      End If
    End Function
  End Class

End Namespace
