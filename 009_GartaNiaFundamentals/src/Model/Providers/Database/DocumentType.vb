' Reads and writes document type records in SQL Server through stored procedures and maps each
' result row onto a Fundamentals.Model.DocumentType. Every load follows the same chain. A private
' *_DR function opens a connection and returns a reader opened with
' CommandBehavior.CloseConnection. A nested wrapper class resolves column ordinals by name and
' exposes typed getters. A FillProperties overload, picked by the wrapper's type, copies those
' getters onto a new model object. Each public load method closes its wrapper in a Finally block.
' Delete, Save, InUse and CheckName instead run ExecuteNonQuery and read the procedure's RETURN
' value.
Imports Microsoft.Data.SqlClient
Imports GartaNia.Fundamentals.Collections
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model

Namespace Model.Providers.Database

    ''' <summary>
    ''' Database implementation of the document type provider; every Overrides member replaces one
    ''' of Fundamentals.Model.Providers.DocumentType. The provider passed to the constructor is held
    ''' by the base class and reached through DatabaseProvider. The only state this class adds is
    ''' the lazily filled _License cache.
    ''' </summary>
    Public Class DocumentType
        Inherits Fundamentals.Model.Providers.DocumentType
        ''' <summary>
        ''' The provider handed to the base constructor is the source of every connection string,
        ''' user id and status loader used below, so it has to carry a usable ConnectionString
        ''' before any method is called.
        ''' </summary>
        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' Exposes the inherited Provider member under the database Provider type, so that
        ''' ConnectionString, UserId and DocumentStatus can be reached. Each SqlConnection in this
        ''' class is built from its ConnectionString.
        ''' </summary>
        Private ReadOnly Property DatabaseProvider As Provider
            Get
                Return Provider
            End Get
        End Property

        ''' <summary>
        ''' Backing field for License; it stays Nothing until the property is first read.
        ''' </summary>
        Private _License As Fundamentals.Model.License.License
        ''' <summary>
        ''' Lazy accessor: the first read calls License.GetLicense with this provider,
        ''' TypeCorrectLicenseKey.Unknown and String.Empty, then keeps the result. The cache test is
        ''' for Nothing, so if GetLicense itself returns Nothing, each later read calls it again.
        ''' </summary>
        Private ReadOnly Property License() As Fundamentals.Model.License.License
            Get
                If _License Is Nothing Then
                    _License = Fundamentals.Model.License.License.GetLicense(DatabaseProvider,
                                                                              Fundamentals.Model.License.License.TypeCorrectLicenseKey.Unknown,
                                                                              String.Empty)
                End If
                Return _License
            End Get
        End Property

#Region "LoadByDocumentTypeId"
        ''' <summary>
        ''' Reads at most one row from DocumentType_GetById and maps it through the full by-id
        ''' FillProperties overload. objectData is a local reference that VB starts as Nothing, so
        ''' the method returns Nothing when the procedure yields no row. Any rows after the first
        ''' are ignored. loadRelatedStatuses defaults to True and only has an effect for a type
        ''' whose IsStatusesEnabled column is true.
        ''' </summary>
        Public Overrides Function LoadByDocumentTypeId(
                                                                        ByVal documentTypeId As Integer,
                                                                        Optional ByVal loadRelatedStatuses As Boolean = True) As Fundamentals.Model.DocumentType
            Dim objectData As Fundamentals.Model.DocumentType
            ' Declared outside the Try so the Finally block can see it. If opening the reader or
            ' building the wrapper throws, dr is still Nothing, and the Nothing test in Finally
            ' skips Close.
            Dim dr As DocumentTypeLoadById
            Try
                ' The inner call opens the connection and executes the procedure, and the wrapper
                ' is built over the returned reader. dr.Close in the Finally block is the only
                ' place this method closes it. Because the reader was opened with CloseConnection,
                ' that close also ends the connection's use.
                dr = New DocumentTypeLoadById(
                                                DocumentTypeLoadById_DR(
                                                                                documentTypeId))
                ' Read returns False on an empty result, which leaves objectData as Nothing and
                ' goes straight to Finally.
                If dr.Read Then
                    ' The model object is created with the database provider, so any lazy lookups
                    ' the model makes later use the same connection settings.
                    objectData = New Fundamentals.Model.DocumentType(
                                                                                    DatabaseProvider)
                    FillProperties(
                                    objectData,
                                    dr,
                                    loadRelatedStatuses)
                End If
            Finally
                ' Guards the case where the reader was never created because the procedure call
                ' threw.
                If dr IsNot Nothing Then
                    dr.Close()
                End If
            End Try
            ' Returned after the reader is closed; all values, including the status list, were
            ' copied while the row was current.
            Return objectData
        End Function

        ''' <summary>
        ''' Copies one DocumentType_GetById row onto the model. Two names differ between the result
        ''' set and the model: the Description column fills Name, and ProfileId fills
        ''' PropertyProfileId. Every wrapper getter reads the current row, so this must run after
        ''' Read returned True and before any further Read.
        ''' </summary>
        Private Sub FillProperties(
                            ByVal ObjectData As Fundamentals.Model.DocumentType,
                            ByVal dr As DocumentTypeLoadById,
                            ByVal loadRelatedStatuses As Boolean)
            ObjectData.DocumentTypeId = dr.DocumentTypeId
            ObjectData.PropertyProfileId = dr.ProfileId
            ObjectData.Name = dr.Description
            ObjectData.DesignId = dr.DesignId
            ObjectData.AddressFormatId = dr.AddressFormatId
            ObjectData.ContextMenuId = dr.ContextMenuId
            ObjectData.PropertiesMenuId = dr.PropertiesMenuId
            ObjectData.RibbonMenuId = dr.RibbonMenuId
            ObjectData.DefaultNameFormat = dr.DefaultNameFormat
            ObjectData.DisableMerge = dr.DisableMerge
            ObjectData.EnableExcelReferences = dr.EnableExcelReferences
            ' Assigned before the status check below, because that check reads the flag back from
            ' ObjectData rather than from dr; moving this assignment after the check would make
            ' the check see the model's initial value.
            ObjectData.IsStatusesEnabled = dr.IsStatusesEnabled
            ObjectData.DefaultStatus = dr.DefaultStatus
            ' Statuses are fetched only when both the row flag and the caller's flag are true. For
            ' example, IsStatusesEnabled False with loadRelatedStatuses True skips the load, and
            ' so does True with False. When skipped, RelatedStatuses keeps whatever the new
            ' DocumentType was constructed with.
            If ObjectData.IsStatusesEnabled Then
                If loadRelatedStatuses Then
                    ' A separate LoadByDocumentTypeId call made while the outer reader is still
                    ' open, keyed by the id from the same row.
                    ObjectData.RelatedStatuses = DatabaseProvider.DocumentStatus.LoadByDocumentTypeId(dr.DocumentTypeId)
                End If
            End If
            ObjectData.DesignName = dr.DesignName
            ObjectData.DocumentNameCreatePattern = dr.DocumentNameCreatePattern
            ObjectData.DocumentExportNamePattern = dr.DocumentExportNamePattern
            ObjectData.OnDocumentImport = dr.OnDocumentImport
            ObjectData.DefaultDocumentDirection = dr.DefaultDocumentDirection
            ObjectData.IsDocumentDirectionMandatory = dr.IsDocumentDirectionMandatory
            ObjectData.DocumentTypeUsage = dr.DocumentTypeUsage
            ObjectData.CheckInDesignId = dr.CheckInDesignId
            ObjectData.DocumentTypeAccessibility = dr.DocumentTypeAccessibility
            ObjectData.SigningMessageId = dr.SigningMessageId
        End Sub

        Private Function DocumentTypeLoadById_DR(ByVal Id As Integer) As SqlDataReader
            Dim con As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("DocumentType_GetById", con)
            cmd.Parameters.Add("@Id", SqlDbType.Int).Value = Id
            cmd.CommandType = CommandType.StoredProcedure
            ' Open sits outside the Try: if it fails, there is no open connection to close, and
            ' the exception goes directly to the caller.
            con.Open()
            Try
                Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                con.Close()
                ' A bare Throw rethrows the same exception with its original stack trace after the
                ' connection is released.
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Typed view over a DocumentType_GetById reader. Each Int32 field holds a column position,
        ''' not a value; for example, _Description is Int32 although Description returns a String.
        ''' GetOrdinal fills those positions by column name, and each property reads the current row
        ''' at its position through GartaNiaDB.
        ''' </summary>
        Private Class DocumentTypeLoadById
            Inherits Provider.StoredProcedureWrapperBase

            Public Sub New(
                                    dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' Column positions for the current result set; they are set once by GetOrdinal and
            ''' then reused for every getter call.
            ''' </summary>
            Private _DocumentTypeId As Int32
            Private _Description As Int32
            Private _DesignId As Int32
            Private _ProfileId As Int32
            Private _AddressFormatId As Int32
            Private _ContextMenuId As Int32
            Private _PropertiesMenuId As Int32
            Private _RibbonMenuId As Int32
            Private _DefaultNameFormat As Int32
            Private _DisableMerge As Int32
            Private _EnableExcelReferences As Int32
            Private _IsStatusesEnabled As Int32
            Private _DefaultStatus As Int32
            Private _DesignName As Int32
            Private _DocumentNameCreatePattern As Int32
            Private _DocumentExportNamePattern As Int32
            Private _OnDocumentImport As Int32
            Private _DefaultDocumentDirection As Int32
            Private _IsDocumentDirectionMandatory As Int32
            Private _DocumentTypeUsage As Int32
            Private _CheckInDesignId As Int32
            Private _DocumentTypeAccessibility As Int32
            Private _SigningMesssageId As Int32


            ''' <summary>
            ''' Looks up every column by name with SqlDataReader.GetOrdinal, which throws
            ''' IndexOutOfRangeException when a name is absent. Every name listed here must
            ''' therefore be present in the procedure's result set, whether or not FillProperties
            ''' uses it. Column names match case-insensitively if no exact match is found.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _DocumentTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentTypeId")
                _Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
                _DesignId = GartaNiaDB.SQLDataReader.GetOrdinal("DesignId")
                _ProfileId = GartaNiaDB.SQLDataReader.GetOrdinal("ProfileId")
                _AddressFormatId = GartaNiaDB.SQLDataReader.GetOrdinal("AddressFormatId")
                _ContextMenuId = GartaNiaDB.SQLDataReader.GetOrdinal("ContextMenuId")
                _PropertiesMenuId = GartaNiaDB.SQLDataReader.GetOrdinal("PropertiesMenuId")
                _RibbonMenuId = GartaNiaDB.SQLDataReader.GetOrdinal("RibbonMenuId")
                _DefaultNameFormat = GartaNiaDB.SQLDataReader.GetOrdinal("DefaultNameFormat")
                _DisableMerge = GartaNiaDB.SQLDataReader.GetOrdinal("DisableMerge")
                _EnableExcelReferences = GartaNiaDB.SQLDataReader.GetOrdinal("EnableExcelReferences")
                _IsStatusesEnabled = GartaNiaDB.SQLDataReader.GetOrdinal("IsStatusesEnabled")
                _DefaultStatus = GartaNiaDB.SQLDataReader.GetOrdinal("DefaultStatus")
                _DesignName = GartaNiaDB.SQLDataReader.GetOrdinal("DesignName")
                _DocumentNameCreatePattern = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentNameCreatePattern")
                _DocumentExportNamePattern = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentExportNamePattern")
                _OnDocumentImport = GartaNiaDB.SQLDataReader.GetOrdinal("OnDocumentImport")
                _DefaultDocumentDirection = GartaNiaDB.SQLDataReader.GetOrdinal("DefaultDocumentDirection")
                _IsDocumentDirectionMandatory = GartaNiaDB.SQLDataReader.GetOrdinal("IsDocumentDirectionMandatory")
                _DocumentTypeUsage = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentTypeUsage")
                _CheckInDesignId = GartaNiaDB.SQLDataReader.GetOrdinal("CheckInDesignId")
                _DocumentTypeAccessibility = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentTypeAccessibility")
                ' The SigningMessageId column is stored in the field spelled _SigningMesssageId,
                ' and the SigningMessageId getter reads that same field; a rename has to change
                ' both places together.
                _SigningMesssageId = GartaNiaDB.SQLDataReader.GetOrdinal("SigningMessageId")

            End Sub

            ''' <summary>
            ''' Like every getter in these wrappers, this reads the row the reader currently sits
            ''' on, so its value is only meaningful after Read returned True.
            ''' </summary>
            Public ReadOnly Property DocumentTypeId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DocumentTypeId)
                End Get
            End Property

            ''' <summary>
            ''' Returns the column the model stores as Name; the result set uses Description for it.
            ''' </summary>
            Public ReadOnly Property Description As String
                Get
                    Return GartaNiaDB.GetString(_Description)
                End Get
            End Property

            Public ReadOnly Property DesignId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DesignId)
                End Get
            End Property

            ''' <summary>
            ''' ProfileId is the result-set name for what the model calls PropertyProfileId.
            ''' </summary>
            Public ReadOnly Property ProfileId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ProfileId)
                End Get
            End Property

            Public ReadOnly Property AddressFormatId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_AddressFormatId)
                End Get
            End Property

            Public ReadOnly Property ContextMenuId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ContextMenuId)
                End Get
            End Property

            Public ReadOnly Property PropertiesMenuId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_PropertiesMenuId)
                End Get
            End Property

            Public ReadOnly Property RibbonMenuId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_RibbonMenuId)
                End Get
            End Property

            Public ReadOnly Property DefaultNameFormat As String
                Get
                    Return GartaNiaDB.GetString(_DefaultNameFormat)
                End Get
            End Property

            Public ReadOnly Property DisableMerge As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_DisableMerge)
                End Get
            End Property

            Public ReadOnly Property EnableExcelReferences As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_EnableExcelReferences)
                End Get
            End Property

            Public ReadOnly Property IsStatusesEnabled As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_IsStatusesEnabled)
                End Get
            End Property

            Public ReadOnly Property DefaultStatus As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DefaultStatus)
                End Get
            End Property

            Public ReadOnly Property DesignName As String
                Get
                    Return GartaNiaDB.GetString(_DesignName)
                End Get
            End Property

            Public ReadOnly Property DocumentNameCreatePattern As String
                Get
                    Return GartaNiaDB.GetString(_DocumentNameCreatePattern)
                End Get
            End Property

            Public ReadOnly Property DocumentExportNamePattern As String
                Get
                    Return GartaNiaDB.GetString(_DocumentExportNamePattern)
                End Get
            End Property

            ''' <summary>
            ''' The integer from GetInteger is converted implicitly to the OnDocumentImport enum, so
            ''' any integer stored in the column comes through, whether or not the enum names it.
            ''' </summary>
            Public ReadOnly Property OnDocumentImport As OnDocumentImport
                Get
                    Return GartaNiaDB.GetInteger(_OnDocumentImport)
                End Get
            End Property

            Public ReadOnly Property DefaultDocumentDirection As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DefaultDocumentDirection)
                End Get
            End Property

            Public ReadOnly Property IsDocumentDirectionMandatory As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_IsDocumentDirectionMandatory)
                End Get
            End Property

            Public ReadOnly Property DocumentTypeUsage As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DocumentTypeUsage)
                End Get
            End Property

            Public ReadOnly Property CheckInDesignId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_CheckInDesignId)
                End Get
            End Property

            Public ReadOnly Property DocumentTypeAccessibility As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DocumentTypeAccessibility)
                End Get
            End Property

            ''' <summary>
            ''' Reads through _SigningMesssageId, the field that GetOrdinal filled from the
            ''' SigningMessageId column.
            ''' </summary>
            Public ReadOnly Property SigningMessageId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_SigningMesssageId)
                End Get
            End Property

        End Class
