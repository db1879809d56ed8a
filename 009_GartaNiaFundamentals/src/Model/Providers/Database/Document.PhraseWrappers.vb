' Maps the rows of several stored procedure result sets onto typed, read-only properties for the
' Document provider. Each nested wrapper inherits StoredProcedureWrapperBase. The ones with a
' constructor hand their SqlDataReader to the base, and their GetOrdinal override turns column
' names into zero-based positions kept in private Integer fields. The properties then read the
' current row at those positions through the GartaNiaDB helpers, so a caller advances the shared
' reader and reads the properties row by row. Ordinals must be resolved before any property is
' read, because an unresolved field stays 0 and points at the first column. The three LoadPhrases
' wrappers share most of their properties, while the other wrappers cover version checks, title
' listings and node details.
Imports System.Data.Common
Imports System.Net.Mail
Imports System.Text
Imports GartaNia.Fundamentals.Flags
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Providers.CustomField

Namespace Model.Providers.Database

    Partial Public Class Document
        Inherits Fundamentals.Model.Providers.Document


        Partial Private Class LoadPhrasesByIdListDR_Wrapper
            Inherits Provider.StoredProcedureWrapperBase

            ''' <summary>
            ''' Each property reads the current row at the column ordinal held in its matching
            ''' private field below. Values are read each time the property is accessed and are not
            ''' cached, so they follow whichever row the reader is on.
            ''' </summary>
            Public ReadOnly Property DocumentTypeId As Integer
                Get
                    ' The number is passed on as stored. No lookup against known document types
                    ' happens here, so any value the column holds reaches the caller unchanged.
                    Return GartaNiaDB.GetInteger(_DocumentTypeId)
                End Get
            End Property

            ''' <summary>
            ''' Date in Visual Basic is System.DateTime. Because nothing is cached, reading this
            ''' property after the reader has moved on gives the next row's creation time, not the
            ''' one seen earlier.
            ''' </summary>
            Public ReadOnly Property Created As Date
                Get
                    Return GartaNiaDB.GetDateTime(_Created)
                End Get
            End Property

            ''' <summary>
            ''' CreatedBy and CreatedBy_Name are two independent columns with two ordinals. Nothing
            ''' here checks that the name belongs to that id, so the procedure alone keeps the pair
            ''' consistent.
            ''' </summary>
            Public ReadOnly Property CreatedBy As Integer
                Get
                    Return GartaNiaDB.GetInteger(_CreatedBy)
                End Get
            End Property

            Public ReadOnly Property CreatedBy_Name As String
                Get
                    Return GartaNiaDB.GetString(_CreatedBy_Name)
                End Get
            End Property

            ''' <summary>
            ''' LastEdited, LastEditedBy and LastEditedBy_Name form the same kind of trio as the
            ''' Created columns, and each is read on its own. The wrapper adds no NULL handling, so
            ''' a row never edited gets whatever GetDateTime returns for that column.
            ''' </summary>
            Public ReadOnly Property LastEdited As Date
                Get
                    Return GartaNiaDB.GetDateTime(_LastEdited)
                End Get
            End Property

            Public ReadOnly Property LastEditedBy As Integer
                Get
                    Return GartaNiaDB.GetInteger(_LastEditedBy)
                End Get
            End Property

            Public ReadOnly Property LastEditedBy_Name As String
                Get
                    Return GartaNiaDB.GetString(_LastEditedBy_Name)
                End Get
            End Property

            ''' <summary>
            ''' Type and DocumentTypeId are separate Integer columns read from different ordinals.
            ''' Both properties return Integer, so a caller that swaps them still compiles and fails
            ''' only at run time through wrong data.
            ''' </summary>
            Public ReadOnly Property Type As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Type)
                End Get
            End Property

            ''' <summary>
            ''' TemplateId is returned as a bare Integer. This wrapper does not load or check the
            ''' template it names, so a caller must look it up before relying on it.
            ''' </summary>
            Public ReadOnly Property TemplateId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_TemplateId)
                End Get
            End Property

            Public ReadOnly Property Summary As String
                Get
                    Return GartaNiaDB.GetString(_Summary)
                End Get
            End Property

            Public ReadOnly Property CustomData As String
                Get
                    Return GartaNiaDB.GetString(_CustomData)
                End Get
            End Property

            ''' <summary>
            ''' Number is typed String, not Integer, so callers compare it as text. Under an ordinal
            ''' string comparison, "10" sorts before "9", which matters if numbers are used for
            ''' ordering.
            ''' </summary>
            Public ReadOnly Property Number As String
                Get
                    Return GartaNiaDB.GetString(_Number)
                End Get
            End Property

            ''' <summary>
            ''' Published is read by GetDateTime like Created. No check ties it to PublishedBy or
            ''' PublishedBy_Name, and any handling of a missing publish date is whatever GetDateTime
            ''' provides, since the property adds none.
            ''' </summary>
            Public ReadOnly Property Published As Date
                Get
                    Return GartaNiaDB.GetDateTime(_Published)
                End Get
            End Property

            Public ReadOnly Property PublishedBy As Integer
                Get
                    Return GartaNiaDB.GetInteger(_PublishedBy)
                End Get
            End Property

            Public ReadOnly Property PublishedBy_Name As String
                Get
                    Return GartaNiaDB.GetString(_PublishedBy_Name)
                End Get
            End Property

            Public ReadOnly Property DefaultNameFormat As String
                Get
                    Return GartaNiaDB.GetString(_DefaultNameFormat)
                End Get
            End Property

            ''' <summary>
            ''' DisableMerge sits beside the merge columns, but this wrapper does not combine it
            ''' with them. A caller deciding whether to merge must read DisableMerge and
            ''' PhraseMergeType and apply its own rule.
            ''' </summary>
            Public ReadOnly Property DisableMerge As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_DisableMerge)
                End Get
            End Property

            Public ReadOnly Property PhraseMergeType As Fundamentals.Model.Document.PhraseMergeTypeEnum
                Get
                    ' CType from Integer to an enum does no range check. A stored number with no
                    ' matching PhraseMergeTypeEnum member passes through as an undefined enum
                    ' value instead of failing, so code that switches on it should handle unknown
                    ' values.
                    Return CType(GartaNiaDB.GetInteger(_PhraseMergeType), Fundamentals.Model.Document.PhraseMergeTypeEnum)
                End Get
            End Property

            ''' <summary>
            ''' PhraseMergeCustomFieldId and PhraseMergeCustomFieldValueString are read from their
            ''' own ordinals with no cross-check, so whether the value string belongs to that custom
            ''' field is settled by the procedure.
            ''' </summary>
            Public ReadOnly Property PhraseMergeCustomFieldId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_PhraseMergeCustomFieldId)
                End Get
            End Property

            Public ReadOnly Property PhraseMergeCustomFieldValueString As String
                Get
                    Return GartaNiaDB.GetString(_PhraseMergeCustomFieldValueString)
                End Get
            End Property

        End Class


        ''' <summary>
        ''' Wraps a row from the phrase lookup by custom field name. Its columns match
        ''' LoadPhrasesByMergeTypeDR_Wrapper plus PhraseMergePostAlias, so a procedure feeding this
        ''' wrapper must also return that column.
        ''' </summary>
        Private Class LoadPhrasesByCustomFieldNameListDR_Wrapper
            Inherits Provider.StoredProcedureWrapperBase

            ''' <summary>
            ''' Being first in the GetOrdinal list does not make this column 0. The field holds
            ''' wherever the procedure places DocumentId: a result set that starts Title, DocumentId
            ''' gives _DocumentId = 1, and this property still reads the id.
            ''' </summary>
            Public ReadOnly Property DocumentId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DocumentId)
                End Get
            End Property

            ''' <summary>
            ''' RefNodeId and NodeType are separate Integer columns. The wrapper returns them
            ''' independently and does not validate NodeType, so any number the column holds passes
            ''' through.
            ''' </summary>
            Public ReadOnly Property RefNodeId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_RefNodeId)
                End Get
            End Property

            Public ReadOnly Property NodeType As Integer
                Get
                    Return GartaNiaDB.GetInteger(_NodeType)
                End Get
            End Property

            ''' <summary>
            ''' FileId comes back as a plain Integer from GetInteger. The wrapper neither opens nor
            ''' checks the file, so its meaning is left to the caller.
            ''' </summary>
            Public ReadOnly Property FileId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_FileId)
                End Get
            End Property

            Public ReadOnly Property Title As String
                Get
                    Return GartaNiaDB.GetString(_Title)
                End Get
            End Property

            ''' <summary>
            ''' GUID is read through the raw indexer and ToString rather than a typed getter, so it
            ''' works whatever CLR type the column maps to. A Guid value becomes its 36-character
            ''' hyphenated text. A database NULL comes back as DBNull, whose ToString is an empty
            ''' string, not Nothing.
            ''' </summary>
            Public ReadOnly Property GUID As String
                Get
                    ' Unlike its neighbours, this getter reads through the reader's Object
                    ' indexer. A uniqueidentifier column becomes five groups of 8-4-4-4-12
                    ' lower-case hex digits, and a column already of string type comes back
                    ' unchanged.
                    Return GartaNiaDB.SQLDataReader(_GUID).ToString
                End Get
            End Property

            Public ReadOnly Property CheckOutPath As String
                Get
                    Return GartaNiaDB.GetString(_CheckOutPath)
                End Get
            End Property

            ''' <summary>
            ''' CheckOutTo and CheckOutPath are read independently. The wrapper does not require a
            ''' path when CheckOutTo is set, nor the reverse, and passes both through as the row
            ''' supplies them.
            ''' </summary>
            Public ReadOnly Property CheckOutTo As Integer
                Get
                    Return GartaNiaDB.GetInteger(_CheckOutTo)
                End Get
            End Property

            Public ReadOnly Property DocumentStoreId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DocumentStoreId)
                End Get
            End Property

            ''' <summary>
            ''' Deleted is only reported as a flag. The wrapper does not skip deleted rows, so they
            ''' are filtered out by the procedure or by the caller, not here.
            ''' </summary>
            Public ReadOnly Property Deleted As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_Deleted)
                End Get
            End Property

            ''' <summary>
            ''' Name and Extension come from separate columns and are never joined here. A caller
            ''' that builds a file name must add any separator itself, for example Name "report" and
            ''' Extension "docx".
            ''' </summary>
            Public ReadOnly Property Name As String
                Get
                    Return GartaNiaDB.GetString(_Name)
                End Get
            End Property

            Public ReadOnly Property Extension As String
                Get
                    Return GartaNiaDB.GetString(_Extension)
                End Get
            End Property

            Public ReadOnly Property DocumentTypeId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DocumentTypeId)
                End Get
            End Property

            Public ReadOnly Property Created As Date
                Get
                    Return GartaNiaDB.GetDateTime(_Created)
                End Get
            End Property

            Public ReadOnly Property CreatedBy As Integer
                Get
                    Return GartaNiaDB.GetInteger(_CreatedBy)
                End Get
            End Property

            Public ReadOnly Property CreatedBy_Name As String
                Get
                    Return GartaNiaDB.GetString(_CreatedBy_Name)
                End Get
            End Property

            Public ReadOnly Property LastEdited As Date
                Get
                    Return GartaNiaDB.GetDateTime(_LastEdited)
                End Get
            End Property

            Public ReadOnly Property LastEditedBy As Integer
                Get
                    Return GartaNiaDB.GetInteger(_LastEditedBy)
                End Get
            End Property

            Public ReadOnly Property LastEditedBy_Name As String
                Get
                    Return GartaNiaDB.GetString(_LastEditedBy_Name)
                End Get
            End Property

            Public ReadOnly Property Type As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Type)
                End Get
            End Property

            ''' <summary>
            ''' TemplateId, Type and DocumentTypeId repeat the first phrase wrapper's properties
            ''' exactly. A caller can read them the same way from either class, as long as the
            ''' procedure returns the matching columns.
            ''' </summary>
            Public ReadOnly Property TemplateId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_TemplateId)
                End Get
            End Property

            Public ReadOnly Property Summary As String
                Get
                    Return GartaNiaDB.GetString(_Summary)
                End Get
            End Property

            Public ReadOnly Property CustomData As String
                Get
                    Return GartaNiaDB.GetString(_CustomData)
                End Get
            End Property

            Public ReadOnly Property Number As String
                Get
                    Return GartaNiaDB.GetString(_Number)
                End Get
            End Property

            Public ReadOnly Property Published As Date
                Get
                    Return GartaNiaDB.GetDateTime(_Published)
                End Get
            End Property

            Public ReadOnly Property PublishedBy As Integer
                Get
                    Return GartaNiaDB.GetInteger(_PublishedBy)
                End Get
            End Property

            Public ReadOnly Property PublishedBy_Name As String
                Get
                    Return GartaNiaDB.GetString(_PublishedBy_Name)
                End Get
            End Property

            Public ReadOnly Property DefaultNameFormat As String
                Get
                    Return GartaNiaDB.GetString(_DefaultNameFormat)
                End Get
            End Property

            ''' <summary>
            ''' As in the other phrase wrappers, DisableMerge is not applied to the merge properties
            ''' below. PhraseMergeType still returns the stored type even when DisableMerge is True.
            ''' </summary>
            Public ReadOnly Property DisableMerge As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_DisableMerge)
                End Get
            End Property

            Public ReadOnly Property PhraseMergeType As Fundamentals.Model.Document.PhraseMergeTypeEnum
                Get
                    ' No range check on this cast; see the same property in the other phrase
                    ' wrappers.
                    Return CType(GartaNiaDB.GetInteger(_PhraseMergeType), Fundamentals.Model.Document.PhraseMergeTypeEnum)
                End Get
            End Property

            ''' <summary>
            ''' The custom field id is read as an Integer with no lookup of the field itself.
            ''' Resolving the id to a custom field definition happens outside this wrapper.
            ''' </summary>
            Public ReadOnly Property PhraseMergeCustomFieldId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_PhraseMergeCustomFieldId)
                End Get
            End Property

            ''' <summary>
            ''' Only this wrapper reads PhraseMergePostAlias; the merge-type wrapper has neither the
            ''' column lookup nor the property.
            ''' </summary>
            Public ReadOnly Property PhraseMergePostAlias As String
                Get
                    Return GartaNiaDB.GetString(_PhraseMergePostAlias)
                End Get
            End Property

            ''' <summary>
            ''' The value is kept as text. It is not converted to the custom field's own type, so
            ''' comparing it with typed values needs a conversion by the caller.
            ''' </summary>
            Public ReadOnly Property PhraseMergeCustomFieldValueString As String
                Get
                    Return GartaNiaDB.GetString(_PhraseMergeCustomFieldValueString)
                End Get
            End Property

            ''' <summary>
            ''' The reader goes to the base class and is not read here. Ordinals are resolved
            ''' through the GetOrdinal override below, and row values through the properties.
            ''' </summary>
            Public Sub New(dataReader As Microsoft.Data.SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' Resolves every column ordinal once by name, so the getters can read by index on each
            ''' row without a name lookup. Because the lookup is by name, the procedure may reorder
            ''' its columns. Every name listed must still be present: SqlDataReader.GetOrdinal
            ''' throws IndexOutOfRangeException for a name the result set lacks, even when that
            ''' property is never read.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()

                ' Each assignment stores a zero-based position. If the procedure selects
                ' DocumentId, RefNodeId, NodeType in that order, these first three lookups give 0,
                ' 1 and 2. If it selects RefNodeId first, _RefNodeId becomes 0 and _DocumentId 1,
                ' and the properties still read the right columns.
                _DocumentId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentId")
                _RefNodeId = GartaNiaDB.SQLDataReader.GetOrdinal("RefNodeId")
                _NodeType = GartaNiaDB.SQLDataReader.GetOrdinal("NodeType")
                _FileId = GartaNiaDB.SQLDataReader.GetOrdinal("FileId")
                _Title = GartaNiaDB.SQLDataReader.GetOrdinal("Title")
                ' SqlDataReader.GetOrdinal tries a case-sensitive match first and then a
                ' case-insensitive one, so a column returned as Guid or guid still resolves to
                ' this field.
                _GUID = GartaNiaDB.SQLDataReader.GetOrdinal("GUID")
                _CheckOutPath = GartaNiaDB.SQLDataReader.GetOrdinal("CheckOutPath")
                _CheckOutTo = GartaNiaDB.SQLDataReader.GetOrdinal("CheckOutTo")
                _DocumentStoreId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentStoreId")
                _Deleted = GartaNiaDB.SQLDataReader.GetOrdinal("Deleted")
                _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
                _Extension = GartaNiaDB.SQLDataReader.GetOrdinal("Extension")
                _DocumentTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentTypeId")
                _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
                _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
                _CreatedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy_Name")
                _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
                _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
                _LastEditedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy_Name")
                _Type = GartaNiaDB.SQLDataReader.GetOrdinal("Type")
                _TemplateId = GartaNiaDB.SQLDataReader.GetOrdinal("TemplateId")
                _Summary = GartaNiaDB.SQLDataReader.GetOrdinal("Summary")
                _CustomData = GartaNiaDB.SQLDataReader.GetOrdinal("CustomData")
                _Number = GartaNiaDB.SQLDataReader.GetOrdinal("Number")
                _Published = GartaNiaDB.SQLDataReader.GetOrdinal("Published")
                _PublishedBy = GartaNiaDB.SQLDataReader.GetOrdinal("PublishedBy")
                _PublishedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("PublishedBy_Name")
                _DefaultNameFormat = GartaNiaDB.SQLDataReader.GetOrdinal("DefaultNameFormat")
                _DisableMerge = GartaNiaDB.SQLDataReader.GetOrdinal("DisableMerge")
                ' This lookup only finds the column. It does not inspect the stored numbers, so an
                ' out-of-range merge type is not caught here but goes on to the cast in the
                ' PhraseMergeType property.
                _PhraseMergeType = GartaNiaDB.SQLDataReader.GetOrdinal("PhraseMergeType")
                _PhraseMergeCustomFieldId = GartaNiaDB.SQLDataReader.GetOrdinal("PhraseMergeCustomFieldId")
                ' This lookup is the only difference from the merge-type wrapper's list. Removing
                ' the column from the procedure breaks this wrapper alone.
                _PhraseMergePostAlias = GartaNiaDB.SQLDataReader.GetOrdinal("PhraseMergePostAlias")
                ' If any earlier name is missing, the exception stops the method before this line.
                ' The later fields then keep their previous values, which on a fresh instance is
                ' 0, the first column.
                _PhraseMergeCustomFieldValueString = GartaNiaDB.SQLDataReader.GetOrdinal("PhraseMergeCustomFieldValueString")

            End Sub

            ''' <summary>
            ''' Each field is set by GetOrdinal above and read by the property of the same name. A
            ''' new column needs all three pieces: field, lookup and property. If the lookup is left
            ''' out, the field keeps the Integer default of 0, and the property silently reads the
            ''' first column (DocumentId) instead of failing.
            ''' </summary>
            Private _DocumentId As Integer
            Private _RefNodeId As Integer
            Private _NodeType As Integer
            Private _FileId As Integer
            Private _Title As Integer
            ''' <summary>
            ''' _GUID is used with the raw reader indexer rather than a typed getter, but it holds
            ''' the same kind of zero-based ordinal as every other field here.
            ''' </summary>
            Private _GUID As Integer
            Private _CheckOutPath As Integer
            Private _CheckOutTo As Integer
            Private _DocumentStoreId As Integer
            Private _Deleted As Integer
            Private _Name As Integer
            Private _Extension As Integer
            Private _DocumentTypeId As Integer
            Private _Created As Integer
            Private _CreatedBy As Integer
            Private _CreatedBy_Name As Integer
            Private _LastEdited As Integer
            Private _LastEditedBy As Integer
            Private _LastEditedBy_Name As Integer
            Private _Type As Integer
            Private _TemplateId As Integer
            Private _Summary As Integer
            Private _CustomData As Integer
            Private _Number As Integer
            Private _Published As Integer
            Private _PublishedBy As Integer
            Private _PublishedBy_Name As Integer
            Private _DefaultNameFormat As Integer
            Private _DisableMerge As Integer
            Private _PhraseMergeType As Integer
            Private _PhraseMergeCustomFieldId As Integer
            ''' <summary>
            ''' This field is found only in this wrapper. It pairs with the extra lookup in
            ''' GetOrdinal and with the PhraseMergePostAlias property, and the three must be changed
            ''' together.
            ''' </summary>
            Private _PhraseMergePostAlias As Integer
            Private _PhraseMergeCustomFieldValueString As Integer
        End Class


        ''' <summary>
        ''' Wraps a row from the phrase lookup by merge type. GetOrdinal here does not ask for
        ''' PhraseMergePostAlias, so a procedure returning this shape need not include it. Every
        ''' other name in the list is required.
        ''' </summary>
        Private Class LoadPhrasesByMergeTypeDR_Wrapper
            Inherits Provider.StoredProcedureWrapperBase

            ''' <summary>
            ''' The properties of this class match the custom-field-name wrapper one for one, except
            ''' PhraseMergePostAlias. Caller code can move between the two shapes only if it does
            ''' not read that alias.
            ''' </summary>
            Public ReadOnly Property DocumentId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DocumentId)
                End Get
            End Property

            Public ReadOnly Property RefNodeId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_RefNodeId)
                End Get
            End Property

            Public ReadOnly Property NodeType As Integer
                Get
                    Return GartaNiaDB.GetInteger(_NodeType)
                End Get
            End Property

            Public ReadOnly Property FileId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_FileId)
                End Get
            End Property

            Public ReadOnly Property Title As String
                Get
                    Return GartaNiaDB.GetString(_Title)
                End Get
            End Property

            ''' <summary>
            ''' Raw indexer plus ToString, as in the custom-field-name wrapper: Guid values become
            ''' hyphenated text and NULL becomes an empty string.
            ''' </summary>
            Public ReadOnly Property GUID As String
                Get
                    Return GartaNiaDB.SQLDataReader(_GUID).ToString
                End Get
            End Property

            Public ReadOnly Property CheckOutPath As String
                Get
                    Return GartaNiaDB.GetString(_CheckOutPath)
                End Get
            End Property

            Public ReadOnly Property CheckOutTo As Integer
                Get
                    Return GartaNiaDB.GetInteger(_CheckOutTo)
                End Get
            End Property

            Public ReadOnly Property DocumentStoreId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DocumentStoreId)
                End Get
            End Property

            ''' <summary>
            ''' Deleted is returned as a flag, as in the other wrappers. No row is skipped here, so
            ''' deleted documents reach the caller unless the procedure leaves them out.
            ''' </summary>
            Public ReadOnly Property Deleted As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_Deleted)
                End Get
            End Property

            ''' <summary>
            ''' Name and Extension stay separate. A caller forming a full file name joins them
            ''' itself with whatever separator it needs.
            ''' </summary>
            Public ReadOnly Property Name As String
                Get
                    Return GartaNiaDB.GetString(_Name)
                End Get
            End Property

            Public ReadOnly Property Extension As String
                Get
                    Return GartaNiaDB.GetString(_Extension)
                End Get
            End Property

            Public ReadOnly Property DocumentTypeId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DocumentTypeId)
                End Get
            End Property

            Public ReadOnly Property Created As Date
                Get
                    Return GartaNiaDB.GetDateTime(_Created)
                End Get
            End Property

            Public ReadOnly Property CreatedBy As Integer
                Get
                    Return GartaNiaDB.GetInteger(_CreatedBy)
                End Get
            End Property

            Public ReadOnly Property CreatedBy_Name As String
                Get
                    Return GartaNiaDB.GetString(_CreatedBy_Name)
                End Get
            End Property

            Public ReadOnly Property LastEdited As Date
                Get
                    Return GartaNiaDB.GetDateTime(_LastEdited)
                End Get
            End Property

            Public ReadOnly Property LastEditedBy As Integer
                Get
                    Return GartaNiaDB.GetInteger(_LastEditedBy)
                End Get
            End Property

            Public ReadOnly Property LastEditedBy_Name As String
                Get
                    Return GartaNiaDB.GetString(_LastEditedBy_Name)
                End Get
            End Property

            Public ReadOnly Property Type As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Type)
                End Get
            End Property

            Public ReadOnly Property TemplateId As Integer
                Get
                    ' TemplateId is a bare Integer with no lookup of the template, the same as in
                    ' the sibling phrase wrappers.
                    Return GartaNiaDB.GetInteger(_TemplateId)
                End Get
            End Property

            Public ReadOnly Property Summary As String
                Get
                    Return GartaNiaDB.GetString(_Summary)
                End Get
            End Property

            Public ReadOnly Property CustomData As String
                Get
                    Return GartaNiaDB.GetString(_CustomData)
                End Get
            End Property

            Public ReadOnly Property Number As String
                Get
                    Return GartaNiaDB.GetString(_Number)
                End Get
            End Property

            Public ReadOnly Property Published As Date
                Get
                    Return GartaNiaDB.GetDateTime(_Published)
                End Get
            End Property

            Public ReadOnly Property PublishedBy As Integer
                Get
                    Return GartaNiaDB.GetInteger(_PublishedBy)
                End Get
            End Property

            Public ReadOnly Property PublishedBy_Name As String
                Get
                    Return GartaNiaDB.GetString(_PublishedBy_Name)
                End Get
            End Property

            Public ReadOnly Property DefaultNameFormat As String
                Get
                    Return GartaNiaDB.GetString(_DefaultNameFormat)
                End Get
            End Property

            Public ReadOnly Property DisableMerge As Boolean
                Get
                    ' DisableMerge is read independently of the merge properties below. The caller
                    ' decides how a True value overrides PhraseMergeType and the custom field
                    ' columns.
                    Return GartaNiaDB.GetBoolean(_DisableMerge)
                End Get
            End Property

            Public ReadOnly Property PhraseMergeType As Fundamentals.Model.Document.PhraseMergeTypeEnum
                Get
                    ' CType does no range check, so an undefined stored number comes through as an
                    ' undefined PhraseMergeTypeEnum value.
                    Return CType(GartaNiaDB.GetInteger(_PhraseMergeType), Fundamentals.Model.Document.PhraseMergeTypeEnum)
                End Get
            End Property

            Public ReadOnly Property PhraseMergeCustomFieldId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_PhraseMergeCustomFieldId)
                End Get
            End Property

            ''' <summary>
            ''' The custom field value stays as text and is not parsed. A caller comparing it with a
            ''' typed field value must convert it first.
            ''' </summary>
            Public ReadOnly Property PhraseMergeCustomFieldValueString As String
                Get
                    Return GartaNiaDB.GetString(_PhraseMergeCustomFieldValueString)
                End Get
            End Property

            ''' <summary>
            ''' The reader goes to the base class; ordinals come from the GetOrdinal override below.
            ''' </summary>
            Public Sub New(dataReader As Microsoft.Data.SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' Name-based lookup, as in the custom-field-name wrapper. Each name must exist in the
            ''' result set or GetOrdinal throws IndexOutOfRangeException.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()

                ' Same names in the same order as the custom-field-name wrapper, minus the alias.
                ' A column that both wrappers should expose needs an edit in both lookup lists as
                ' well as both field and property sets.
                _DocumentId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentId")
                _RefNodeId = GartaNiaDB.SQLDataReader.GetOrdinal("RefNodeId")
                _NodeType = GartaNiaDB.SQLDataReader.GetOrdinal("NodeType")
                _FileId = GartaNiaDB.SQLDataReader.GetOrdinal("FileId")
                _Title = GartaNiaDB.SQLDataReader.GetOrdinal("Title")
                _GUID = GartaNiaDB.SQLDataReader.GetOrdinal("GUID")
                _CheckOutPath = GartaNiaDB.SQLDataReader.GetOrdinal("CheckOutPath")
                _CheckOutTo = GartaNiaDB.SQLDataReader.GetOrdinal("CheckOutTo")
                _DocumentStoreId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentStoreId")
                _Deleted = GartaNiaDB.SQLDataReader.GetOrdinal("Deleted")
                _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
                _Extension = GartaNiaDB.SQLDataReader.GetOrdinal("Extension")
                _DocumentTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentTypeId")
                _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
                _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
                _CreatedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy_Name")
                _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
                _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
                _LastEditedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy_Name")
                _Type = GartaNiaDB.SQLDataReader.GetOrdinal("Type")
                _TemplateId = GartaNiaDB.SQLDataReader.GetOrdinal("TemplateId")
                _Summary = GartaNiaDB.SQLDataReader.GetOrdinal("Summary")
                _CustomData = GartaNiaDB.SQLDataReader.GetOrdinal("CustomData")
                _Number = GartaNiaDB.SQLDataReader.GetOrdinal("Number")
                _Published = GartaNiaDB.SQLDataReader.GetOrdinal("Published")
                _PublishedBy = GartaNiaDB.SQLDataReader.GetOrdinal("PublishedBy")
                _PublishedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("PublishedBy_Name")
                _DefaultNameFormat = GartaNiaDB.SQLDataReader.GetOrdinal("DefaultNameFormat")
                _DisableMerge = GartaNiaDB.SQLDataReader.GetOrdinal("DisableMerge")
                ' The value read through this ordinal is cast to PhraseMergeTypeEnum in the
                ' property. A stored 99 with no matching member would come through as the bare
                ' number 99, typed as the enum.
                _PhraseMergeType = GartaNiaDB.SQLDataReader.GetOrdinal("PhraseMergeType")
                _PhraseMergeCustomFieldId = GartaNiaDB.SQLDataReader.GetOrdinal("PhraseMergeCustomFieldId")
                ' Last lookup. A missing name anywhere above throws before this line runs, so a
                ' partly filled instance should not be used after that exception.
                _PhraseMergeCustomFieldValueString = GartaNiaDB.SQLDataReader.GetOrdinal("PhraseMergeCustomFieldValueString")

            End Sub

            ''' <summary>
            ''' Ordinal fields filled by GetOrdinal above. A field with no lookup stays 0 and reads
            ''' the first column.
            ''' </summary>
            Private _DocumentId As Integer
            Private _RefNodeId As Integer
            Private _NodeType As Integer
            Private _FileId As Integer
            Private _Title As Integer
            ''' <summary>
            ''' _GUID holds a column position like the other fields. The GUID property uses it with
            ''' the raw indexer, so the column's CLR type is not fixed by this field.
            ''' </summary>
            Private _GUID As Integer
            Private _CheckOutPath As Integer
            Private _CheckOutTo As Integer
            Private _DocumentStoreId As Integer
            Private _Deleted As Integer
            Private _Name As Integer
            Private _Extension As Integer
            Private _DocumentTypeId As Integer
            Private _Created As Integer
            Private _CreatedBy As Integer
            Private _CreatedBy_Name As Integer
            Private _LastEdited As Integer
            Private _LastEditedBy As Integer
            Private _LastEditedBy_Name As Integer
            Private _Type As Integer
            Private _TemplateId As Integer
            Private _Summary As Integer
            Private _CustomData As Integer
            Private _Number As Integer
            Private _Published As Integer
            Private _PublishedBy As Integer
            Private _PublishedBy_Name As Integer
            Private _DefaultNameFormat As Integer
            Private _DisableMerge As Integer
            Private _PhraseMergeType As Integer
            Private _PhraseMergeCustomFieldId As Integer
            ''' <summary>
            ''' Declared last, in the same order as the final lookup. Keeping declarations and
            ''' lookups in step makes a missing pair easier to spot, though the order itself has no
            ''' effect.
            ''' </summary>
            Private _PhraseMergeCustomFieldValueString As Integer
        End Class


        ''' <summary>
        ''' Wraps the single row of a version update check: a matching-document count, major and
        ''' minor version, a document type description, three permission flags, checked-out and
        ''' locked flags, and the document's identifiers. All twelve names must appear in the result
        ''' set for GetOrdinal to succeed.
        ''' </summary>
        Private Class DocumentVersionUpdateInfo_Load
            Inherits Provider.StoredProcedureWrapperBase

            ''' <summary>
            ''' The count is returned as stored. The wrapper does not branch on it, so the caller
            ''' decides what a zero count, or a count above one, means for the version update.
            ''' </summary>
            Public ReadOnly Property MatchingDocumentsCount As Integer
                Get
                    Return GartaNiaDB.GetInteger(_MatchingDocumentsCount)
                End Get
            End Property

            ''' <summary>
            ''' Major and minor versions are separate integers, not one combined value. Major 2 with
            ''' minor 10 stays (2, 10), so versions are compared major first and then minor; as
            ''' joined text, "2.10" would sort before "2.9".
            ''' </summary>
            Public ReadOnly Property MajorVersion As Integer
                Get
                    Return GartaNiaDB.GetInteger(_MajorVersion)
                End Get
            End Property

            Public ReadOnly Property MinorVersion As Integer
                Get
                    Return GartaNiaDB.GetInteger(_MinorVersion)
                End Get
            End Property

            ''' <summary>
            ''' The description is read as text with GetString. Nothing here ties it to a document
            ''' type id, since this row carries no DocumentTypeId column.
            ''' </summary>
            Public ReadOnly Property DocumentTypeDescription As String
                Get
                    Return GartaNiaDB.GetString(_DocumentTypeDescription)
                End Get
            End Property

            ''' <summary>
            ''' The three permission flags and the two state flags below are separate columns, each
            ''' converted by GetBoolean. They are not combined here, so any rule that joins them is
            ''' applied by the caller.
            ''' </summary>
            Public ReadOnly Property CreateDocumentPermission As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_CreateDocumentPermission)
                End Get
            End Property

            Public ReadOnly Property PublishDocumentPermission As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_PublishDocumentPermission)
                End Get
            End Property

            Public ReadOnly Property DraftDocumentPermission As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_DraftDocumentPermission)
                End Get
            End Property

            ''' <summary>
            ''' DocumentCheckedOut and Locked are read from their own ordinals. The wrapper enforces
            ''' no relation between them, so a row may report either one without the other.
            ''' </summary>
            Public ReadOnly Property DocumentCheckedOut As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_DocumentCheckedOut)
                End Get
            End Property

            Public ReadOnly Property Locked As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_Locked)
                End Get
            End Property

            ''' <summary>
            ''' The three identifiers come last in this row. They are read independently of the
            ''' permission and version columns, and the wrapper checks nothing about them.
            ''' </summary>
            Public ReadOnly Property DocumentId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DocumentId)
                End Get
            End Property

            Public ReadOnly Property RefNodeId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_RefNodeId)
                End Get
            End Property

            Public ReadOnly Property NodeType As Integer
                Get
                    Return GartaNiaDB.GetInteger(_NodeType)
                End Get
            End Property

            ''' <summary>
            ''' The reader goes to the base class; ordinals come from the override below.
            ''' </summary>
            Public Sub New(dataReader As Microsoft.Data.SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' Lookup by name, so column order in the procedure does not matter. A missing name
            ''' makes GetOrdinal throw IndexOutOfRangeException.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()

                ' Twelve lookups feed twelve properties, one each. A new column needs a field, a
                ' lookup here and a property, the same three edits as in the phrase wrappers.
                _MatchingDocumentsCount = GartaNiaDB.SQLDataReader.GetOrdinal("MatchingDocumentsCount")
                _MajorVersion = GartaNiaDB.SQLDataReader.GetOrdinal("MajorVersion")
                _MinorVersion = GartaNiaDB.SQLDataReader.GetOrdinal("MinorVersion")
                _DocumentTypeDescription = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentTypeDescription")
                _CreateDocumentPermission = GartaNiaDB.SQLDataReader.GetOrdinal("CreateDocumentPermission")
                _PublishDocumentPermission = GartaNiaDB.SQLDataReader.GetOrdinal("PublishDocumentPermission")
                _DraftDocumentPermission = GartaNiaDB.SQLDataReader.GetOrdinal("DraftDocumentPermission")
                _DocumentCheckedOut = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentCheckedOut")
                _Locked = GartaNiaDB.SQLDataReader.GetOrdinal("Locked")
                _DocumentId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentId")
                _RefNodeId = GartaNiaDB.SQLDataReader.GetOrdinal("RefNodeId")
                ' Last of the twelve lookups. A missing column earlier in the list throws first
                ' and leaves this field and any others after it at their previous values.
                _NodeType = GartaNiaDB.SQLDataReader.GetOrdinal("NodeType")
            End Sub

            ''' <summary>
            ''' Ordinal fields, not values. A field without a lookup in GetOrdinal stays 0 and would
            ''' read MatchingDocumentsCount.
            ''' </summary>
            Private _MatchingDocumentsCount As Integer
            ''' <summary>
            ''' Ordinal fields for the version row, declared in the same order as their lookups.
            ''' Order does not matter, because each is set by name.
            ''' </summary>
            Private _MajorVersion As Integer
            Private _MinorVersion As Integer
            Private _DocumentTypeDescription As Integer
            Private _CreateDocumentPermission As Integer
            Private _PublishDocumentPermission As Integer
            Private _DraftDocumentPermission As Integer
            Private _DocumentCheckedOut As Integer
            Private _Locked As Integer
            Private _DocumentId As Integer
            Private _RefNodeId As Integer
            Private _NodeType As Integer

        End Class

        ''' <summary>
        ''' Wraps a short title-listing row: identifiers, title, name, extension and document type
        ''' only. A procedure feeding it need not return audit, merge or check-out columns, because
        ''' GetOrdinal asks for none of them.
        ''' </summary>
        Private Class Document_LoadLoadTitlesByParent
            Inherits Provider.StoredProcedureWrapperBase

            ''' <summary>
            ''' Every one of the eight names this class looks up is also in both phrase wrappers'
            ''' lookup lists. A result set that satisfies either of those wrappers can therefore
            ''' feed this class too.
            ''' </summary>
            Public ReadOnly Property DocumentId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DocumentId)
                End Get
            End Property

            Public ReadOnly Property RefNodeId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_RefNodeId)
                End Get
            End Property

            Public ReadOnly Property NodeType As Integer
                Get
                    Return GartaNiaDB.GetInteger(_NodeType)
                End Get
            End Property

            Public ReadOnly Property FileId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_FileId)
                End Get
            End Property

            ''' <summary>
            ''' Title and Name are separate columns here, as in the larger wrappers. A listing that
            ''' shows one of them must pick it explicitly, because the wrapper does not fall back
            ''' from one to the other.
            ''' </summary>
            Public ReadOnly Property Title As String
                Get
                    Return GartaNiaDB.GetString(_Title)
                End Get
            End Property

            Public ReadOnly Property Name As String
                Get
                    Return GartaNiaDB.GetString(_Name)
                End Get
            End Property

            Public ReadOnly Property Extension As String
                Get
                    Return GartaNiaDB.GetString(_Extension)
                End Get
            End Property

            ''' <summary>
            ''' DocumentTypeId is the only type column in this listing. The row carries no separate
            ''' Type column, so code moved here from a phrase wrapper cannot read Type.
            ''' </summary>
            Public ReadOnly Property DocumentTypeId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DocumentTypeId)
                End Get
            End Property

            ''' <summary>
            ''' The reader goes to the base class; ordinals come from the override below.
            ''' </summary>
            Public Sub New(dataReader As Microsoft.Data.SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' Only these eight names are required in the result set. Any extra columns the
            ''' procedure returns are ignored.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                ' LoadByNodeIdClass does not look up Name, so a result set shaped only for that
                ' class would make this lookup list throw at "Name" below.
                _DocumentId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentId")
                _RefNodeId = GartaNiaDB.SQLDataReader.GetOrdinal("RefNodeId")
                _NodeType = GartaNiaDB.SQLDataReader.GetOrdinal("NodeType")
                _FileId = GartaNiaDB.SQLDataReader.GetOrdinal("FileId")
                _Title = GartaNiaDB.SQLDataReader.GetOrdinal("Title")
                _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
                _Extension = GartaNiaDB.SQLDataReader.GetOrdinal("Extension")
                ' Last of the eight lookups. If a name above is missing, the exception leaves this
                ' field at its previous value, 0 on a fresh instance.
                _DocumentTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentTypeId")
            End Sub

            ''' <summary>
            ''' Ordinal fields set above. An unset field stays 0 and reads DocumentId.
            ''' </summary>
            Private _DocumentId As Integer
            Private _RefNodeId As Integer
            Private _NodeType As Integer
            Private _FileId As Integer
            ''' <summary>
            ''' _Title and the other fields here hold positions, not values. The Title property
            ''' reads the row at whatever index this field received.
            ''' </summary>
            Private _Title As Integer
            Private _Name As Integer
            Private _Extension As Integer
            Private _DocumentTypeId As Integer
        End Class

        Partial Private Class LoadByNodeIdClass
            Inherits Provider.StoredProcedureWrapperBase

            ''' <summary>
            ''' Detail row for a node. It adds Link, LinkType, Description and Status, which the
            ''' phrase wrappers do not read, and leaves out the check-out, store and merge columns.
            ''' </summary>
            Public ReadOnly Property DocumentId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DocumentId)
                End Get
            End Property

            ''' <summary>
            ''' RefNodeId and NodeType are returned as plain integers, as in the other wrappers,
            ''' with no check on their values.
            ''' </summary>
            Public ReadOnly Property RefNodeId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_RefNodeId)
                End Get
            End Property

            Public ReadOnly Property NodeType As Integer
                Get
                    Return GartaNiaDB.GetInteger(_NodeType)
                End Get
            End Property

            Public ReadOnly Property FileId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_FileId)
                End Get
            End Property

            Public ReadOnly Property Title As String
                Get
                    Return GartaNiaDB.GetString(_Title)
                End Get
            End Property

            ''' <summary>
            ''' Number is a String here too, so comparisons on it are text comparisons. For example,
            ''' "10" sorts before "9" under ordinal comparison.
            ''' </summary>
            Public ReadOnly Property Number As String
                Get
                    Return GartaNiaDB.GetString(_Number)
                End Get
            End Property

            ''' <summary>
            ''' Deleted is reported, not filtered. This detail row reaches the caller whether or not
            ''' the node's document is flagged deleted.
            ''' </summary>
            Public ReadOnly Property Deleted As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_Deleted)
                End Get
            End Property

            Public ReadOnly Property Extension As String
                Get
                    Return GartaNiaDB.GetString(_Extension)
                End Get
            End Property

            Public ReadOnly Property CustomData As String
                Get
                    Return GartaNiaDB.GetString(_CustomData)
                End Get
            End Property

            Public ReadOnly Property DocumentTypeId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DocumentTypeId)
                End Get
            End Property

            ''' <summary>
            ''' Type and DocumentTypeId are separate Integer columns, the same as in the phrase
            ''' wrappers. Both compile when used in place of each other.
            ''' </summary>
            Public ReadOnly Property Type As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Type)
                End Get
            End Property

            Public ReadOnly Property TemplateId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_TemplateId)
                End Get
            End Property

            ''' <summary>
            ''' Link and LinkType are read from separate ordinals. The wrapper does not check that
            ''' the LinkType number suits the Link text and returns both as stored.
            ''' </summary>
            Public ReadOnly Property Link As String
                Get
                    Return GartaNiaDB.GetString(_Link)
                End Get
            End Property

            Public ReadOnly Property LinkType As Integer
                Get
                    Return GartaNiaDB.GetInteger(_LinkType)
                End Get
            End Property

            ''' <summary>
            ''' Description appears in this row alone among the wrappers here. A procedure feeding
            ''' this class must return it, because GetOrdinal resolves it unconditionally.
            ''' </summary>
            Public ReadOnly Property Description As String
                Get
                    Return GartaNiaDB.GetString(_Description)
                End Get
            End Property

            ''' <summary>
            ''' Date in the other wrappers and DateTime here name the same System.DateTime type, so
            ''' these properties can be used interchangeably with theirs.
            ''' </summary>
            Public ReadOnly Property Created As DateTime
                Get
                    Return GartaNiaDB.GetDateTime(_Created)
                End Get
            End Property

            Public ReadOnly Property CreatedBy As Integer
                Get
                    Return GartaNiaDB.GetInteger(_CreatedBy)
                End Get
            End Property

            Public ReadOnly Property CreatedBy_Name As String
                Get
                    Return GartaNiaDB.GetString(_CreatedBy_Name)
                End Get
            End Property

            Public ReadOnly Property LastEdited As DateTime
                Get
                    Return GartaNiaDB.GetDateTime(_LastEdited)
                End Get
            End Property

            ''' <summary>
            ''' The LastEdited trio is read as in the other wrappers, each column on its own, with
            ''' no check that the name matches the id.
            ''' </summary>
            Public ReadOnly Property LastEditedBy As Integer
                Get
                    Return GartaNiaDB.GetInteger(_LastEditedBy)
                End Get
            End Property

            Public ReadOnly Property LastEditedBy_Name As String
                Get
                    Return GartaNiaDB.GetString(_LastEditedBy_Name)
                End Get
            End Property

            Public ReadOnly Property Summary As String
                Get
                    Return GartaNiaDB.GetString(_Summary)
                End Get
            End Property

            Public ReadOnly Property Published As DateTime
                Get
                    Return GartaNiaDB.GetDateTime(_Published)
                End Get
            End Property

            Public ReadOnly Property PublishedBy As Integer
                Get
                    Return GartaNiaDB.GetInteger(_PublishedBy)
                End Get
            End Property

            Public ReadOnly Property PublishedBy_Name As String
                Get
                    Return GartaNiaDB.GetString(_PublishedBy_Name)
                End Get
            End Property

            ''' <summary>
            ''' Status stays a plain Integer, unlike PhraseMergeType, which is cast to an enum. Any
            ''' meaning given to particular numbers is applied by the caller.
            ''' </summary>
            Public ReadOnly Property Status As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Status)
                End Get
            End Property

            ''' <summary>
            ''' The reader goes to the base class; ordinals come from the override below.
            ''' </summary>
            Public Sub New(dataReader As Microsoft.Data.SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' The lookup order here differs from the field declarations; for example, CustomData
            ''' is looked up after LinkType. The order has no effect because each lookup is by name.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                ' This list asks for neither Name nor CheckOutPath, nor any merge column. A
                ' procedure returning this shape need not supply them, but it must supply every
                ' name below.
                _DocumentId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentId")
                _RefNodeId = GartaNiaDB.SQLDataReader.GetOrdinal("RefNodeId")
                _NodeType = GartaNiaDB.SQLDataReader.GetOrdinal("NodeType")
                _FileId = GartaNiaDB.SQLDataReader.GetOrdinal("FileId")
                _Title = GartaNiaDB.SQLDataReader.GetOrdinal("Title")
                _Number = GartaNiaDB.SQLDataReader.GetOrdinal("Number")
                _Deleted = GartaNiaDB.SQLDataReader.GetOrdinal("Deleted")
                _Extension = GartaNiaDB.SQLDataReader.GetOrdinal("Extension")
                _DocumentTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentTypeId")
                _Type = GartaNiaDB.SQLDataReader.GetOrdinal("Type")
                _TemplateId = GartaNiaDB.SQLDataReader.GetOrdinal("TemplateId")
                _Link = GartaNiaDB.SQLDataReader.GetOrdinal("Link")
                _LinkType = GartaNiaDB.SQLDataReader.GetOrdinal("LinkType")
                _CustomData = GartaNiaDB.SQLDataReader.GetOrdinal("CustomData")
                _Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
                ' The audit lookups start here. Their position after Description has no effect,
                ' because each lookup matches by name.
                _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
                _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
                _CreatedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy_Name")
                _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
                _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
                _LastEditedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy_Name")
                _Summary = GartaNiaDB.SQLDataReader.GetOrdinal("Summary")
                _Published = GartaNiaDB.SQLDataReader.GetOrdinal("Published")
                _PublishedBy = GartaNiaDB.SQLDataReader.GetOrdinal("PublishedBy")
                _PublishedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("PublishedBy_Name")
                ' Status is the last lookup that backs a property in this class. The lookups that
                ' follow are resolved the same way and must also find their columns.
                _Status = GartaNiaDB.SQLDataReader.GetOrdinal("Status")
                ' These four ordinals are resolved here, so the procedure must return
                ' IdentityType, IdentityValue, IdentityContactId and Locked. Dropping any of them
                ' makes GetOrdinal throw, whether or not a property reads it.
                _IdentityType = GartaNiaDB.SQLDataReader.GetOrdinal("IdentityType")
                _IdentityValue = GartaNiaDB.SQLDataReader.GetOrdinal("IdentityValue")
                _IdentityContactId = GartaNiaDB.SQLDataReader.GetOrdinal("IdentityContactId")
                _Locked = GartaNiaDB.SQLDataReader.GetOrdinal("Locked")
            End Sub

            ''' <summary>
            ''' Ordinal fields set by GetOrdinal above. A field added without a matching lookup
            ''' stays 0 and reads DocumentId.
            ''' </summary>
            Private _DocumentId As Integer
            ''' <summary>
            ''' The declaration order differs from the lookup order, for example _CustomData comes
            ''' before _DocumentTypeId here but is looked up after LinkType. Matching is by field
            ''' name, so this does no harm.
            ''' </summary>
            Private _RefNodeId As Integer
            Private _NodeType As Integer
            Private _FileId As Integer
            Private _Title As Integer
            Private _Number As Integer
            Private _Deleted As Integer
            Private _Extension As Integer
            Private _CustomData As Integer
            Private _DocumentTypeId As Integer
            Private _Type As Integer
            Private _TemplateId As Integer
            Private _Link As Integer
            Private _LinkType As Integer
            Private _Description As Integer
            Private _Created As Integer
            Private _CreatedBy As Integer
            Private _CreatedBy_Name As Integer
            Private _LastEdited As Integer
            Private _LastEditedBy As Integer
            Private _LastEditedBy_Name As Integer
            Private _Summary As Integer
            Private _Published As Integer
            Private _PublishedBy As Integer
            Private _PublishedBy_Name As Integer
            Private _Status As Integer
            ''' <summary>
            ''' These four fields are declared last, matching the four final lookups in GetOrdinal.
            ''' Each holds a zero-based column position like the rest.
            ''' </summary>
            Private _IdentityType As Integer
            Private _IdentityValue As Integer
            Private _IdentityContactId As Integer
            Private _Locked As Integer
        End Class

    End Class

End Namespace
