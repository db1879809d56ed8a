' Maps the rows of several document queries onto typed, read-only accessors over a SqlDataReader,
' with one nested wrapper class for each result shape inside the database Document provider. Each
' wrapper derives from Provider.StoredProcedureWrapperBase and follows the same two steps: its
' GetOrdinal override looks up every expected column name once and stores the ordinal in an
' Integer field, and each property then reads the current row at that cached ordinal through a
' base helper (GetInteger, GetString, GetBoolean, GetDateTime). The reader is the only shared
' state, and its current row decides what every property returns. Properties are therefore read
' only while the reader is positioned on a row. The wrappers differ only in which columns they
' expect and how a few of those columns are typed, so each one must match the column names its
' query returns.
Imports GartaNia.Fundamentals.Data

Imports StringHelperFunctions.StringManipulation.StringTruncation
Imports GartaNia.Fundamentals.Model.Classes.DocumentFilterClasses
Imports Microsoft.Data.SqlClient
Imports GartaNia.Fundamentals.Model.ModelEnums

Namespace Model.Providers.Database
    Partial Public Class Document : Inherits GartaNia.Fundamentals.Model.Providers.Document

#Region " Wrappers "

        Partial Private Class DocumentLoadRelatedTemplatesByFileTypeId_Wrapper : Inherits Provider.StoredProcedureWrapperBase

            ''' <summary>
            ''' Looks up each column name of the related-templates result once, so the getters below
            ''' index the row by position instead of searching by name on every read.
            ''' SqlDataReader.GetOrdinal throws IndexOutOfRangeException when a name is absent, so
            ''' the query must return all 29 of these columns. Extra columns or a different column
            ''' order do not matter, because every lookup is by name.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()

                ' Ordinal fields are Integers that default to 0, so until this method has run
                ' every getter in this wrapper would read column 0 of the row.
                _DocumentId = SQLDataReader.GetOrdinal("DocumentId")
                _RefNodeId = SQLDataReader.GetOrdinal("RefNodeId")
                _NodeType = SQLDataReader.GetOrdinal("NodeType")
                _FileId = SQLDataReader.GetOrdinal("FileId")
                _Title = SQLDataReader.GetOrdinal("Title")
                ' GUID is the only column among these whose ordinal is later read through the raw
                ' Item indexer rather than a typed base helper.
                _GUID = SQLDataReader.GetOrdinal("GUID")
                _CheckOutPath = SQLDataReader.GetOrdinal("CheckOutPath")
                _CheckOutTo = SQLDataReader.GetOrdinal("CheckOutTo")
                _DocumentStoreId = SQLDataReader.GetOrdinal("DocumentStoreId")
                _Deleted = SQLDataReader.GetOrdinal("Deleted")
                _Name = SQLDataReader.GetOrdinal("Name")
                _Extension = SQLDataReader.GetOrdinal("Extension")
                _DocumentTypeId = SQLDataReader.GetOrdinal("DocumentTypeId")
                _Created = SQLDataReader.GetOrdinal("Created")
                _CreatedBy = SQLDataReader.GetOrdinal("CreatedBy")
                _CreatedBy_Name = SQLDataReader.GetOrdinal("CreatedBy_Name")
                _LastEdited = SQLDataReader.GetOrdinal("LastEdited")
                _LastEditedBy = SQLDataReader.GetOrdinal("LastEditedBy")
                _LastEditedBy_Name = SQLDataReader.GetOrdinal("LastEditedBy_Name")
                _Type = SQLDataReader.GetOrdinal("Type")
                _TemplateId = SQLDataReader.GetOrdinal("TemplateId")
                _Summary = SQLDataReader.GetOrdinal("Summary")
                _CustomData = SQLDataReader.GetOrdinal("CustomData")
                _Number = SQLDataReader.GetOrdinal("Number")
                _Published = SQLDataReader.GetOrdinal("Published")
                _PublishedBy = SQLDataReader.GetOrdinal("PublishedBy")
                _PublishedBy_Name = SQLDataReader.GetOrdinal("PublishedBy_Name")
                _DefaultNameFormat = SQLDataReader.GetOrdinal("DefaultNameFormat")
                _DisableMerge = SQLDataReader.GetOrdinal("DisableMerge")



            End Sub

            ''' <summary>
            ''' Document key of the current row. Like every getter here, it reads whichever row the
            ''' reader is on when called, so the value changes after each Read.
            ''' </summary>
            Public ReadOnly Property DocumentId() As Integer
                Get
                    Return GetInteger(_DocumentId)
                End Get
            End Property

            ''' <summary>
            ''' RefNodeId and NodeType come back as plain integers, and this wrapper gives no
            ''' meaning to any particular number.
            ''' </summary>
            Public ReadOnly Property RefNodeId() As Integer
                Get
                    Return GetInteger(_RefNodeId)
                End Get
            End Property

            Public ReadOnly Property NodeType() As Integer
                Get
                    Return GetInteger(_NodeType)
                End Get
            End Property

            ''' <summary>
            ''' FileId is a separate integer column from DocumentId, and both are returned exactly
            ''' as the base GetInteger converts them.
            ''' </summary>
            Public ReadOnly Property FileId() As Integer
                Get
                    Return GetInteger(_FileId)
                End Get
            End Property

            ''' <summary>
            ''' Text columns go through GetString, so what an empty or null column yields is decided
            ''' by that base helper, not here.
            ''' </summary>
            Public ReadOnly Property Title() As String
                Get
                    Return GetString(_Title)
                End Get
            End Property

            ''' <summary>
            ''' Reads the raw column value through Item and formats it with ToString, so any column
            ''' type becomes text. If the column holds a uniqueidentifier, the result is the
            ''' System.Guid string form. A database null arrives as DBNull, whose ToString is an
            ''' empty string rather than Nothing.
            ''' </summary>
            Public ReadOnly Property GUID() As String
                Get
                    Return SQLDataReader.Item(_GUID).ToString()
                End Get
            End Property

            Public ReadOnly Property CheckOutPath() As String
                Get
                    Return GetString(_CheckOutPath)
                End Get
            End Property

            ''' <summary>
            ''' Integer companion of the CheckOutPath text above. The two are read from separate
            ''' columns, so neither getter checks that the other is set.
            ''' </summary>
            Public ReadOnly Property CheckOutTo() As Integer
                Get
                    Return GetInteger(_CheckOutTo)
                End Get
            End Property

            Public ReadOnly Property DocumentStoreId() As Integer
                Get
                    Return GetInteger(_DocumentStoreId)
                End Get
            End Property

            ''' <summary>
            ''' Read as a Boolean here, while the title wrapper below reads a column of the same
            ''' name as an Integer, so the two wrappers give callers different types for Deleted.
            ''' </summary>
            Public ReadOnly Property Deleted() As Boolean
                Get
                    Return GetBoolean(_Deleted)
                End Get
            End Property

            Public ReadOnly Property Name() As String
                Get
                    Return GetString(_Name)
                End Get
            End Property

            Public ReadOnly Property Extension() As String
                Get
                    Return GetString(_Extension)
                End Get
            End Property

            Public ReadOnly Property DocumentTypeId() As Integer
                Get
                    Return GetInteger(_DocumentTypeId)
                End Get
            End Property

            ''' <summary>
            ''' Created, LastEdited and Published each have their own ordinal and come back as
            ''' DateTime through GetDateTime.
            ''' </summary>
            Public ReadOnly Property Created() As DateTime
                Get
                    Return GetDateTime(_Created)
                End Get
            End Property

            Public ReadOnly Property CreatedBy() As Integer
                Get
                    Return GetInteger(_CreatedBy)
                End Get
            End Property

            ''' <summary>
            ''' The _Name columns carry display text next to the integer user ids CreatedBy,
            ''' LastEditedBy and PublishedBy. Each is its own column, so an id and its name are read
            ''' independently and never cross-checked here.
            ''' </summary>
            Public ReadOnly Property CreatedBy_Name() As String
                Get
                    Return GetString(_CreatedBy_Name)
                End Get
            End Property

            Public ReadOnly Property LastEdited() As DateTime
                Get
                    Return GetDateTime(_LastEdited)
                End Get
            End Property

            Public ReadOnly Property LastEditedBy() As Integer
                Get
                    Return GetInteger(_LastEditedBy)
                End Get
            End Property

            Public ReadOnly Property LastEditedBy_Name() As String
                Get
                    Return GetString(_LastEditedBy_Name)
                End Get
            End Property

            ''' <summary>
            ''' Type, DocumentTypeId and TemplateId are three distinct integer columns, each passed
            ''' through unchanged.
            ''' </summary>
            Public ReadOnly Property Type() As Integer
                Get
                    Return GetInteger(_Type)
                End Get
            End Property

            Public ReadOnly Property TemplateId() As Integer
                Get
                    Return GetInteger(_TemplateId)
                End Get
            End Property

            Public ReadOnly Property Summary() As String
                Get
                    Return GetString(_Summary)
                End Get
            End Property

            ''' <summary>
            ''' Returned as raw text. Any structure inside it is left to callers to interpret.
            ''' </summary>
            Public ReadOnly Property CustomData() As String
                Get
                    Return GetString(_CustomData)
                End Get
            End Property

            Public ReadOnly Property Number() As String
                Get
                    Return GetString(_Number)
                End Get
            End Property

            ''' <summary>
            ''' Published is read with the same GetDateTime conversion as Created and LastEdited.
            ''' </summary>
            Public ReadOnly Property Published() As DateTime
                Get
                    Return GetDateTime(_Published)
                End Get
            End Property

            Public ReadOnly Property PublishedBy() As Integer
                Get
                    Return GetInteger(_PublishedBy)
                End Get
            End Property

            Public ReadOnly Property PublishedBy_Name() As String
                Get
                    Return GetString(_PublishedBy_Name)
                End Get
            End Property

            ''' <summary>
            ''' Returned as stored text. Nothing in this wrapper applies the format it holds.
            ''' </summary>
            Public ReadOnly Property DefaultNameFormat() As String
                Get
                    Return GetString(_DefaultNameFormat)
                End Get
            End Property

            ''' <summary>
            ''' Last of the 29 looked-up columns. Adding a column takes a field, a GetOrdinal line
            ''' and a getter together, or the new getter reads ordinal 0.
            ''' </summary>
            Public ReadOnly Property DisableMerge() As Boolean
                Get
                    Return GetBoolean(_DisableMerge)
                End Get
            End Property

        End Class


        ''' <summary>
        ''' Reads the report-templates result using the same 29 columns and the same property types
        ''' as the related-templates wrapper. As a separate type, it needs its own field, ordinal
        ''' lookup and property for any column added to its query.
        ''' </summary>
        Private Class DocumentLoadReportTemplatesByFileTypeId_Wrapper : Inherits Provider.StoredProcedureWrapperBase

            ''' <summary>
            ''' Each field holds a column position, not a column value, and all of them stay 0 until
            ''' GetOrdinal assigns them.
            ''' </summary>
            Private _DocumentId As Integer
            Private _RefNodeId As Integer
            Private _NodeType As Integer
            Private _FileId As Integer
            Private _Title As Integer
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

            ''' <summary>
            ''' Passes the reader to the base class. GetOrdinal and the getters reach it through the
            ''' base member SQLDataReader, so the wrapper keeps no row values of its own.
            ''' </summary>
            Public Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' Same 29 name lookups as the related-templates wrapper. A column missing from the
            ''' report query makes GetOrdinal throw IndexOutOfRangeException here, before any
            ''' property is read.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()

                _DocumentId = SQLDataReader.GetOrdinal("DocumentId")
                _RefNodeId = SQLDataReader.GetOrdinal("RefNodeId")
                _NodeType = SQLDataReader.GetOrdinal("NodeType")
                _FileId = SQLDataReader.GetOrdinal("FileId")
                _Title = SQLDataReader.GetOrdinal("Title")
                _GUID = SQLDataReader.GetOrdinal("GUID")
                _CheckOutPath = SQLDataReader.GetOrdinal("CheckOutPath")
                _CheckOutTo = SQLDataReader.GetOrdinal("CheckOutTo")
                _DocumentStoreId = SQLDataReader.GetOrdinal("DocumentStoreId")
                _Deleted = SQLDataReader.GetOrdinal("Deleted")
                _Name = SQLDataReader.GetOrdinal("Name")
                _Extension = SQLDataReader.GetOrdinal("Extension")
                _DocumentTypeId = SQLDataReader.GetOrdinal("DocumentTypeId")
                _Created = SQLDataReader.GetOrdinal("Created")
                _CreatedBy = SQLDataReader.GetOrdinal("CreatedBy")
                _CreatedBy_Name = SQLDataReader.GetOrdinal("CreatedBy_Name")
                _LastEdited = SQLDataReader.GetOrdinal("LastEdited")
                _LastEditedBy = SQLDataReader.GetOrdinal("LastEditedBy")
                _LastEditedBy_Name = SQLDataReader.GetOrdinal("LastEditedBy_Name")
                _Type = SQLDataReader.GetOrdinal("Type")
                _TemplateId = SQLDataReader.GetOrdinal("TemplateId")
                _Summary = SQLDataReader.GetOrdinal("Summary")
                _CustomData = SQLDataReader.GetOrdinal("CustomData")
                _Number = SQLDataReader.GetOrdinal("Number")
                _Published = SQLDataReader.GetOrdinal("Published")
                _PublishedBy = SQLDataReader.GetOrdinal("PublishedBy")
                _PublishedBy_Name = SQLDataReader.GetOrdinal("PublishedBy_Name")
                _DefaultNameFormat = SQLDataReader.GetOrdinal("DefaultNameFormat")
                _DisableMerge = SQLDataReader.GetOrdinal("DisableMerge")

            End Sub

            ''' <summary>
            ''' Document key of whichever row the shared reader currently holds.
            ''' </summary>
            Public ReadOnly Property DocumentId() As Integer
                Get
                    Return GetInteger(_DocumentId)
                End Get
            End Property

            Public ReadOnly Property RefNodeId() As Integer
                Get
                    Return GetInteger(_RefNodeId)
                End Get
            End Property

            Public ReadOnly Property NodeType() As Integer
                Get
                    Return GetInteger(_NodeType)
                End Get
            End Property

            Public ReadOnly Property FileId() As Integer
                Get
                    Return GetInteger(_FileId)
                End Get
            End Property

            Public ReadOnly Property Title() As String
                Get
                    Return GetString(_Title)
                End Get
            End Property

            ''' <summary>
            ''' Same Item-and-ToString read as the related-templates wrapper, so a null column gives
            ''' an empty string.
            ''' </summary>
            Public ReadOnly Property GUID() As String
                Get
                    Return SQLDataReader.Item(_GUID).ToString()
                End Get
            End Property

            Public ReadOnly Property CheckOutPath() As String
                Get
                    Return GetString(_CheckOutPath)
                End Get
            End Property

            Public ReadOnly Property CheckOutTo() As Integer
                Get
                    Return GetInteger(_CheckOutTo)
                End Get
            End Property

            Public ReadOnly Property DocumentStoreId() As Integer
                Get
                    Return GetInteger(_DocumentStoreId)
                End Get
            End Property

            ''' <summary>
            ''' Boolean here, matching the related-templates wrapper but not the title wrapper.
            ''' </summary>
            Public ReadOnly Property Deleted() As Boolean
                Get
                    Return GetBoolean(_Deleted)
                End Get
            End Property

            Public ReadOnly Property Name() As String
                Get
                    Return GetString(_Name)
                End Get
            End Property

            Public ReadOnly Property Extension() As String
                Get
                    Return GetString(_Extension)
                End Get
            End Property

            Public ReadOnly Property DocumentTypeId() As Integer
                Get
                    Return GetInteger(_DocumentTypeId)
                End Get
            End Property

            ''' <summary>
            ''' Converted by GetDateTime at the ordinal cached for Created.
            ''' </summary>
            Public ReadOnly Property Created() As DateTime
                Get
                    Return GetDateTime(_Created)
                End Get
            End Property

            Public ReadOnly Property CreatedBy() As Integer
                Get
                    Return GetInteger(_CreatedBy)
                End Get
            End Property

            Public ReadOnly Property CreatedBy_Name() As String
                Get
                    Return GetString(_CreatedBy_Name)
                End Get
            End Property

            Public ReadOnly Property LastEdited() As DateTime
                Get
                    Return GetDateTime(_LastEdited)
                End Get
            End Property

            Public ReadOnly Property LastEditedBy() As Integer
                Get
                    Return GetInteger(_LastEditedBy)
                End Get
            End Property

            Public ReadOnly Property LastEditedBy_Name() As String
                Get
                    Return GetString(_LastEditedBy_Name)
                End Get
            End Property

            Public ReadOnly Property Type() As Integer
                Get
                    Return GetInteger(_Type)
                End Get
            End Property

            Public ReadOnly Property TemplateId() As Integer
                Get
                    Return GetInteger(_TemplateId)
                End Get
            End Property

            Public ReadOnly Property Summary() As String
                Get
                    Return GetString(_Summary)
                End Get
            End Property

            Public ReadOnly Property CustomData() As String
                Get
                    Return GetString(_CustomData)
                End Get
            End Property

            Public ReadOnly Property Number() As String
                Get
                    Return GetString(_Number)
                End Get
            End Property

            Public ReadOnly Property Published() As DateTime
                Get
                    Return GetDateTime(_Published)
                End Get
            End Property

            Public ReadOnly Property PublishedBy() As Integer
                Get
                    Return GetInteger(_PublishedBy)
                End Get
            End Property

            Public ReadOnly Property PublishedBy_Name() As String
                Get
                    Return GetString(_PublishedBy_Name)
                End Get
            End Property

            Public ReadOnly Property DefaultNameFormat() As String
                Get
                    Return GetString(_DefaultNameFormat)
                End Get
            End Property

            ''' <summary>
            ''' DisableMerge appears only in the two template wrappers, and none of the other shapes
            ''' in this file looks it up.
            ''' </summary>
            Public ReadOnly Property DisableMerge() As Boolean
                Get
                    Return GetBoolean(_DisableMerge)
                End Get
            End Property

        End Class


        ''' <summary>
        ''' Wraps the load-by-title result, a wider shape of 35 columns. It has the template columns
        ''' without DisableMerge, plus Description, PathToPreview, PathToThumbnail, FullOffline,
        ''' IsOffline, PermissionRootRecordId and PermissionRootTableId, giving 29 − 1 + 7 = 35.
        ''' </summary>
        Private Class DocumentLoadByTitle : Inherits Provider.StoredProcedureWrapperBase

            '---------------------------------------------------------------------------------------
            ' Methods
            '---------------------------------------------------------------------------------------

            Public Sub New(ByVal dataReader As SqlDataReader)
                ' Passes the reader to the base, the only state this wrapper reads from.
                MyBase.New(dataReader)
            End Sub


            '---------------------------------------------------------------------------------------
            ' Fields
            '---------------------------------------------------------------------------------------

            Private _DocumentId As Integer
            ''' <summary>
            ''' CustomData is declared before Created here, unlike in the template wrappers. Field
            ''' order has no effect, because each ordinal is found by name.
            ''' </summary>
            Private _RefNodeId As Integer
            Private _NodeType As Integer
            Private _FileId As Integer
            Private _Title As Integer
            Private _GUID As Integer
            Private _CheckOutPath As Integer
            Private _CheckOutTo As Integer
            Private _DocumentStoreId As Integer
            Private _Deleted As Integer
            Private _Name As Integer
            Private _Extension As Integer
            Private _DocumentTypeId As Integer
            Private _CustomData As Integer
            Private _Created As Integer
            Private _CreatedBy As Integer
            Private _CreatedBy_Name As Integer
            Private _LastEdited As Integer
            Private _LastEditedBy As Integer
            Private _LastEditedBy_Name As Integer
            Private _Type As Integer
            Private _TemplateId As Integer
            Private _Summary As Integer
            Private _Number As Integer
            Private _Published As Integer
            Private _PublishedBy As Integer
            Private _PublishedBy_Name As Integer
            ''' <summary>
            ''' Description through PermissionRootTableId are the seven ordinals this shape adds
            ''' over the template wrappers.
            ''' </summary>
            Private _Description As Integer
            Private _PathToPreview As Integer
            Private _PathToThumbnail As Integer
            Private _FullOffline As Integer
            Private _IsOffline As Integer
            Private _PermissionRootRecordId As Integer
            Private _PermissionRootTableId As Integer
            Private _DefaultNameFormat As Integer

            '---------------------------------------------------------------------------------------
            ' Methods
            '---------------------------------------------------------------------------------------

            Protected Overrides Sub GetOrdinal()


                ' Looks up all 35 names, so any query feeding this wrapper must return every one
                ' of them. Otherwise GetOrdinal throws on the first missing name, and the fields
                ' after it stay 0.
                _DocumentId = SQLDataReader.GetOrdinal("DocumentId")
                _RefNodeId = SQLDataReader.GetOrdinal("RefNodeId")
                _NodeType = SQLDataReader.GetOrdinal("NodeType")
                _FileId = SQLDataReader.GetOrdinal("FileId")
                _Title = SQLDataReader.GetOrdinal("Title")
                _GUID = SQLDataReader.GetOrdinal("GUID")
                _CheckOutPath = SQLDataReader.GetOrdinal("CheckOutPath")
                _CheckOutTo = SQLDataReader.GetOrdinal("CheckOutTo")
                _DocumentStoreId = SQLDataReader.GetOrdinal("DocumentStoreId")
                _Deleted = SQLDataReader.GetOrdinal("Deleted")
                _Name = SQLDataReader.GetOrdinal("Name")
                _Extension = SQLDataReader.GetOrdinal("Extension")
                _DocumentTypeId = SQLDataReader.GetOrdinal("DocumentTypeId")
                _CustomData = SQLDataReader.GetOrdinal("CustomData")
                _Created = SQLDataReader.GetOrdinal("Created")
                _CreatedBy = SQLDataReader.GetOrdinal("CreatedBy")
                _CreatedBy_Name = SQLDataReader.GetOrdinal("CreatedBy_Name")
                _LastEdited = SQLDataReader.GetOrdinal("LastEdited")
                _LastEditedBy = SQLDataReader.GetOrdinal("LastEditedBy")
                _LastEditedBy_Name = SQLDataReader.GetOrdinal("LastEditedBy_Name")
                _Type = SQLDataReader.GetOrdinal("Type")
                _TemplateId = SQLDataReader.GetOrdinal("TemplateId")
                _Summary = SQLDataReader.GetOrdinal("Summary")
                _Number = SQLDataReader.GetOrdinal("Number")
                _Published = SQLDataReader.GetOrdinal("Published")
                _PublishedBy = SQLDataReader.GetOrdinal("PublishedBy")
                _PublishedBy_Name = SQLDataReader.GetOrdinal("PublishedBy_Name")
                ' From here the lookups fetch the columns found only in this result shape.
                _Description = SQLDataReader.GetOrdinal("Description")
                _PathToPreview = SQLDataReader.GetOrdinal("PathToPreview")
                _PathToThumbnail = SQLDataReader.GetOrdinal("PathToThumbnail")
                _FullOffline = SQLDataReader.GetOrdinal("FullOffline")
                _IsOffline = SQLDataReader.GetOrdinal("IsOffline")
                _PermissionRootRecordId = SQLDataReader.GetOrdinal("PermissionRootRecordId")
                _PermissionRootTableId = SQLDataReader.GetOrdinal("PermissionRootTableId")
                _DefaultNameFormat = SQLDataReader.GetOrdinal("DefaultNameFormat")



            End Sub

            Public ReadOnly Property DocumentId() As Integer
                Get
                    Return GetInteger(_DocumentId)
                End Get
            End Property

            Public ReadOnly Property RefNodeId() As Integer
                Get
                    Return GetInteger(_RefNodeId)
                End Get
            End Property

            Public ReadOnly Property NodeType() As Integer
                Get
                    Return GetInteger(_NodeType)
                End Get
            End Property

            Public ReadOnly Property FileId() As Integer
                Get
                    Return GetInteger(_FileId)
                End Get
            End Property

            Public ReadOnly Property Title() As String
                Get
                    Return GetString(_Title)
                End Get
            End Property

            ''' <summary>
            ''' Text form of the raw GUID value, with an empty string for a database null, as in the
            ''' template wrappers.
            ''' </summary>
            Public ReadOnly Property GUID() As String
                Get
                    Return SQLDataReader.Item(_GUID).ToString()
                End Get
            End Property

            Public ReadOnly Property CheckOutPath() As String
                Get
                    Return GetString(_CheckOutPath)
                End Get
            End Property

            Public ReadOnly Property CheckOutTo() As Integer
                Get
                    Return GetInteger(_CheckOutTo)
                End Get
            End Property

            Public ReadOnly Property DocumentStoreId() As Integer
                Get
                    Return GetInteger(_DocumentStoreId)
                End Get
            End Property

            ''' <summary>
            ''' Exposed as Integer through GetInteger, whereas the other wrappers that read Deleted
            ''' return a Boolean. Callers of this wrapper therefore compare a number rather than
            ''' test a flag.
            ''' </summary>
            Public ReadOnly Property Deleted() As Integer
                Get
                    Return GetInteger(_Deleted)
                End Get
            End Property

            Public ReadOnly Property Name() As String
                Get
                    Return GetString(_Name)
                End Get
            End Property

            Public ReadOnly Property Extension() As String
                Get
                    Return GetString(_Extension)
                End Get
            End Property

            Public ReadOnly Property DocumentTypeId() As Integer
                Get
                    Return GetInteger(_DocumentTypeId)
                End Get
            End Property

            ''' <summary>
            ''' Declared between DocumentTypeId and Created here, but each getter only uses its own
            ''' ordinal, so the placement has no effect.
            ''' </summary>
            Public ReadOnly Property CustomData() As String
                Get
                    Return GetString(_CustomData)
                End Get
            End Property

            Public ReadOnly Property Created() As DateTime
                Get
                    Return GetDateTime(_Created)
                End Get
            End Property

            Public ReadOnly Property CreatedBy() As Integer
                Get
                    Return GetInteger(_CreatedBy)
                End Get
            End Property

            Public ReadOnly Property CreatedBy_Name() As String
                Get
                    Return GetString(_CreatedBy_Name)
                End Get
            End Property

            Public ReadOnly Property LastEdited() As DateTime
                Get
                    Return GetDateTime(_LastEdited)
                End Get
            End Property

            Public ReadOnly Property LastEditedBy() As Integer
                Get
                    Return GetInteger(_LastEditedBy)
                End Get
            End Property

            Public ReadOnly Property LastEditedBy_Name() As String
                Get
                    Return GetString(_LastEditedBy_Name)
                End Get
            End Property

            Public ReadOnly Property Type() As Integer
                Get
                    Return GetInteger(_Type)
                End Get
            End Property

            Public ReadOnly Property TemplateId() As Integer
                Get
                    Return GetInteger(_TemplateId)
                End Get
            End Property

            Public ReadOnly Property Summary() As String
                Get
                    Return GetString(_Summary)
                End Get
            End Property

            Public ReadOnly Property Number() As String
                Get
                    Return GetString(_Number)
                End Get
            End Property

            Public ReadOnly Property Published() As DateTime
                Get
                    Return GetDateTime(_Published)
                End Get
            End Property

            Public ReadOnly Property PublishedBy() As Integer
                Get
                    Return GetInteger(_PublishedBy)
                End Get
            End Property

            Public ReadOnly Property PublishedBy_Name() As String
                Get
                    Return GetString(_PublishedBy_Name)
                End Get
            End Property

            ''' <summary>
            ''' Free text, available only in this result shape.
            ''' </summary>
            Public ReadOnly Property Description() As String
                Get
                    Return GetString(_Description)
                End Get
            End Property

            ''' <summary>
            ''' PathToPreview and PathToThumbnail are returned as stored text, and nothing here
            ''' checks that they point to an existing file.
            ''' </summary>
            Public ReadOnly Property PathToPreview() As String
                Get
                    Return GetString(_PathToPreview)
                End Get
            End Property

            Public ReadOnly Property PathToThumbnail() As String
                Get
                    Return GetString(_PathToThumbnail)
                End Get
            End Property

            ''' <summary>
            ''' FullOffline is read as an Integer, while IsOffline below is read as a Boolean, so
            ''' the two offline columns reach callers with different types.
            ''' </summary>
            Public ReadOnly Property FullOffline() As Integer
                Get
                    Return GetInteger(_FullOffline)
                End Get
            End Property

            ''' <summary>
            ''' Converted by GetBoolean at the cached IsOffline ordinal.
            ''' </summary>
            Public ReadOnly Property IsOffline() As Boolean
                Get
                    Return GetBoolean(_IsOffline)
                End Get
            End Property

            ''' <summary>
            ''' The permission root comes as two columns, a record id here and a table id below.
            ''' They are read independently and returned separately for callers to combine.
            ''' </summary>
            Public ReadOnly Property PermissionRootRecordId() As Integer
                Get
                    Return GetInteger(_PermissionRootRecordId)
                End Get
            End Property

            Public ReadOnly Property PermissionRootTableId() As Integer
                Get
                    Return GetInteger(_PermissionRootTableId)
                End Get
            End Property

            ''' <summary>
            ''' Last of the 35 columns. This shape exposes no DisableMerge property.
            ''' </summary>
            Public ReadOnly Property DefaultNameFormat() As String
                Get
                    Return GetString(_DefaultNameFormat)
                End Get
            End Property

        End Class


        ''' <summary>
        ''' Wraps a lighter listing shape of 17 columns. It has identifiers, title, number, store,
        ''' deleted flag, name, extension and type columns, plus link and mailing-list columns, and
        ''' no audit users or dates.
        ''' </summary>
        Private Class LoadDocumentsByParentIdAndType : Inherits Provider.StoredProcedureWrapperBase

            '---------------------------------------------------------------------------------------
            ' Methods
            '---------------------------------------------------------------------------------------

            Public Sub New(ByVal dataReader As SqlDataReader)
                ' Passes the reader to the base, which the getters read through SQLDataReader.
                MyBase.New(dataReader)
            End Sub


            '---------------------------------------------------------------------------------------
            ' Fields
            '---------------------------------------------------------------------------------------

            Private _DocumentId As Integer
            Private _RefNodeId As Integer
            Private _NodeType As Integer
            Private _FileId As Integer
            Private _Title As Integer
            ''' <summary>
            ''' Number comes straight after Title in this shape, but the ordinal is still found by
            ''' name, not by declaration order.
            ''' </summary>
            Private _Number As Integer
            Private _DocumentStoreId As Integer
            Private _Deleted As Integer
            Private _Name As Integer
            Private _Extension As Integer
            Private _DocumentTypeId As Integer
            Private _Type As Integer
            Private _TemplateId As Integer
            ''' <summary>
            ''' The last four ordinals belong to the link and mailing-list columns that only this
            ''' shape carries.
            ''' </summary>
            Private _Link As Integer
            Private _LinkType As Integer
            Private _MailListId As Integer
            Private _LetterMailingListId As Integer

            '---------------------------------------------------------------------------------------
            ' Methods
            '---------------------------------------------------------------------------------------

            Protected Overrides Sub GetOrdinal()

                ' Looks up all 17 names. A query without Link, LinkType, MailListId or
                ' LetterMailingListId makes this method throw, even though the document columns
                ' are present.
                _DocumentId = SQLDataReader.GetOrdinal("DocumentId")
                _RefNodeId = SQLDataReader.GetOrdinal("RefNodeId")
                _NodeType = SQLDataReader.GetOrdinal("NodeType")
                _FileId = SQLDataReader.GetOrdinal("FileId")
                _Title = SQLDataReader.GetOrdinal("Title")
                _Number = SQLDataReader.GetOrdinal("Number")
                _DocumentStoreId = SQLDataReader.GetOrdinal("DocumentStoreId")
                _Deleted = SQLDataReader.GetOrdinal("Deleted")
                _Name = SQLDataReader.GetOrdinal("Name")
                _Extension = SQLDataReader.GetOrdinal("Extension")
                _DocumentTypeId = SQLDataReader.GetOrdinal("DocumentTypeId")
                _Type = SQLDataReader.GetOrdinal("Type")
                _TemplateId = SQLDataReader.GetOrdinal("TemplateId")
                _Link = SQLDataReader.GetOrdinal("Link")
                _LinkType = SQLDataReader.GetOrdinal("LinkType")
                _MailListId = SQLDataReader.GetOrdinal("MailListId")
                _LetterMailingListId = SQLDataReader.GetOrdinal("LetterMailingListId")

            End Sub

            Public ReadOnly Property DocumentId() As Integer
                Get
                    Return GetInteger(_DocumentId)
                End Get
            End Property

            Public ReadOnly Property RefNodeId() As Integer
                Get
                    Return GetInteger(_RefNodeId)
                End Get
            End Property

            Public ReadOnly Property NodeType() As Integer
                Get
                    Return GetInteger(_NodeType)
                End Get
            End Property

            Public ReadOnly Property FileId() As Integer
                Get
                    Return GetInteger(_FileId)
                End Get
            End Property

            Public ReadOnly Property Title() As String
                Get
                    Return GetString(_Title)
                End Get
            End Property

            Public ReadOnly Property Number() As String
                Get
                    Return GetString(_Number)
                End Get
            End Property

            Public ReadOnly Property DocumentStoreId() As Integer
                Get
                    Return GetInteger(_DocumentStoreId)
                End Get
            End Property

            ''' <summary>
            ''' Boolean here, like the template wrappers.
            ''' </summary>
            Public ReadOnly Property Deleted() As Boolean
                Get
                    Return GetBoolean(_Deleted)
                End Get
            End Property

            Public ReadOnly Property Name() As String
                Get
                    Return GetString(_Name)
                End Get
            End Property

            Public ReadOnly Property Extension() As String
                Get
                    Return GetString(_Extension)
                End Get
            End Property

            Public ReadOnly Property DocumentTypeId() As Integer
                Get
                    Return GetInteger(_DocumentTypeId)
                End Get
            End Property

            Public ReadOnly Property Type() As Integer
                Get
                    Return GetInteger(_Type)
                End Get
            End Property

            Public ReadOnly Property TemplateId() As Integer
                Get
                    Return GetInteger(_TemplateId)
                End Get
            End Property

            ''' <summary>
            ''' Link text is returned as stored, and its interpretation is left to callers together
            ''' with LinkType.
            ''' </summary>
            Public ReadOnly Property Link() As String
                Get
                    Return GetString(_Link)
                End Get
            End Property

            ''' <summary>
            ''' Integer kind of the link, read from its own column and unrelated to the document
            ''' Type column.
            ''' </summary>
            Public ReadOnly Property LinkType() As Integer
                Get
                    Return GetInteger(_LinkType)
                End Get
            End Property

            ''' <summary>
            ''' MailListId and LetterMailingListId are separate integer columns, each passed through
            ''' unchanged.
            ''' </summary>
            Public ReadOnly Property MailListId() As Integer
                Get
                    Return GetInteger(_MailListId)
                End Get
            End Property

            ''' <summary>
            ''' Last of the 17 columns in this shape.
            ''' </summary>
            Public ReadOnly Property LetterMailingListId() As Integer
                Get
                    Return GetInteger(_LetterMailingListId)
                End Get
            End Property

        End Class


        ''' <summary>
        ''' Wraps the native-document listing, a 14-column shape. It keeps identifiers, title,
        ''' number, name and the audit dates and users, and adds ActiveVersionWebCommentText. It has
        ''' no store, deleted, extension or type columns.
        ''' </summary>
        Private Class LoadNativeDocumentsByParentIdAndType : Inherits Provider.StoredProcedureWrapperBase

            '---------------------------------------------------------------------------------------
            ' Methods
            '---------------------------------------------------------------------------------------

            Public Sub New(ByVal dataReader As SqlDataReader)
                ' Passes the reader to the base, so every getter reads the row the reader is on.
                MyBase.New(dataReader)
            End Sub


            '---------------------------------------------------------------------------------------
            ' Fields
            '---------------------------------------------------------------------------------------

            Private _DocumentId As Integer
            Private _RefNodeId As Integer
            Private _NodeType As Integer
            Private _FileId As Integer
            Private _Title As Integer
            Private _Number As Integer
            Private _Name As Integer
            Private _Created As Integer
            Private _CreatedBy As Integer
            Private _CreatedBy_Name As Integer
            Private _LastEdited As Integer
            Private _LastEditedBy As Integer
            Private _LastEditedBy_Name As Integer
            ''' <summary>
            ''' Ordinal of the one column specific to this shape.
            ''' </summary>
            Private _ActiveVersionWebCommentText As Integer

            '---------------------------------------------------------------------------------------
            ' Methods
            '---------------------------------------------------------------------------------------

            Protected Overrides Sub GetOrdinal()

                ' Looks up all 14 names, so a query missing ActiveVersionWebCommentText fails here
                ' even if every audit column is returned.
                _DocumentId = SQLDataReader.GetOrdinal("DocumentId")
                _RefNodeId = SQLDataReader.GetOrdinal("RefNodeId")
                _NodeType = SQLDataReader.GetOrdinal("NodeType")
                _FileId = SQLDataReader.GetOrdinal("FileId")
                _Title = SQLDataReader.GetOrdinal("Title")
                _Number = SQLDataReader.GetOrdinal("Number")
                _Name = SQLDataReader.GetOrdinal("Name")
                _Created = SQLDataReader.GetOrdinal("Created")
                _CreatedBy = SQLDataReader.GetOrdinal("CreatedBy")
                _CreatedBy_Name = SQLDataReader.GetOrdinal("CreatedBy_Name")
                _LastEdited = SQLDataReader.GetOrdinal("LastEdited")
                _LastEditedBy = SQLDataReader.GetOrdinal("LastEditedBy")
                _LastEditedBy_Name = SQLDataReader.GetOrdinal("LastEditedBy_Name")
                _ActiveVersionWebCommentText = SQLDataReader.GetOrdinal("ActiveVersionWebCommentText")

            End Sub

            Public ReadOnly Property DocumentId() As Integer
                Get
                    Return GetInteger(_DocumentId)
                End Get
            End Property

            Public ReadOnly Property RefNodeId() As Integer
                Get
                    Return GetInteger(_RefNodeId)
                End Get
            End Property

            Public ReadOnly Property NodeType() As Integer
                Get
                    Return GetInteger(_NodeType)
                End Get
            End Property

            Public ReadOnly Property FileId() As Integer
                Get
                    Return GetInteger(_FileId)
                End Get
            End Property

            Public ReadOnly Property Title() As String
                Get
                    Return GetString(_Title)
                End Get
            End Property

            ''' <summary>
            ''' Name is declared before Number in the getters but after it in the fields. Neither
            ''' order matters, because both use ordinals found by name.
            ''' </summary>
            Public ReadOnly Property Name() As String
                Get
                    Return GetString(_Name)
                End Get
            End Property

            Public ReadOnly Property Number() As String
                Get
                    Return GetString(_Number)
                End Get
            End Property

            ''' <summary>
            ''' Audit dates come back as DateTime through GetDateTime, as in the wider shapes.
            ''' </summary>
            Public ReadOnly Property Created() As DateTime
                Get
                    Return GetDateTime(_Created)
                End Get
            End Property

            Public ReadOnly Property CreatedBy() As Integer
                Get
                    Return GetInteger(_CreatedBy)
                End Get
            End Property

            Public ReadOnly Property CreatedBy_Name() As String
                Get
                    Return GetString(_CreatedBy_Name)
                End Get
            End Property

            Public ReadOnly Property LastEdited() As DateTime
                Get
                    Return GetDateTime(_LastEdited)
                End Get
            End Property

            Public ReadOnly Property LastEditedBy() As Integer
                Get
                    Return GetInteger(_LastEditedBy)
                End Get
            End Property

            Public ReadOnly Property LastEditedBy_Name() As String
                Get
                    Return GetString(_LastEditedBy_Name)
                End Get
            End Property

            ''' <summary>
            ''' Text of the comment column specific to this shape, converted through GetString like
            ''' the other text columns.
            ''' </summary>
            Public ReadOnly Property ActiveVersionWebCommentText() As String
                Get
                    Return GetString(_ActiveVersionWebCommentText)
                End Get
            End Property

        End Class


        Partial Private Class LoadAllDeletedNativeDocuments : Inherits Provider.StoredProcedureWrapperBase

            '---------------------------------------------------------------------------------------
            ' Fields
            '---------------------------------------------------------------------------------------

            Private _DocumentId As Integer
            ''' <summary>
            ''' Holds ordinal fields for 17 columns: the native-listing identifiers and audit
            ''' columns, plus deleted-item columns and Extension.
            ''' </summary>
            Private _RefNodeId As Integer
            Private _NodeType As Integer
            Private _FileId As Integer
            Private _Title As Integer
            Private _Number As Integer
            Private _Name As Integer
            Private _Created As Integer
            Private _CreatedBy As Integer
            Private _CreatedBy_Name As Integer
            Private _LastEdited As Integer
            Private _LastEditedBy As Integer
            Private _LastEditedBy_Name As Integer
            ''' <summary>
            ''' DeletedRefNodeId and DeletedNodeType sit beside RefNodeId and NodeType, so this
            ''' shape indexes two node pairs per row.
            ''' </summary>
            Private _DeletedRefNodeId As Integer
            Private _DeletedNodeType As Integer
            Private _Deleted As Integer
            Private _Extension As Integer

            '---------------------------------------------------------------------------------------
            ' Methods
            '---------------------------------------------------------------------------------------

            Public Sub New(ByVal dataReader As SqlDataReader)
                ' Passes the reader to the base class, like the other wrappers in this file.
                MyBase.New(dataReader)
            End Sub


        End Class

#End Region


    End Class
End Namespace