#End Region

#Region "LoadByDocumentFlowTypeId"
        ''' <summary>
        ''' Returns one lightweight DocumentType per row of DocumentType_LoadByDocumentFlowTypeId,
        ''' with only DocumentTypeId and Name filled and no status load. The list is created before
        ''' the Try, so an empty result returns an empty list rather than Nothing. If the query
        ''' throws, the exception propagates and no list is returned.
        ''' </summary>
        Public Overrides Function LoadByDocumentFlowTypeId(
                                            ByVal documentFlowTypeId As Integer) As _
                                                                GartaNiaObjectList(Of Fundamentals.Model.DocumentType)
            Dim objectList As GartaNiaObjectList(Of Fundamentals.Model.DocumentType)
            Dim objectData As Fundamentals.Model.DocumentType
            Dim dr As DocumentTypeLoadByDocumentFlowTypeId
            objectList = New GartaNiaObjectList(Of Fundamentals.Model.DocumentType)
            Try
                ' The wrapper is built over the reader that
                ' DocumentTypeLoadByDocumentFlowTypeId_DR opens for this flow type id; closing it
                ' in Finally releases the connection.
                dr = New DocumentTypeLoadByDocumentFlowTypeId(
                                                DocumentTypeLoadByDocumentFlowTypeId_DR(
                                                                                documentFlowTypeId))
                ' One model object per row, added in the order the procedure returns them;
                ' duplicate ids in the result produce duplicate entries, since nothing here
                ' removes them.
                While dr.Read
                    objectData = New Fundamentals.Model.DocumentType(
                                                                                    DatabaseProvider)
                    FillProperties(
                                    objectData,
                                    dr)
                    objectList.Add(objectData)
                End While
            Finally
                If dr IsNot Nothing Then
                    dr.Close()
                End If
            End Try
            Return objectList
        End Function

        ''' <summary>
        ''' VB chooses this overload at compile time because dr is declared as
        ''' DocumentTypeLoadByDocumentFlowTypeId. Every model property other than id and name keeps
        ''' the value set by the DocumentType constructor.
        ''' </summary>
        Private Sub FillProperties(
                            ByVal ObjectData As Fundamentals.Model.DocumentType,
                            ByVal dr As DocumentTypeLoadByDocumentFlowTypeId)
            ObjectData.DocumentTypeId = dr.DocumentTypeId
            ObjectData.Name = dr.Description
        End Sub

        Private Function DocumentTypeLoadByDocumentFlowTypeId_DR(
                                            ByVal DocumentFlowTypeId As Integer) As SqlDataReader
            Dim con As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("DocumentType_LoadByDocumentFlowTypeId", con)
            cmd.Parameters.Add("@DocumentFlowTypeId", SqlDbType.Int).Value = DocumentFlowTypeId
            cmd.CommandType = CommandType.StoredProcedure
            con.Open()
            Try
                Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                con.Close()
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Resolves only DocumentTypeId and Description, so the procedure needs to return at least
        ''' those two columns. Any other columns it returns are never looked up.
        ''' </summary>
        Private Class DocumentTypeLoadByDocumentFlowTypeId
            Inherits Provider.StoredProcedureWrapperBase

            Public Sub New(
                                    dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            Private _DocumentTypeId As Int32
            Private _Description As Int32

            ''' <summary>
            ''' Two GetOrdinal lookups; a missing name throws before any row is mapped.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _DocumentTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentTypeId")
                _Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
            End Sub

            Public ReadOnly Property DocumentTypeId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DocumentTypeId)
                End Get
            End Property

            Public ReadOnly Property Description As String
                Get
                    Return GartaNiaDB.GetString(_Description)
                End Get
            End Property

        End Class
#End Region

#Region "LoadAll"
        ''' <summary>
        ''' Loads every row DocumentType_GetAll returns for DatabaseProvider.UserId. It is the only
        ''' loader here that fills HasPermission. Each row triggers its own status load, so 30 rows
        ''' mean 30 extra LoadByDocumentTypeId calls. An empty result gives an empty list.
        ''' </summary>
        Public Overrides Function LoadAll() As _
                                            GartaNiaObjectList(Of Fundamentals.Model.DocumentType)
            Dim objectList As GartaNiaObjectList(Of Fundamentals.Model.DocumentType)
            Dim objectData As Fundamentals.Model.DocumentType
            Dim dr As DocumentTypeLoadAll
            objectList = New GartaNiaObjectList(Of Fundamentals.Model.DocumentType)
            Try
                ' DocumentTypeLoadAll_DR takes no argument; the user id is read inside it from the
                ' provider.
                dr = New DocumentTypeLoadAll(
                                                DocumentTypeLoadAll_DR)
                ' Each pass builds, fills and appends one object while the reader stays on that
                ' row.
                While dr.Read
                    objectData = New Fundamentals.Model.DocumentType(
                                                                                    DatabaseProvider)
                    FillProperties(
                                    objectData,
                                    dr)
                    objectList.Add(objectData)
                End While
            Finally
                If dr IsNot Nothing Then
                    dr.Close()
                End If
            End Try
            Return objectList
        End Function

        ''' <summary>
        ''' Maps a DocumentType_GetAll row, including HasPermission, which no other overload sets.
        ''' Unlike the by-id path, RelatedStatuses is loaded without looking at IsStatusesEnabled. A
        ''' type with statuses disabled still gets a status list from LoadByDocumentTypeId.
        ''' </summary>
        Private Sub FillProperties(
                    ByVal ObjectData As Fundamentals.Model.DocumentType,
                    ByVal dr As DocumentTypeLoadAll)
            ObjectData.DocumentTypeId = dr.DocumentTypeId
            ObjectData.DesignId = dr.DesignId
            ObjectData.Name = dr.Description
            ObjectData.PropertyProfileId = dr.ProfileId
            ObjectData.AddressFormatId = dr.AddressFormatId
            ObjectData.ContextMenuId = dr.ContextMenuId
            ObjectData.PropertiesMenuId = dr.PropertiesMenuId
            ObjectData.RibbonMenuId = dr.RibbonMenuId
            ObjectData.DefaultNameFormat = dr.DefaultNameFormat
            ObjectData.DisableMerge = dr.DisableMerge
            ' HasPermission is read from the row as a Boolean; the result set of this procedure is
            ' the only one here that carries it.
            ObjectData.HasPermission = dr.HasPermission
            ObjectData.EnableExcelReferences = dr.EnableExcelReferences
            ObjectData.IsStatusesEnabled = dr.IsStatusesEnabled
            ObjectData.DefaultStatus = dr.DefaultStatus
            ' Called for every row, inside the read loop, while the outer reader is still open.
            ObjectData.RelatedStatuses = DatabaseProvider.DocumentStatus.LoadByDocumentTypeId(dr.DocumentTypeId)
            ObjectData.DesignName = dr.DesignName
            ObjectData.DocumentNameCreatePattern = dr.DocumentNameCreatePattern
            ObjectData.DocumentExportNamePattern = dr.DocumentExportNamePattern
            ObjectData.OnDocumentImport = dr.OnDocumentImport
            ObjectData.DefaultDocumentDirection = dr.DefaultDocumentDirection
            ObjectData.IsDocumentDirectionMandatory = dr.IsDocumentDirectionMandatory
            ObjectData.DocumentTypeUsage = dr.DocumentTypeUsage
            ' The wrapper exposes this column under the property name CheckIndesignId, which reads
            ' the CheckInDesignId ordinal.
            ObjectData.CheckInDesignId = dr.CheckIndesignId
            ObjectData.DocumentTypeAccessibility = dr.DocumentTypeAccessibility
            ObjectData.SigningMessageId = dr.SigningMessageId
        End Sub

        Private Function DocumentTypeLoadAll_DR() As SqlDataReader
            Dim con As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("DocumentType_GetAll", con)
            cmd.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
            cmd.CommandType = CommandType.StoredProcedure
            con.Open()
            Try
                Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                con.Close()
                Throw
            End Try
        End Function

        ''' <summary>
        ''' The same columns as the by-id wrapper plus HasPermission, 24 in all. The
        ''' DocumentExportNamePattern and DocumentNameCreatePattern getters are declared in the
        ''' opposite order, which has no effect because each reads its own ordinal.
        ''' </summary>
        Private Class DocumentTypeLoadAll
            Inherits Provider.StoredProcedureWrapperBase

            Public Sub New(
                                    dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            Private _DocumentTypeId As Int32
            Private _Description As Int32
            Private _DesignId As Int32
            Private _ProfileId As Int32
            Private _AddressFormatId As Int32
            Private _ContextMenuId As Int32
            Private _PropertiesMenuId As Int32
            Private _RibbonMenuId As Int32
            Private _DefaultNameFormat As Int32
            Private _DisableMerge As Int32
            Private _HasPermission As Int32
            Private _EnableExcelReferences As Int32
            Private _IsStatusesEnabled As Int32
            Private _DefaultStatus As Int32
            Private _DesignName As Int32
            Private _DocumentNameCreatePattern As Int32
            Private _DocumentExportNamePattern As Int32
            Private _OnDocumentImport As Int32
            Private _DefaultDocumentDirection As Int32
            Private _IsDocumentDirectionMandatory As Int32
            Private _DocumentTypeUsage As Int32
            Private _CheckInDesignId As Int32
            Private _DocumentTypeAccessibility As Int32
            Private _SigningMessageId As Int32

            ''' <summary>
            ''' Resolves all 24 names, including HasPermission; the procedure must return each of
            ''' them or construction of the mapping fails.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _DocumentTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentTypeId")
                _Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
                _DesignId = GartaNiaDB.SQLDataReader.GetOrdinal("DesignId")
                _ProfileId = GartaNiaDB.SQLDataReader.GetOrdinal("ProfileId")
                _AddressFormatId = GartaNiaDB.SQLDataReader.GetOrdinal("AddressFormatId")
                _ContextMenuId = GartaNiaDB.SQLDataReader.GetOrdinal("ContextMenuId")
                _PropertiesMenuId = GartaNiaDB.SQLDataReader.GetOrdinal("PropertiesMenuId")
                _RibbonMenuId = GartaNiaDB.SQLDataReader.GetOrdinal("RibbonMenuId")
                _DefaultNameFormat = GartaNiaDB.SQLDataReader.GetOrdinal("DefaultNameFormat")
                _DisableMerge = GartaNiaDB.SQLDataReader.GetOrdinal("DisableMerge")
                _HasPermission = GartaNiaDB.SQLDataReader.GetOrdinal("HasPermission")
                _EnableExcelReferences = GartaNiaDB.SQLDataReader.GetOrdinal("EnableExcelReferences")
                _IsStatusesEnabled = GartaNiaDB.SQLDataReader.GetOrdinal("IsStatusesEnabled")
                _DefaultStatus = GartaNiaDB.SQLDataReader.GetOrdinal("DefaultStatus")
                _DesignName = GartaNiaDB.SQLDataReader.GetOrdinal("DesignName")
                _DocumentNameCreatePattern = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentNameCreatePattern")
                _DocumentExportNamePattern = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentExportNamePattern")
                _OnDocumentImport = GartaNiaDB.SQLDataReader.GetOrdinal("OnDocumentImport")
                _DefaultDocumentDirection = GartaNiaDB.SQLDataReader.GetOrdinal("DefaultDocumentDirection")
                _IsDocumentDirectionMandatory = GartaNiaDB.SQLDataReader.GetOrdinal("IsDocumentDirectionMandatory")
                _DocumentTypeUsage = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentTypeUsage")
                _CheckInDesignId = GartaNiaDB.SQLDataReader.GetOrdinal("CheckInDesignId")
                _DocumentTypeAccessibility = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentTypeAccessibility")
                _SigningMessageId = GartaNiaDB.SQLDataReader.GetOrdinal("SigningMessageId")
            End Sub

            Public ReadOnly Property DocumentTypeId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DocumentTypeId)
                End Get
            End Property

            Public ReadOnly Property Description As String
                Get
                    Return GartaNiaDB.GetString(_Description)
                End Get
            End Property

            Public ReadOnly Property DesignId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DesignId)
                End Get
            End Property

            Public ReadOnly Property ProfileId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ProfileId)
                End Get
            End Property

            Public ReadOnly Property AddressFormatId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_AddressFormatId)
                End Get
            End Property

            Public ReadOnly Property ContextMenuId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ContextMenuId)
                End Get
            End Property

            Public ReadOnly Property PropertiesMenuId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_PropertiesMenuId)
                End Get
            End Property

            Public ReadOnly Property RibbonMenuId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_RibbonMenuId)
                End Get
            End Property

            Public ReadOnly Property DefaultNameFormat As String
                Get
                    Return GartaNiaDB.GetString(_DefaultNameFormat)
                End Get
            End Property

            Public ReadOnly Property DisableMerge As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_DisableMerge)
                End Get
            End Property

            ''' <summary>
            ''' Boolean read of the HasPermission column through GartaNiaDB.GetBoolean.
            ''' </summary>
            Public ReadOnly Property HasPermission As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_HasPermission)
                End Get
            End Property

            Public ReadOnly Property EnableExcelReferences As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_EnableExcelReferences)
                End Get
            End Property

            Public ReadOnly Property IsStatusesEnabled As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_IsStatusesEnabled)
                End Get
            End Property

            Public ReadOnly Property DefaultStatus As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DefaultStatus)
                End Get
            End Property

            Public ReadOnly Property DesignName As String
                Get
                    Return GartaNiaDB.GetString(_DesignName)
                End Get
            End Property

            Public ReadOnly Property DocumentExportNamePattern As String
                Get
                    Return GartaNiaDB.GetString(_DocumentExportNamePattern)
                End Get
            End Property

            Public ReadOnly Property DocumentNameCreatePattern As String
                Get
                    Return GartaNiaDB.GetString(_DocumentNameCreatePattern)
                End Get
            End Property

            Public ReadOnly Property OnDocumentImport As OnDocumentImport
                Get
                    Return GartaNiaDB.GetInteger(_OnDocumentImport)
                End Get
            End Property

            Public ReadOnly Property DefaultDocumentDirection As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DefaultDocumentDirection)
                End Get
            End Property

            Public ReadOnly Property IsDocumentDirectionMandatory As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_IsDocumentDirectionMandatory)
                End Get
            End Property

            Public ReadOnly Property DocumentTypeUsage As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DocumentTypeUsage)
                End Get
            End Property

            ''' <summary>
            ''' Named CheckIndesignId with a lower-case d but reads _CheckInDesignId. The LoadAll
            ''' FillProperties overload calls it by this exact name.
            ''' </summary>
            Public ReadOnly Property CheckIndesignId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_CheckInDesignId)
                End Get
            End Property

            Public ReadOnly Property DocumentTypeAccessibility As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DocumentTypeAccessibility)
                End Get
            End Property


            Public ReadOnly Property SigningMessageId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_SigningMessageId)
                End Get
            End Property

        End Class
#End Region

#Region "LoadAllAllowed"
        ''' <summary>
        ''' Loads DocumentType_LoadAllAllowed rows for the current user and drops every row whose
        ''' DocumentTypeUsage equals DocumentTypeUsage.Agenda. Agenda types therefore never appear
        ''' in this list; LoadAgendaItemType is the method that returns one. loadDocumentStatuses
        ''' defaults to True, and False skips the per-row status load entirely.
        ''' </summary>
        Public Overrides Function LoadAllAllowed(Optional ByVal loadDocumentStatuses As Boolean = True) As _
                               GartaNiaObjectList(Of Fundamentals.Model.DocumentType)
            Dim objectList As GartaNiaObjectList(Of Fundamentals.Model.DocumentType)
            Dim objectData As Fundamentals.Model.DocumentType
            Dim dr As DocumentTypeLoadAllAllowed
            objectList = New GartaNiaObjectList(Of Fundamentals.Model.DocumentType)
            Try
                dr = New DocumentTypeLoadAllAllowed(
                                                DocumentTypeLoadAllAllowed_DR)
                While dr.Read
                    ' The integer usage column is compared with the enum member. A row whose value
                    ' equals Agenda's is skipped before any model object is built, so it costs no
                    ' status load and does not appear in the result.
                    If dr.DocumentTypeUsage = DocumentTypeUsage.Agenda Then
                        'Do not load Agenda type
                    Else
                        ' Only rows that passed the usage test reach this point, so every object
                        ' added has a usage other than Agenda.
                        objectData = New Fundamentals.Model.DocumentType(
                                                                                    DatabaseProvider)
                        FillProperties(
                                    objectData,
                                    dr,
                                    loadDocumentStatuses)
                        objectList.Add(objectData)
                    End If
                End While
            Finally
                If dr IsNot Nothing Then
                    dr.Close()
                End If
            End Try
            Return objectList
        End Function

        ''' <summary>
        ''' Fills a reduced set of fields. DesignName, the two name patterns, OnDocumentImport,
        ''' CheckInDesignId and SigningMessageId are not copied and keep their constructor values.
        ''' Statuses depend only on loadDocumentStatuses, not on the row's IsStatusesEnabled, so
        ''' with the flag True even a type with statuses disabled gets a status list.
        ''' </summary>
        Private Sub FillProperties(
                    ByVal ObjectData As Fundamentals.Model.DocumentType,
                    ByVal dr As DocumentTypeLoadAllAllowed,
                    ByVal loadDocumentStatuses As Boolean)
            ObjectData.DocumentTypeId = dr.DocumentTypeId
            ObjectData.DesignId = dr.DesignId
            ObjectData.Name = dr.Description
            ObjectData.PropertyProfileId = dr.ProfileId
            ObjectData.AddressFormatId = dr.AddressFormatId
            ObjectData.ContextMenuId = dr.ContextMenuId
            ObjectData.PropertiesMenuId = dr.PropertiesMenuId
            ObjectData.RibbonMenuId = dr.RibbonMenuId
            ObjectData.DefaultNameFormat = dr.DefaultNameFormat
            ObjectData.DisableMerge = dr.DisableMerge
            ObjectData.EnableExcelReferences = dr.EnableExcelReferences
            ObjectData.IsStatusesEnabled = dr.IsStatusesEnabled
            ObjectData.DefaultStatus = dr.DefaultStatus
            ' This is the only condition checked; the row's IsStatusesEnabled flag is copied above
            ' but plays no part in this decision.
            If loadDocumentStatuses = True Then
                ObjectData.RelatedStatuses = DatabaseProvider.DocumentStatus.LoadByDocumentTypeId(dr.DocumentTypeId)
            End If
            ObjectData.DefaultDocumentDirection = dr.DefaultDocumentDirection
            ObjectData.IsDocumentDirectionMandatory = dr.IsDocumentDirectionMandatory
            ObjectData.DocumentTypeUsage = dr.DocumentTypeUsage
            ObjectData.DocumentTypeAccessibility = dr.DocumentTypeAccessibility

        End Sub

        Private Function DocumentTypeLoadAllAllowed_DR() As SqlDataReader
            Dim con As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("DocumentType_LoadAllAllowed", con)
            If Provider.CurrentUser IsNot Nothing Then
                cmd.Parameters.Add("@UserId", SqlDbType.Int).Value = Provider.CurrentUser.UserId
            Else
                cmd.Parameters.Add("@UserId", SqlDbType.Int).Value = Provider.UserId
            End If

            cmd.CommandType = CommandType.StoredProcedure
            con.Open()
            Try
                Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                con.Close()
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Resolves 18 columns, including CheckInDesignId, so the procedure must return that column
        ''' although FillProperties does not copy it.
        ''' </summary>
        Private Class DocumentTypeLoadAllAllowed
            Inherits Provider.StoredProcedureWrapperBase

            Public Sub New(
                                    dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            Private _DocumentTypeId As Int32
            Private _Description As Int32
            Private _DesignId As Int32
            Private _ProfileId As Int32
            Private _AddressFormatId As Int32
            Private _ContextMenuId As Int32
            Private _PropertiesMenuId As Int32
            Private _RibbonMenuId As Int32
            Private _DefaultNameFormat As Int32
            Private _DisableMerge As Int32
            Private _EnableExcelReferences As Int32
            Private _IsStatusesEnabled As Int32
            Private _DefaultStatus As Int32
            Private _DefaultDocumentDirection As Int32
            Private _IsDocumentDirectionMandatory As Int32
            Private _DocumentTypeUsage As Int32
            Private _CheckInDesignId As Int32
            Private _DocumentTypeAccessibility As Int32

            ''' <summary>
            ''' Each name must be present in the DocumentType_LoadAllAllowed result;
            ''' DocumentTypeUsage in particular is needed by the Agenda filter before FillProperties
            ''' runs.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _DocumentTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentTypeId")
                _Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
                _DesignId = GartaNiaDB.SQLDataReader.GetOrdinal("DesignId")
                _ProfileId = GartaNiaDB.SQLDataReader.GetOrdinal("ProfileId")
                _AddressFormatId = GartaNiaDB.SQLDataReader.GetOrdinal("AddressFormatId")
                _ContextMenuId = GartaNiaDB.SQLDataReader.GetOrdinal("ContextMenuId")
                _PropertiesMenuId = GartaNiaDB.SQLDataReader.GetOrdinal("PropertiesMenuId")
                _RibbonMenuId = GartaNiaDB.SQLDataReader.GetOrdinal("RibbonMenuId")
                _DefaultNameFormat = GartaNiaDB.SQLDataReader.GetOrdinal("DefaultNameFormat")
                _DisableMerge = GartaNiaDB.SQLDataReader.GetOrdinal("DisableMerge")
                _EnableExcelReferences = GartaNiaDB.SQLDataReader.GetOrdinal("EnableExcelReferences")
                _IsStatusesEnabled = GartaNiaDB.SQLDataReader.GetOrdinal("IsStatusesEnabled")
                _DefaultStatus = GartaNiaDB.SQLDataReader.GetOrdinal("DefaultStatus")
                _DefaultDocumentDirection = GartaNiaDB.SQLDataReader.GetOrdinal("DefaultDocumentDirection")
                _IsDocumentDirectionMandatory = GartaNiaDB.SQLDataReader.GetOrdinal("IsDocumentDirectionMandatory")
                _DocumentTypeUsage = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentTypeUsage")
                _CheckInDesignId = GartaNiaDB.SQLDataReader.GetOrdinal("CheckInDesignId")
                _DocumentTypeAccessibility = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentTypeAccessibility")
            End Sub

            Public ReadOnly Property DocumentTypeId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DocumentTypeId)
                End Get
            End Property

            Public ReadOnly Property Description As String
                Get
                    Return GartaNiaDB.GetString(_Description)
                End Get
            End Property

            Public ReadOnly Property DesignId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DesignId)
                End Get
            End Property

            Public ReadOnly Property ProfileId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ProfileId)
                End Get
            End Property

            Public ReadOnly Property AddressFormatId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_AddressFormatId)
                End Get
            End Property

            Public ReadOnly Property ContextMenuId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ContextMenuId)
                End Get
            End Property

            Public ReadOnly Property PropertiesMenuId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_PropertiesMenuId)
                End Get
            End Property

            Public ReadOnly Property RibbonMenuId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_RibbonMenuId)
                End Get
            End Property

            Public ReadOnly Property DefaultNameFormat As String
                Get
                    Return GartaNiaDB.GetString(_DefaultNameFormat)
                End Get
            End Property

            Public ReadOnly Property DisableMerge As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_DisableMerge)
                End Get
            End Property

            Public ReadOnly Property EnableExcelReferences As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_EnableExcelReferences)
                End Get
            End Property

            Public ReadOnly Property IsStatusesEnabled As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_IsStatusesEnabled)
                End Get
            End Property

            Public ReadOnly Property DefaultStatus As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DefaultStatus)
                End Get
            End Property

            Public ReadOnly Property DefaultDocumentDirection As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DefaultDocumentDirection)
                End Get
            End Property

            Public ReadOnly Property IsDocumentDirectionMandatory As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_IsDocumentDirectionMandatory)
                End Get
            End Property

            ''' <summary>
            ''' Read by LoadAllAllowed for the Agenda test as well as by FillProperties; both calls
            ''' read the same current row.
            ''' </summary>
            Public ReadOnly Property DocumentTypeUsage As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DocumentTypeUsage)
                End Get
            End Property

            Public ReadOnly Property CheckInDesignId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_CheckInDesignId)
                End Get
            End Property

            Public ReadOnly Property DocumentTypeAccessibility As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DocumentTypeAccessibility)
                End Get
            End Property


        End Class
#End Region

#Region "LoadWithMailList"
        ''' <summary>
        ''' Loads DocumentType_LoadWithMailList rows and fills id, name, the two direction settings
        ''' and the status list for each. Provider.CurrentUser must be set before calling, because
        ''' its UserId is read directly when the command is built. An empty result gives an empty
        ''' list.
        ''' </summary>
        Public Overrides Function LoadWithMailList() As _
                               GartaNiaObjectList(Of Fundamentals.Model.DocumentType)
            Dim objectList As GartaNiaObjectList(Of Fundamentals.Model.DocumentType)
            Dim objectData As Fundamentals.Model.DocumentType
            Dim dr As DocumentTypeLoadWithMailList
            objectList = New GartaNiaObjectList(Of Fundamentals.Model.DocumentType)
            Try
                dr = New DocumentTypeLoadWithMailList(
                                                DocumentTypeLoadWithMailList_DR)
                ' Each row produces one object plus one status lookup for that row's id.
                While dr.Read
                    objectData = New Fundamentals.Model.DocumentType(
                                                                                    DatabaseProvider)
                    FillProperties(
                                    objectData,
                                    dr)
                    objectList.Add(objectData)
                End While
            Finally
                If dr IsNot Nothing Then
                    dr.Close()
                End If
            End Try
            Return objectList
        End Function

        ''' <summary>
        ''' Five assignments only. The status list is always loaded here, with no check of
        ''' IsStatusesEnabled, which this result set does not carry.
        ''' </summary>
        Private Sub FillProperties(
                    ByVal ObjectData As Fundamentals.Model.DocumentType,
                    ByVal dr As DocumentTypeLoadWithMailList)
            ObjectData.DocumentTypeId = dr.DocumentTypeId
            ObjectData.Name = dr.Description
            ObjectData.RelatedStatuses = DatabaseProvider.DocumentStatus.LoadByDocumentTypeId(dr.DocumentTypeId)
            ObjectData.DefaultDocumentDirection = dr.DefaultDocumentDirection
            ObjectData.IsDocumentDirectionMandatory = dr.IsDocumentDirectionMandatory
        End Sub

        Private Function DocumentTypeLoadWithMailList_DR() As SqlDataReader
            Dim con As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("DocumentType_LoadWithMailList", con)
            cmd.Parameters.Add("@UserId", SqlDbType.Int).Value = Provider.CurrentUser.UserId
            cmd.CommandType = CommandType.StoredProcedure
            con.Open()
            Try
                Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                con.Close()
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Four columns are resolved: id, description and the two direction fields; the procedure
        ''' must return all four.
        ''' </summary>
        Private Class DocumentTypeLoadWithMailList
            Inherits Provider.StoredProcedureWrapperBase

            Public Sub New(
                                    dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            Private _DocumentTypeId As Int32
            Private _Description As Int32
            Private _DefaultDocumentDirection As Int32
            Private _IsDocumentDirectionMandatory As Int32

            Protected Overrides Sub GetOrdinal()
                _DocumentTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentTypeId")
                _Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
                _DefaultDocumentDirection = GartaNiaDB.SQLDataReader.GetOrdinal("DefaultDocumentDirection")
                _IsDocumentDirectionMandatory = GartaNiaDB.SQLDataReader.GetOrdinal("IsDocumentDirectionMandatory")
            End Sub

            Public ReadOnly Property DocumentTypeId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DocumentTypeId)
                End Get
            End Property

            Public ReadOnly Property Description As String
                Get
                    Return GartaNiaDB.GetString(_Description)
                End Get
            End Property

            Public ReadOnly Property DefaultDocumentDirection As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DefaultDocumentDirection)
                End Get
            End Property

            Public ReadOnly Property IsDocumentDirectionMandatory As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_IsDocumentDirectionMandatory)
                End Get
            End Property

        End Class
#End Region

#Region "LoadWithDailyMail"
        ''' <summary>
        ''' Loads DocumentType_LoadWithDailyMail rows for Provider.CurrentUser.UserId, filling only
        ''' id, name and the status list. As with the mail-list loader, CurrentUser must be set
        ''' before calling.
        ''' </summary>
        Public Overrides Function LoadWithDailyMail() As _
                               GartaNiaObjectList(Of Fundamentals.Model.DocumentType)
            Dim objectList As GartaNiaObjectList(Of Fundamentals.Model.DocumentType)
            Dim objectData As Fundamentals.Model.DocumentType
            Dim dr As DocumentTypeLoadWithDailyMail
            objectList = New GartaNiaObjectList(Of Fundamentals.Model.DocumentType)
            Try
                dr = New DocumentTypeLoadWithDailyMail(
                                                DocumentTypeLoadWithDailyMail_DR)
                While dr.Read
                    objectData = New Fundamentals.Model.DocumentType(
                                                                                    DatabaseProvider)
                    FillProperties(
                                    objectData,
                                    dr)
                    objectList.Add(objectData)
                End While
            Finally
                If dr IsNot Nothing Then
                    dr.Close()
                End If
            End Try
            Return objectList
        End Function

        ''' <summary>
        ''' The smallest mapping that still loads statuses: one LoadByDocumentTypeId call per row,
        ''' keyed by the row's DocumentTypeId.
        ''' </summary>
        Private Sub FillProperties(
                    ByVal ObjectData As Fundamentals.Model.DocumentType,
                    ByVal dr As DocumentTypeLoadWithDailyMail)
            ObjectData.DocumentTypeId = dr.DocumentTypeId
            ObjectData.Name = dr.Description
            ObjectData.RelatedStatuses = DatabaseProvider.DocumentStatus.LoadByDocumentTypeId(dr.DocumentTypeId)
        End Sub

        ''' <summary>
        ''' Uses the same user-id source as DocumentTypeLoadWithMailList_DR; only the procedure name
        ''' differs.
        ''' </summary>
        Private Function DocumentTypeLoadWithDailyMail_DR() As SqlDataReader
            Dim con As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("DocumentType_LoadWithDailyMail", con)
            cmd.Parameters.Add("@UserId", SqlDbType.Int).Value = Provider.CurrentUser.UserId
            cmd.CommandType = CommandType.StoredProcedure
            con.Open()
            Try
                Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                con.Close()
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Resolves just DocumentTypeId and Description, the same pair as the flow-type wrapper,
        ''' over a different procedure's result.
        ''' </summary>
        Private Class DocumentTypeLoadWithDailyMail
            Inherits Provider.StoredProcedureWrapperBase

            Public Sub New(
                                    dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            Private _DocumentTypeId As Int32
            Private _Description As Int32

            Protected Overrides Sub GetOrdinal()
                _DocumentTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentTypeId")
                _Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
            End Sub

            Public ReadOnly Property DocumentTypeId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DocumentTypeId)
                End Get
            End Property

            Public ReadOnly Property Description As String
                Get
                    Return GartaNiaDB.GetString(_Description)
                End Get
            End Property

        End Class

#End Region

#Region "InUse"
        Public Overrides Function InUse(ByVal documentTypeId As Integer) As Boolean
            Dim conn As New SqlConnection(
                          DatabaseProvider.ConnectionString)
            Dim command As SqlCommand = New SqlCommand(
                                          "DocumentType_InUse",
                                              conn)
            Try
                command.Parameters.Add(
                            "@DocTypeTypeId",
                            SqlDbType.Int).Value = documentTypeId
                ' ReturnValue direction captures the procedure's RETURN status; SqlClient fills
                ' the parameter once ExecuteNonQuery has completed.
                command.Parameters.Add(
                            "@ReturnResult",
                            SqlDbType.Int).Direction = ParameterDirection.ReturnValue
                command.CommandType = CommandType.StoredProcedure
                conn.Open()
                ' ExecuteNonQuery is used only to run the procedure; its row count is discarded,
                ' and the answer comes from the return parameter.
                command.ExecuteNonQuery()
            Finally
                ' The connection closes before the return value is read; this works because the
                ' parameter already holds the value once ExecuteNonQuery has returned.
                conn.Close()
            End Try
            Return CBool(command.Parameters("@ReturnResult").Value)
        End Function
#End Region

#Region "Delete"
        ''' <summary>
        ''' Calls InUse first, which opens and closes its own connection, and throws
        ''' Exceptions.ObjectIsUsed without running DocumentType_Delete when that returns True. The
        ''' check and the delete are two separate round trips on two connections.
        ''' </summary>
        Public Overrides Sub Delete(ByVal id As Integer)
            Dim conn As New SqlConnection(
                              DatabaseProvider.ConnectionString)
            Dim command As SqlCommand = New SqlCommand(
                                              "DocumentType_Delete",
                                                  conn)
            ' Thrown before this method's connection is opened, so nothing on this path needs
            ' closing.
            If InUse(id) Then
                Throw New Exceptions.ObjectIsUsed
            End If
            command.Parameters.Add("@Id",
                            SqlDbType.Int).Value = id
            command.CommandType = CommandType.StoredProcedure
            Try
                conn.Open()
                ' Reached only for ids that InUse reported as not in use; the procedure's row
                ' count is not inspected.
                command.ExecuteNonQuery()
            Finally
                conn.Close()
            End Try
        End Sub
#End Region

#Region "Save"
        Public Overrides Function Save(ByVal documentType As Fundamentals.Model.DocumentType) As Integer
            ' This initial 0 is never returned. Either ExecuteNonQuery succeeds and Id is
            ' overwritten from @ReturnId, or an exception leaves the method after Finally, before
            ' Return.
            Dim Id As Integer = 0
            Dim conn As New SqlConnection(
                                      DatabaseProvider.ConnectionString)
            Dim command As SqlCommand = New SqlCommand(
                                                             "DocumentType_Save",
                                                                 conn)
            Try
                With documentType
                    command.Parameters.Add("@Id", SqlDbType.Int).Value = .DocumentTypeId
                    command.Parameters.Add("@DesignId", SqlDbType.Int).Value = .DesignId
                    ' The model's Name goes out as @Description, the reverse of the
                    ' Description-to-Name mapping on load; it is declared NVarChar with size 255.
                    command.Parameters.Add("@Description", SqlDbType.NVarChar, 255).Value = .Name
                    command.Parameters.Add("@AddressFormatId", SqlDbType.Int).Value = .AddressFormatId
                    command.Parameters.Add("@ProfileId", SqlDbType.Int).Value = .PropertyProfileId
                    command.Parameters.Add("@ContextMenuId", SqlDbType.Int).Value = .ContextMenuId
                    command.Parameters.Add("@PropertiesMenuId", SqlDbType.Int).Value = .PropertiesMenuId
                    command.Parameters.Add("@RibbonMenuId", SqlDbType.Int).Value = .RibbonMenuId
                    command.Parameters.Add("@DefaultNameFormat", SqlDbType.NVarChar).Value = .DefaultNameFormat
                    command.Parameters.Add("@DisableMerge", SqlDbType.Bit).Value = .DisableMerge
                    command.Parameters.Add("@EnableExcelReferences", SqlDbType.Bit).Value = .EnableExcelReferences
                    command.Parameters.Add("@IsStatusesEnabled", SqlDbType.Bit).Value = .IsStatusesEnabled
                    ' GetIdsToString turns the status collection into one string sent as
                    ' @RelatedStatusIdList, so the status links are written in the same call.
                    ' RelatedStatuses must not be Nothing here, because GetIdsToString is called
                    ' on it directly.
                    command.Parameters.Add("@RelatedStatusIdList", SqlDbType.NVarChar).Value = .RelatedStatuses.GetIdsToString
                    ' A DefaultStatus of 0 or less sends no @DefaultStatus parameter at all,
                    ' leaving that value to the procedure's declaration. For example, 0 sends
                    ' nothing, and 12 sends @DefaultStatus = 12.
                    If .DefaultStatus > 0 Then
                        command.Parameters.Add("@DefaultStatus", SqlDbType.Int).Value = .DefaultStatus
                    End If
                    command.Parameters.Add("@DocumentNameCreatePattern", SqlDbType.NVarChar).Value = .DocumentNameCreatePattern
                    command.Parameters.Add("@DocumentExportNamePattern", SqlDbType.NVarChar).Value = .DocumentExportNamePattern
                    ' The enum is converted with CInt and sent as SmallInt, so its numeric value
                    ' must fit that range.
                    command.Parameters.Add("@OnDocumentImport", SqlDbType.SmallInt).Value = CInt(.OnDocumentImport)
                    command.Parameters.Add("@DefaultDocumentDirection", SqlDbType.Int).Value = .DefaultDocumentDirection
                    command.Parameters.Add("@IsDocumentDirectionMandatory", SqlDbType.Int).Value = .IsDocumentDirectionMandatory
                    command.Parameters.Add("@CheckInDesignId", SqlDbType.Int).Value = .CheckInDesignId
                    command.Parameters.Add("@DocumentTypeAccessibility", SqlDbType.Int).Value = .DocumentTypeAccessibility
                    command.Parameters.Add("@SigningMessageId", SqlDbType.Int).Value = .SigningMessageId
                    ' @ReturnId receives the procedure's RETURN value, which becomes the method's
                    ' result.
                    command.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
                End With
                command.CommandType = CommandType.StoredProcedure
                conn.Open()
                command.ExecuteNonQuery()
                ' CInt of the return parameter; the RETURN status of a SQL Server procedure is
                ' always an integer, so this conversion matches its type.
                Id = CInt(command.Parameters("@ReturnId").Value)
            Finally
                conn.Close()
            End Try
            Return Id
        End Function
#End Region

#Region "CheckName"
        ''' <summary>
        ''' Runs DocumentType_CheckName for an id and name pair and returns CBool of its RETURN
        ''' value: 0 gives False, any other integer gives True. What that flag means is decided by
        ''' the procedure.
        ''' </summary>
        Public Overrides Function CheckName(
                                      ByVal id As Integer,
                                      ByVal name As String) As Boolean
            Dim Comp As Boolean
            Dim conn As New SqlConnection(
                                      DatabaseProvider.ConnectionString)
            Dim command As SqlCommand = New SqlCommand(
                                                             "DocumentType_CheckName",
                                                                 conn)
            command.Parameters.Add("@Id", SqlDbType.Int).Value = id
            ' @name is sized 255, the same size Save declares for @Description, which carries the
            ' name.
            command.Parameters.Add("@name", SqlDbType.NVarChar, 255).Value = name
            command.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
            command.CommandType = CommandType.StoredProcedure
            Try
                conn.Open()
                command.ExecuteNonQuery()
            Finally
                conn.Close()
            End Try
            ' Read after the connection is closed; the return parameter already holds the value by
            ' then.
            Comp = CBool(command.Parameters("@ReturnId").Value)
            ' Disposes the connection object after it has been closed; the other methods in this
            ' class only call Close.
            conn.Dispose()
            Return Comp
        End Function
#End Region

#Region "LoadAllForArchiving"
        ''' <summary>
        ''' Lists document types from DocumentType_LoadAll, a different procedure from the
        ''' DocumentType_GetAll that LoadAll uses, for Provider.CurrentUser.UserId. It fills the
        ''' layout, menu and flag fields plus the status list. CurrentUser must be set before
        ''' calling.
        ''' </summary>
        Public Overrides Function LoadAllForArchiving() As _
                                            GartaNiaObjectList(Of Fundamentals.Model.DocumentType)
            Dim objectList As GartaNiaObjectList(Of Fundamentals.Model.DocumentType)
            Dim objectData As Fundamentals.Model.DocumentType
            Dim dr As DocumentTypeLoadAllForArchiving
            objectList = New GartaNiaObjectList(Of Fundamentals.Model.DocumentType)
            Try
                dr = New DocumentTypeLoadAllForArchiving(
                                                DocumentTypeLoadAllForArchiving_DR)
                ' Each row yields one object and one status lookup; the list keeps the procedure's
                ' row order.
                While dr.Read
                    objectData = New Fundamentals.Model.DocumentType(
                                                                                    DatabaseProvider)
                    FillProperties(
                                    objectData,
                                    dr)
                    objectList.Add(objectData)
                End While
            Finally
                If dr IsNot Nothing Then
                    dr.Close()
                End If
            End Try
            Return objectList
        End Function

        ''' <summary>
        ''' DefaultStatus, the name patterns, the directions, usage and accessibility are not copied
        ''' here and keep their constructor values. RelatedStatuses is loaded for every row,
        ''' whatever IsStatusesEnabled says.
        ''' </summary>
        Private Sub FillProperties(
                            ByVal ObjectData As Fundamentals.Model.DocumentType,
                            ByVal dr As DocumentTypeLoadAllForArchiving)
            ObjectData.DocumentTypeId = dr.DocumentTypeId
            ObjectData.DesignId = dr.DesignId
            ObjectData.Name = dr.Description
            ObjectData.PropertyProfileId = dr.ProfileId
            ObjectData.AddressFormatId = dr.AddressFormatId
            ObjectData.ContextMenuId = dr.ContextMenuId
            ObjectData.PropertiesMenuId = dr.PropertiesMenuId
            ObjectData.RibbonMenuId = dr.RibbonMenuId
            ObjectData.DefaultNameFormat = dr.DefaultNameFormat
            ObjectData.DisableMerge = dr.DisableMerge
            ObjectData.EnableExcelReferences = dr.EnableExcelReferences
            ObjectData.IsStatusesEnabled = dr.IsStatusesEnabled
            ObjectData.RelatedStatuses = DatabaseProvider.DocumentStatus.LoadByDocumentTypeId(dr.DocumentTypeId)
        End Sub

        Private Function DocumentTypeLoadAllForArchiving_DR() As SqlDataReader
            Dim con As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("DocumentType_LoadAll", con)
            cmd.Parameters.Add("@UserId", SqlDbType.Int).Value = Provider.CurrentUser.UserId
            cmd.CommandType = CommandType.StoredProcedure
            con.Open()
            Try
                Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                con.Close()
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Resolves 12 columns, from DocumentTypeId through IsStatusesEnabled; all must be present
        ''' in the DocumentType_LoadAll result.
        ''' </summary>
        Private Class DocumentTypeLoadAllForArchiving
            Inherits Provider.StoredProcedureWrapperBase

            Public Sub New(
                                    dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            Private _DocumentTypeId As Int32
            Private _Description As Int32
            Private _DesignId As Int32
            Private _ProfileId As Int32
            Private _AddressFormatId As Int32
            Private _ContextMenuId As Int32
            Private _PropertiesMenuId As Int32
            Private _RibbonMenuId As Int32
            Private _DefaultNameFormat As Int32
            Private _DisableMerge As Int32
            Private _EnableExcelReferences As Int32
            Private _IsStatusesEnabled As Int32

            Protected Overrides Sub GetOrdinal()
                _DocumentTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentTypeId")
                _Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
                _DesignId = GartaNiaDB.SQLDataReader.GetOrdinal("DesignId")
                _ProfileId = GartaNiaDB.SQLDataReader.GetOrdinal("ProfileId")
                _AddressFormatId = GartaNiaDB.SQLDataReader.GetOrdinal("AddressFormatId")
                _ContextMenuId = GartaNiaDB.SQLDataReader.GetOrdinal("ContextMenuId")
                _PropertiesMenuId = GartaNiaDB.SQLDataReader.GetOrdinal("PropertiesMenuId")
                _RibbonMenuId = GartaNiaDB.SQLDataReader.GetOrdinal("RibbonMenuId")
                _DefaultNameFormat = GartaNiaDB.SQLDataReader.GetOrdinal("DefaultNameFormat")
                _DisableMerge = GartaNiaDB.SQLDataReader.GetOrdinal("DisableMerge")
                _EnableExcelReferences = GartaNiaDB.SQLDataReader.GetOrdinal("EnableExcelReferences")
                _IsStatusesEnabled = GartaNiaDB.SQLDataReader.GetOrdinal("IsStatusesEnabled")
            End Sub

            Public ReadOnly Property DocumentTypeId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DocumentTypeId)
                End Get
            End Property

            Public ReadOnly Property Description As String
                Get
                    Return GartaNiaDB.GetString(_Description)
                End Get
            End Property

            Public ReadOnly Property DesignId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DesignId)
                End Get
            End Property

            Public ReadOnly Property ProfileId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ProfileId)
                End Get
            End Property

            Public ReadOnly Property AddressFormatId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_AddressFormatId)
                End Get
            End Property

            Public ReadOnly Property ContextMenuId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ContextMenuId)
                End Get
            End Property

            Public ReadOnly Property PropertiesMenuId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_PropertiesMenuId)
                End Get
            End Property

            Public ReadOnly Property RibbonMenuId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_RibbonMenuId)
                End Get
            End Property

            Public ReadOnly Property DefaultNameFormat As String
                Get
                    Return GartaNiaDB.GetString(_DefaultNameFormat)
                End Get
            End Property

            Public ReadOnly Property DisableMerge As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_DisableMerge)
                End Get
            End Property

            Public ReadOnly Property EnableExcelReferences As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_EnableExcelReferences)
                End Get
            End Property

            Public ReadOnly Property IsStatusesEnabled As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_IsStatusesEnabled)
                End Get
            End Property

        End Class


#End Region

#Region "LoadAgendaItemType"
        ''' <summary>
        ''' Reads only the first row of DocumentType_LoadForAgenda and returns Nothing if there is
        ''' none, because objectData is never assigned in that case. This is how callers get the
        ''' agenda type that LoadAllAllowed leaves out.
        ''' </summary>
        Public Overrides Function LoadAgendaItemType() As Fundamentals.Model.DocumentType
            Dim objectData As Fundamentals.Model.DocumentType
            Dim dr As DocumentType_LoadForAgenda
            Try
                dr = New DocumentType_LoadForAgenda(
                                                DocumentType_LoadForAgenda_DR)
                ' An If rather than a While: a second row from the procedure is never read.
                If dr.Read Then
                    objectData = New Fundamentals.Model.DocumentType(
                                                                                    DatabaseProvider)
                    FillProperties(
                                    objectData,
                                    dr)
                End If
            Finally
                If dr IsNot Nothing Then
                    dr.Close()
                End If
            End Try
            Return objectData
        End Function

        ''' <summary>
        ''' The same mapping as the by-id overload up to DocumentTypeUsage, but without
        ''' CheckInDesignId, DocumentTypeAccessibility or SigningMessageId. Statuses are always
        ''' loaded, with no check of the flag.
        ''' </summary>
        Private Sub FillProperties(
                                    ByVal ObjectData As Fundamentals.Model.DocumentType,
                                    ByVal dr As DocumentType_LoadForAgenda)
            ObjectData.DocumentTypeId = dr.DocumentTypeId
            ObjectData.PropertyProfileId = dr.ProfileId
            ObjectData.Name = dr.Description
            ObjectData.DesignId = dr.DesignId
            ObjectData.AddressFormatId = dr.AddressFormatId
            ObjectData.ContextMenuId = dr.ContextMenuId
            ObjectData.PropertiesMenuId = dr.PropertiesMenuId
            ObjectData.RibbonMenuId = dr.RibbonMenuId
            ObjectData.DefaultNameFormat = dr.DefaultNameFormat
            ObjectData.DisableMerge = dr.DisableMerge
            ObjectData.EnableExcelReferences = dr.EnableExcelReferences
            ObjectData.IsStatusesEnabled = dr.IsStatusesEnabled
            ObjectData.DefaultStatus = dr.DefaultStatus
            ' Loaded unconditionally for the single agenda row, so this method makes exactly one
            ' status lookup when a row exists and none when it does not.
            ObjectData.RelatedStatuses = DatabaseProvider.DocumentStatus.LoadByDocumentTypeId(dr.DocumentTypeId)
            ObjectData.DesignName = dr.DesignName
            ObjectData.DocumentNameCreatePattern = dr.DocumentNameCreatePattern
            ObjectData.DocumentExportNamePattern = dr.DocumentExportNamePattern
            ObjectData.OnDocumentImport = dr.OnDocumentImport
            ObjectData.DefaultDocumentDirection = dr.DefaultDocumentDirection
            ObjectData.IsDocumentDirectionMandatory = dr.IsDocumentDirectionMandatory
            ObjectData.DocumentTypeUsage = dr.DocumentTypeUsage
        End Sub

        ''' <summary>
        ''' Sends no parameters to DocumentType_LoadForAgenda; the connection is handed to the
        ''' reader as in the other reader functions.
        ''' </summary>
        Private Function DocumentType_LoadForAgenda_DR() As SqlDataReader
            Dim con As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("DocumentType_LoadForAgenda", con)
            cmd.CommandType = CommandType.StoredProcedure
            con.Open()
            Try
                Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                con.Close()
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Resolves 20 columns, ending at DocumentTypeUsage; the procedure does not need to return
        ''' CheckInDesignId, DocumentTypeAccessibility or SigningMessageId for this path.
        ''' </summary>
        Private Class DocumentType_LoadForAgenda
            Inherits Provider.StoredProcedureWrapperBase

            Public Sub New(
                                    dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            Private _DocumentTypeId As Int32
            Private _Description As Int32
            Private _DesignId As Int32
            Private _ProfileId As Int32
            Private _AddressFormatId As Int32
            Private _ContextMenuId As Int32
            Private _PropertiesMenuId As Int32
            Private _RibbonMenuId As Int32
            Private _DefaultNameFormat As Int32
            Private _DisableMerge As Int32
            Private _EnableExcelReferences As Int32
            Private _IsStatusesEnabled As Int32
            Private _DefaultStatus As Int32
            Private _DesignName As Int32
            Private _DocumentNameCreatePattern As Int32
            Private _DocumentExportNamePattern As Int32
            Private _OnDocumentImport As Int32
            Private _DefaultDocumentDirection As Int32
            Private _IsDocumentDirectionMandatory As Int32
            Private _DocumentTypeUsage As Int32

            ''' <summary>
            ''' Any of these 20 names missing from the agenda procedure's result makes GetOrdinal
            ''' throw before the row is mapped.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _DocumentTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentTypeId")
                _Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
                _DesignId = GartaNiaDB.SQLDataReader.GetOrdinal("DesignId")
                _ProfileId = GartaNiaDB.SQLDataReader.GetOrdinal("ProfileId")
                _AddressFormatId = GartaNiaDB.SQLDataReader.GetOrdinal("AddressFormatId")
                _ContextMenuId = GartaNiaDB.SQLDataReader.GetOrdinal("ContextMenuId")
                _PropertiesMenuId = GartaNiaDB.SQLDataReader.GetOrdinal("PropertiesMenuId")
                _RibbonMenuId = GartaNiaDB.SQLDataReader.GetOrdinal("RibbonMenuId")
                _DefaultNameFormat = GartaNiaDB.SQLDataReader.GetOrdinal("DefaultNameFormat")
                _DisableMerge = GartaNiaDB.SQLDataReader.GetOrdinal("DisableMerge")
                _EnableExcelReferences = GartaNiaDB.SQLDataReader.GetOrdinal("EnableExcelReferences")
                _IsStatusesEnabled = GartaNiaDB.SQLDataReader.GetOrdinal("IsStatusesEnabled")
                _DefaultStatus = GartaNiaDB.SQLDataReader.GetOrdinal("DefaultStatus")
                _DesignName = GartaNiaDB.SQLDataReader.GetOrdinal("DesignName")
                _DocumentNameCreatePattern = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentNameCreatePattern")
                _DocumentExportNamePattern = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentExportNamePattern")
                _OnDocumentImport = GartaNiaDB.SQLDataReader.GetOrdinal("OnDocumentImport")
                _DefaultDocumentDirection = GartaNiaDB.SQLDataReader.GetOrdinal("DefaultDocumentDirection")
                _IsDocumentDirectionMandatory = GartaNiaDB.SQLDataReader.GetOrdinal("IsDocumentDirectionMandatory")
                _DocumentTypeUsage = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentTypeUsage")
            End Sub

            Public ReadOnly Property DocumentTypeId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DocumentTypeId)
                End Get
            End Property

            Public ReadOnly Property Description As String
                Get
                    Return GartaNiaDB.GetString(_Description)
                End Get
            End Property

            Public ReadOnly Property DesignId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DesignId)
                End Get
            End Property

            Public ReadOnly Property ProfileId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ProfileId)
                End Get
            End Property

            Public ReadOnly Property AddressFormatId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_AddressFormatId)
                End Get
            End Property

            Public ReadOnly Property ContextMenuId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ContextMenuId)
                End Get
            End Property

            Public ReadOnly Property PropertiesMenuId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_PropertiesMenuId)
                End Get
            End Property

            Public ReadOnly Property RibbonMenuId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_RibbonMenuId)
                End Get
            End Property

            Public ReadOnly Property DefaultNameFormat As String
                Get
                    Return GartaNiaDB.GetString(_DefaultNameFormat)
                End Get
            End Property

            Public ReadOnly Property DisableMerge As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_DisableMerge)
                End Get
            End Property

            Public ReadOnly Property EnableExcelReferences As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_EnableExcelReferences)
                End Get
            End Property

            Public ReadOnly Property IsStatusesEnabled As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_IsStatusesEnabled)
                End Get
            End Property

            Public ReadOnly Property DefaultStatus As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DefaultStatus)
                End Get
            End Property

            Public ReadOnly Property DesignName As String
                Get
                    Return GartaNiaDB.GetString(_DesignName)
                End Get
            End Property

            Public ReadOnly Property DocumentNameCreatePattern As String
                Get
                    Return GartaNiaDB.GetString(_DocumentNameCreatePattern)
                End Get
            End Property

            Public ReadOnly Property DocumentExportNamePattern As String
                Get
                    Return GartaNiaDB.GetString(_DocumentExportNamePattern)
                End Get
            End Property

            ''' <summary>
            ''' Same implicit integer-to-enum conversion as the other OnDocumentImport getters;
            ''' undefined numeric values pass through unchanged.
            ''' </summary>
            Public ReadOnly Property OnDocumentImport As OnDocumentImport
                Get
                    Return GartaNiaDB.GetInteger(_OnDocumentImport)
                End Get
            End Property

            Public ReadOnly Property DefaultDocumentDirection As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DefaultDocumentDirection)
                End Get
            End Property

            Public ReadOnly Property IsDocumentDirectionMandatory As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_IsDocumentDirectionMandatory)
                End Get
            End Property

            Public ReadOnly Property DocumentTypeUsage As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DocumentTypeUsage)
                End Get
            End Property

        End Class

#End Region

#Region "LoadDocumentRegistrationTypesByFileTypeId"
        ''' <summary>
        ''' Lists the types that DocumentType_LoadRelatedDocumentRegistrationTypesByFileTypeId
        ''' returns for a file type. It passes DatabaseProvider.UserId and the checkPermissions
        ''' flag, so how permissions narrow the list is left to the procedure. Each row gets its own
        ''' status load, and an empty result gives an empty list.
        ''' </summary>
        Public Overrides Function LoadDocumentRegistrationTypesByFileTypeId(
                                                        ByVal fileTypeId As Integer,
                                                        ByVal checkPermissions As Boolean) As _
                                                         GartaNiaObjectList(Of Fundamentals.Model.DocumentType)

            Dim objectList As GartaNiaObjectList(Of Fundamentals.Model.DocumentType)
            Dim objectData As Fundamentals.Model.DocumentType
            Dim dr As DocumentType_LoadDocumentRegistrationTypesByFileTypeId
            objectList = New GartaNiaObjectList(Of Fundamentals.Model.DocumentType)
            Try
                ' The user id is fixed to DatabaseProvider.UserId at this call site;
                ' checkPermissions is passed through from the caller unchanged.
                dr = New DocumentType_LoadDocumentRegistrationTypesByFileTypeId(
                                                GetReader_RelatedDocumentRegistrationTypesByFileTypeId(
                                                                             fileTypeId,
                                                                             DatabaseProvider.UserId,
                                                                             checkPermissions))
                While dr.Read
                    objectData = New Fundamentals.Model.DocumentType(
                                                                DatabaseProvider)
                    FillProperties(
                                objectData,
                                dr)
                    objectList.Add(objectData)
                End While
            Finally
                If dr IsNot Nothing Then
                    dr.Close()
                End If
            End Try
            Return objectList
        End Function

        ''' <summary>
        ''' Fills everything the by-id overload does except DesignName and SigningMessageId.
        ''' CheckInDesignId comes through the wrapper's CheckIndesignId property, and statuses are
        ''' loaded for every row.
        ''' </summary>
        Private Sub FillProperties(
                                ByVal ObjectData As Fundamentals.Model.DocumentType,
                                ByVal dr As DocumentType_LoadDocumentRegistrationTypesByFileTypeId)
            ObjectData.DocumentTypeId = dr.DocumentTypeId
            ObjectData.DesignId = dr.DesignId
            ObjectData.Name = dr.Description
            ObjectData.PropertyProfileId = dr.ProfileId
            ObjectData.AddressFormatId = dr.AddressFormatId
            ObjectData.ContextMenuId = dr.ContextMenuId
            ObjectData.PropertiesMenuId = dr.PropertiesMenuId
            ObjectData.RibbonMenuId = dr.RibbonMenuId
            ObjectData.DefaultNameFormat = dr.DefaultNameFormat
            ObjectData.DisableMerge = dr.DisableMerge
            ObjectData.EnableExcelReferences = dr.EnableExcelReferences
            ObjectData.IsStatusesEnabled = dr.IsStatusesEnabled
            ObjectData.DefaultStatus = dr.DefaultStatus
            ' One LoadByDocumentTypeId call per returned row, made while the outer reader is still
            ' open.
            ObjectData.RelatedStatuses = DatabaseProvider.DocumentStatus.LoadByDocumentTypeId(dr.DocumentTypeId)
            ObjectData.DocumentNameCreatePattern = dr.DocumentNameCreatePattern
            ObjectData.DocumentExportNamePattern = dr.DocumentExportNamePattern
            ObjectData.OnDocumentImport = dr.OnDocumentImport
            ObjectData.DefaultDocumentDirection = dr.DefaultDocumentDirection
            ObjectData.IsDocumentDirectionMandatory = dr.IsDocumentDirectionMandatory
            ObjectData.DocumentTypeUsage = dr.DocumentTypeUsage
            ObjectData.CheckInDesignId = dr.CheckIndesignId
            ObjectData.DocumentTypeAccessibility = dr.DocumentTypeAccessibility
        End Sub

        ''' <summary>
        ''' userId is an argument here rather than read inside, so the caller decides which id the
        ''' procedure sees; the only caller shown passes DatabaseProvider.UserId.
        ''' </summary>
        Private Function GetReader_RelatedDocumentRegistrationTypesByFileTypeId(
                                                        ByVal fileTypeId As Integer,
                                                        ByVal userId As Integer,
                                                        ByVal checkPermissions As Boolean) As SqlDataReader
            Dim con As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("DocumentType_LoadRelatedDocumentRegistrationTypesByFileTypeId", con)
            cmd.Parameters.Add("@FileTypeId", SqlDbType.Int).Value = fileTypeId
            cmd.Parameters.Add("@UserId", SqlDbType.Int).Value = userId
            ' The Boolean is sent as SQL Bit, so True becomes 1 and False becomes 0.
            cmd.Parameters.Add("@CheckPermissions", SqlDbType.Bit).Value = checkPermissions
            cmd.CommandType = CommandType.StoredProcedure
            con.Open()
            Try
                Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                con.Close()
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Resolves 21 columns: the agenda set minus DesignName, plus CheckInDesignId and
        ''' DocumentTypeAccessibility. The procedure must return all of them.
        ''' </summary>
        Private Class DocumentType_LoadDocumentRegistrationTypesByFileTypeId
            Inherits Provider.StoredProcedureWrapperBase

            Public Sub New(
                                    dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            Private _DocumentTypeId As Int32
            Private _Description As Int32
            Private _DesignId As Int32
            Private _ProfileId As Int32
            Private _AddressFormatId As Int32
            Private _ContextMenuId As Int32
            Private _PropertiesMenuId As Int32
            Private _RibbonMenuId As Int32
            Private _DefaultNameFormat As Int32
            Private _DisableMerge As Int32
            Private _EnableExcelReferences As Int32
            Private _IsStatusesEnabled As Int32
            Private _DefaultStatus As Int32
            Private _DocumentNameCreatePattern As Int32
            Private _DocumentExportNamePattern As Int32
            Private _OnDocumentImport As Int32
            Private _DefaultDocumentDirection As Int32
            Private _IsDocumentDirectionMandatory As Int32
            Private _DocumentTypeUsage As Int32
            Private _CheckInDesignId As Int32
            Private _DocumentTypeAccessibility As Int32

            ''' <summary>
            ''' Fails with IndexOutOfRangeException if the registration-types result lacks any of
            ''' these 21 names.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _DocumentTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentTypeId")
                _Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
                _DesignId = GartaNiaDB.SQLDataReader.GetOrdinal("DesignId")
                _ProfileId = GartaNiaDB.SQLDataReader.GetOrdinal("ProfileId")
                _AddressFormatId = GartaNiaDB.SQLDataReader.GetOrdinal("AddressFormatId")
                _ContextMenuId = GartaNiaDB.SQLDataReader.GetOrdinal("ContextMenuId")
                _PropertiesMenuId = GartaNiaDB.SQLDataReader.GetOrdinal("PropertiesMenuId")
                _RibbonMenuId = GartaNiaDB.SQLDataReader.GetOrdinal("RibbonMenuId")
                _DefaultNameFormat = GartaNiaDB.SQLDataReader.GetOrdinal("DefaultNameFormat")
                _DisableMerge = GartaNiaDB.SQLDataReader.GetOrdinal("DisableMerge")
                _EnableExcelReferences = GartaNiaDB.SQLDataReader.GetOrdinal("EnableExcelReferences")
                _IsStatusesEnabled = GartaNiaDB.SQLDataReader.GetOrdinal("IsStatusesEnabled")
                _DefaultStatus = GartaNiaDB.SQLDataReader.GetOrdinal("DefaultStatus")
                _DocumentNameCreatePattern = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentNameCreatePattern")
                _DocumentExportNamePattern = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentExportNamePattern")
                _OnDocumentImport = GartaNiaDB.SQLDataReader.GetOrdinal("OnDocumentImport")
                _DefaultDocumentDirection = GartaNiaDB.SQLDataReader.GetOrdinal("DefaultDocumentDirection")
                _IsDocumentDirectionMandatory = GartaNiaDB.SQLDataReader.GetOrdinal("IsDocumentDirectionMandatory")
                _DocumentTypeUsage = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentTypeUsage")
                _CheckInDesignId = GartaNiaDB.SQLDataReader.GetOrdinal("CheckInDesignId")
                _DocumentTypeAccessibility = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentTypeAccessibility")
            End Sub

            Public ReadOnly Property DocumentTypeId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DocumentTypeId)
                End Get
            End Property

            Public ReadOnly Property Description As String
                Get
                    Return GartaNiaDB.GetString(_Description)
                End Get
            End Property

            Public ReadOnly Property DesignId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DesignId)
                End Get
            End Property

            Public ReadOnly Property ProfileId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ProfileId)
                End Get
            End Property

            Public ReadOnly Property AddressFormatId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_AddressFormatId)
                End Get
            End Property

            Public ReadOnly Property ContextMenuId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ContextMenuId)
                End Get
            End Property

            Public ReadOnly Property PropertiesMenuId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_PropertiesMenuId)
                End Get
            End Property

            Public ReadOnly Property RibbonMenuId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_RibbonMenuId)
                End Get
            End Property

            Public ReadOnly Property DefaultNameFormat As String
                Get
                    Return GartaNiaDB.GetString(_DefaultNameFormat)
                End Get
            End Property

            Public ReadOnly Property DisableMerge As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_DisableMerge)
                End Get
            End Property

            Public ReadOnly Property EnableExcelReferences As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_EnableExcelReferences)
                End Get
            End Property

            Public ReadOnly Property IsStatusesEnabled As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_IsStatusesEnabled)
                End Get
            End Property

            Public ReadOnly Property DefaultStatus As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DefaultStatus)
                End Get
            End Property

            Public ReadOnly Property DocumentNameCreatePattern As String
                Get
                    Return GartaNiaDB.GetString(_DocumentNameCreatePattern)
                End Get
            End Property

            Public ReadOnly Property DocumentExportNamePattern As String
                Get
                    Return GartaNiaDB.GetString(_DocumentExportNamePattern)
                End Get
            End Property

            ''' <summary>
            ''' Converts the stored integer implicitly to OnDocumentImport, as in the other
            ''' wrappers.
            ''' </summary>
            Public ReadOnly Property OnDocumentImport As OnDocumentImport
                Get
                    Return GartaNiaDB.GetInteger(_OnDocumentImport)
                End Get
            End Property

            Public ReadOnly Property DefaultDocumentDirection As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DefaultDocumentDirection)
                End Get
            End Property

            Public ReadOnly Property IsDocumentDirectionMandatory As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_IsDocumentDirectionMandatory)
                End Get
            End Property

            Public ReadOnly Property DocumentTypeUsage As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DocumentTypeUsage)
                End Get
            End Property

            ''' <summary>
            ''' Lower-case d in the property name; it reads the CheckInDesignId ordinal, and
            ''' FillProperties calls it by this spelling.
            ''' </summary>
            Public ReadOnly Property CheckIndesignId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_CheckInDesignId)
                End Get
            End Property

            ''' <summary>
            ''' The last column mapped by this wrapper, copied onto the model's
            ''' DocumentTypeAccessibility as an integer.
            ''' </summary>
            Public ReadOnly Property DocumentTypeAccessibility As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DocumentTypeAccessibility)
                End Get
            End Property

        End Class

#End Region

    End Class

End Namespace
