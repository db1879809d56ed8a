' Loads, saves and deletes web file records in SQL Server through stored procedures. Each Load
' method calls one of the private functions that end in _DR to open a SqlDataReader. It wraps that
' reader in the matching nested class, which resolves column ordinals by name. It then copies each
' row into a new model object through the FillProperties overload for that wrapper type. Save and
' Delete build and run their commands directly. Every call opens its own connection, and readers
' are opened with CommandBehavior.CloseConnection, so closing the wrapper in each loader's Finally
' block is what releases the connection.
Imports Microsoft.Data.SqlClient

Namespace Model.Providers.Database.Web
  ''' <summary>
  ''' Provides the database-backed implementation of the base web file provider, overriding its
  ''' load, save and delete operations. No connection, command or reader is kept between calls, so
  ''' the only state an instance holds is the provider passed to its constructor.
  ''' </summary>
  Public Class WebFile : Inherits Fundamentals.Model.Providers.Web.WebFile

    ''' <summary>
    ''' The provider handed to the base here is read back through Me.Provider by DatabaseProvider.
    ''' It must therefore be the database Provider type, or the first database call will throw
    ''' InvalidCastException from the DirectCast.
    ''' </summary>
    Public Sub New(provider As Provider)
      MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' Central accessor for the database provider. It supplies the ConnectionString for every
    ''' connection in this class, the UserId that Save stamps on edits and uploads, and the provider
    ''' each newly created model object is bound to. DirectCast performs no conversion; it fails on
    ''' a provider of any other type.
    ''' </summary>
    Private ReadOnly Property DatabaseProvider As GartaNia.Fundamentals.Model.Providers.Database.Provider
      Get
        Return DirectCast(Me.Provider, GartaNia.Fundamentals.Model.Providers.Database.Provider)
      End Get
    End Property

    ''' <summary>
    ''' Looks up one web file by its integer id. The reader is opened by WebFileLoadById_DR, wrapped
    ''' so that columns are read by cached ordinal, and the first row, if any, is copied into a new
    ''' model object. loadData is forwarded to the procedure as a bit, so the procedure decides what
    ''' the Data column holds when it is False.
    ''' </summary>
    Public Overrides Function LoadById(webFileId As Integer, loadData As Boolean) As Fundamentals.Model.Web.WebFile
      Dim objectData As Fundamentals.Model.Web.WebFile
      ' Declared outside the Try so the Finally block can reach it. If WebFileLoadById_DR throws
      ' before the assignment, dr is still Nothing and the guarded Close is skipped, letting the
      ' original exception propagate.
      Dim dr As WebFileLoadById

      Try
        ' Wrapping happens immediately after the reader opens, so the wrapper's ordinal lookup
        ' sees the result set's columns before any row is read.
        dr = New WebFileLoadById(Me.WebFileLoadById_DR(webFileId, loadData))
        ' Uses If rather than While, so at most one row is consumed. Any further rows the
        ' procedure returns are left unread and discarded when the reader closes.
        If dr.Read Then
          ' Each loaded object is created against the same database provider that fetched it, so
          ' later operations on the object go through this provider.
          objectData = GartaNia.Fundamentals.Model.Web.WebFile.Create(Me.DatabaseProvider)
          Me.FillProperties(objectData, dr)
        End If
      Finally
        ' Because the reader was opened with CloseConnection, closing it here also closes the
        ' connection the _DR function opened. The connection is released on success, on no rows,
        ' and on an exception thrown while filling properties.
        If dr IsNot Nothing Then dr.Close()
      End Try

      ' objectData is assigned only inside the If, so when no row matches this returns Nothing.
      ' For example, an id with no record gives Nothing rather than an empty object, and callers
      ' must test for it.
      Return objectData
    End Function

    ''' <summary>
    ''' Overload for the by-id wrapper. The compiler picks among the FillProperties overloads by the
    ''' static type of dr, so each loader reaches its own copy. Every overload copies the same 17
    ''' properties, and one of them also copies DocumentId. It reads the wrapper's current row, so
    ''' it is only valid after Read has returned True.
    ''' </summary>
    Private Sub FillProperties(objectData As Fundamentals.Model.Web.WebFile, dr As WebFileLoadById)
      objectData.WebFileId = dr.WebFileId
      objectData.Name = dr.Name
      objectData.ParentId = dr.ParentId
      objectData.Created = dr.Created
      objectData.CreatedBy = dr.CreatedBy
      objectData.Data = dr.Data
      objectData.DataSize = dr.DataSize
      objectData.Extension = dr.Extension
      objectData.IsImage = dr.IsImage
      objectData.ImageHeight = dr.ImageHeight
      objectData.ImageWidth = dr.ImageWidth
      objectData.ImageThumb = dr.ImageThumb
      objectData.WebFileGuid = dr.WebFileGuid
      objectData.LastEdited = dr.LastEdited
      objectData.LastEditedBy = dr.LastEditedBy
      objectData.LastUploaded = dr.LastUploaded
      objectData.LastUploadedBy = dr.LastUploadedBy
    End Sub

    ''' <summary>
    ''' Runs WebFile_Delete for the given id. The call returns nothing and reads no row count, so
    ''' whether an unknown id is an error is up to the procedure; any SQL error surfaces as an
    ''' exception after the Finally closes the connection.
    ''' </summary>
    Public Overrides Sub Delete(webFileId As Integer)
      ' The connection is created outside the Try but opened inside it. If Open fails, the Finally
      ' still calls Close, which does not throw on a connection that never opened.
      Dim db As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
      Dim cmd As New SqlCommand("WebFile_Delete", db)
      With cmd.Parameters
        .Add("@WebFileId", SqlDbType.Int).Value = webFileId
      End With
      ' StoredProcedure makes SqlClient treat the command text as a procedure name and bind the
      ' named parameters to it, rather than running the text as a SQL batch.
      cmd.CommandType = CommandType.StoredProcedure
      Try
        db.Open()
        cmd.ExecuteNonQuery()
      Finally
        ' Closing in Finally returns the connection to the pool even when ExecuteNonQuery raises
        ' an error. The exception itself is not caught here and reaches the caller.
        db.Close()
      End Try
    End Sub

    ''' <summary>
    ''' Sends the whole object to WebFile_Save and returns the integer the procedure RETURNs.
    ''' WebFileId = 0 is treated as a new record for the Created, LastEdited and LastEditedBy
    ''' choices below. The presence of Data decides whether the upload stamps are refreshed. Audit
    ''' users come from DatabaseProvider.UserId except CreatedBy, which is taken from the object.
    ''' </summary>
    Public Overrides Function Save(webFile As Fundamentals.Model.Web.WebFile) As Integer
      Dim db As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
      Dim cmd As New SqlCommand("WebFile_Save", db)
      With cmd.Parameters
        ' A zero id is sent as 0. The same zero test drives the timestamp choices below, so new
        ' and existing records are stamped differently within one procedure call.
        .Add("@WebFileId", SqlDbType.Int).Value = webFile.WebFileId
        ' No size is given for this NVarChar parameter, so SqlClient infers the size from the
        ' value being sent.
        .Add("@Name", SqlDbType.NVarChar).Value = webFile.Name
        .Add("@ParentId", SqlDbType.Int).Value = webFile.ParentId
        ' A Data value of Nothing goes through Null2ByteArray rather than being bound directly. A
        ' non-empty array is sent unchanged.
        .Add("@Data", SqlDbType.VarBinary).Value = If(webFile.Data Is Nothing, Fundamentals.General.Null2ByteArray(webFile.Data), webFile.Data)
        ' DataSize is sent as the object holds it and is not recomputed here from the length of
        ' Data.
        .Add("@DataSize", SqlDbType.Int).Value = webFile.DataSize
        ' New records (WebFileId = 0) get the current UTC time as Created, ignoring the object's
        ' value. Existing records send their stored Created through GetSqlDateOrDBNull.
        .Add("@Created", SqlDbType.DateTime).Value = If(webFile.WebFileId = 0, DateTime.UtcNow, Functions.DateTime.GetSqlDateOrDBNull(webFile.Created))
        ' CreatedBy always comes from the object, unlike the edit and upload user ids, which may
        ' come from DatabaseProvider.UserId.
        .Add("@CreatedBy", SqlDbType.Int).Value = webFile.CreatedBy
        .Add("@Extension", SqlDbType.NVarChar).Value = webFile.Extension
        ' The Boolean is bound to a Bit parameter, so True and False travel as 1 and 0.
        .Add("@IsImage", SqlDbType.Bit).Value = webFile.IsImage
        .Add("@ImageHeight", SqlDbType.Int).Value = webFile.ImageHeight
        .Add("@ImageWidth", SqlDbType.Int).Value = webFile.ImageWidth
        ' The thumbnail is sent exactly as the object holds it, without the Nothing branch that
        ' Data receives.
        .Add("@ImageThumb", SqlDbType.VarBinary).Value = webFile.ImageThumb
        ' The Guid is taken from the object and is not generated here, so a new object must
        ' already carry the value to be stored.
        .Add("@WebFileGuid", SqlDbType.UniqueIdentifier).Value = webFile.WebFileGuid
        ' This branch is the reverse of Created: new records keep the object's LastEdited (via
        ' GetSqlDateOrDBNull), and existing records are stamped with the current UTC time. For
        ' example, WebFileId 42 gets UtcNow, while WebFileId 0 gets whatever the object carried.
        .Add("@LastEdited", SqlDbType.DateTime).Value = If(webFile.WebFileId = 0, Functions.DateTime.GetSqlDateOrDBNull(webFile.LastEdited), DateTime.UtcNow)
        ' Follows the same split as LastEdited. A new record sends its own LastEditedBy through
        ' GetIntegerOrDBNull, and an existing record is attributed to DatabaseProvider.UserId.
        .Add("@LastEditedBy", SqlDbType.Int).Value = If(webFile.WebFileId = 0, Functions.Integer.GetIntegerOrDBNull(webFile.LastEditedBy), DatabaseProvider.UserId)
        ' Upload stamps depend on whether bytes are being sent, not on whether the record is new.
        ' With Data present, LastUploaded becomes UtcNow. With Data as Nothing, the object's
        ' previous LastUploaded is passed back through GetSqlDateOrDBNull.
        .Add("@LastUploaded", SqlDbType.DateTime).Value = If(webFile.Data Is Nothing, Functions.DateTime.GetSqlDateOrDBNull(webFile.LastUploaded), DateTime.UtcNow)
        ' Mirrors LastUploaded. A save that carries Data is attributed to DatabaseProvider.UserId;
        ' a metadata-only save resends the object's LastUploadedBy.
        .Add("@LastUploadedBy", SqlDbType.Int).Value = If(webFile.Data Is Nothing, Functions.Integer.GetIntegerOrDBNull(webFile.LastUploadedBy), DatabaseProvider.UserId)
        ' A ReturnValue parameter receives the integer from the procedure's RETURN statement. Its
        ' value is populated only after the command has run, which is why it is read after
        ' ExecuteNonQuery.
        .Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
      End With
      cmd.CommandType = CommandType.StoredProcedure
      Try
        db.Open()
        cmd.ExecuteNonQuery()
      Finally
        ' The connection is both closed and disposed in Finally, so it is released even when the
        ' procedure raises an error.
        db.Close()
        db.Dispose()
      End Try
      ' The return value stays on the parameter object after the connection is gone, so reading it
      ' after Dispose still gives the value from this execution.
      Return CInt(cmd.Parameters("@ReturnId").Value)
    End Function

    ''' <summary>
    ''' Returns every web file the WebFile_LoadAll procedure yields. No loadData flag is passed, so
    ''' which columns are filled, including Data, is fixed by that procedure.
    ''' </summary>
    Public Overrides Function LoadAll() As GartaNiaObjectList(Of Fundamentals.Model.Web.WebFile)
      ' The list is created before the Try, so a result set with no rows returns an empty list
      ' rather than Nothing.
      Dim objectList As New GartaNiaObjectList(Of Fundamentals.Model.Web.WebFile)
      Dim objectData As Fundamentals.Model.Web.WebFile
      Dim dr As WebFileLoadAll

      Try
        dr = New WebFileLoadAll(Me.WebFileLoadAll_DR())
        ' While consumes every row. Each pass advances the reader, so the wrapper's getters always
        ' refer to the row just read.
        While dr.Read
          ' A fresh object is created per row. Reusing one instance would make every list entry
          ' the same object holding the last row's values.
          objectData = GartaNia.Fundamentals.Model.Web.WebFile.Create(Me.DatabaseProvider)
          Me.FillProperties(objectData, dr)
          objectList.Add(objectData)
        End While
      Finally
        ' Closing the wrapper also closes the connection, because the reader was opened with
        ' CloseConnection. This also runs if an exception is thrown partway through the loop, in
        ' which case the partly built list is discarded.
        If dr IsNot Nothing Then dr.Close()
      End Try

      ' The list order is the order in which the procedure returned the rows; no sorting is done
      ' here.
      Return objectList
    End Function

    ''' <summary>
    ''' Overload used by LoadAll. Its body matches the by-id overload because both wrapper types
    ''' expose the same 17 properties, but the parameter type differs, so each needs its own copy.
    ''' </summary>
    Private Sub FillProperties(objectData As Fundamentals.Model.Web.WebFile, dr As WebFileLoadAll)
      objectData.WebFileId = dr.WebFileId
      objectData.Name = dr.Name
      objectData.ParentId = dr.ParentId
      objectData.Created = dr.Created
      objectData.CreatedBy = dr.CreatedBy
      objectData.Data = dr.Data
      objectData.DataSize = dr.DataSize
      objectData.Extension = dr.Extension
      objectData.IsImage = dr.IsImage
      objectData.ImageHeight = dr.ImageHeight
      objectData.ImageWidth = dr.ImageWidth
      objectData.ImageThumb = dr.ImageThumb
      objectData.WebFileGuid = dr.WebFileGuid
      objectData.LastEdited = dr.LastEdited
      objectData.LastEditedBy = dr.LastEditedBy
      objectData.LastUploaded = dr.LastUploaded
      objectData.LastUploadedBy = dr.LastUploadedBy
    End Sub
    ''' <summary>
    ''' Returns the web files the WebFile_LoadByParent procedure associates with parentId, as a
    ''' possibly empty list. No loadData flag exists for this call, so Data is filled however that
    ''' procedure chooses.
    ''' </summary>
    Public Overrides Function LoadByParent(parentId As Integer) As GartaNiaObjectList(Of Fundamentals.Model.Web.WebFile)
      Dim objectList As New GartaNiaObjectList(Of Fundamentals.Model.Web.WebFile)
      Dim objectData As Fundamentals.Model.Web.WebFile
      Dim dr As WebFileLoadByParent

      Try
        ' parentId is the only parameter; it is sent as an Int by WebFileLoadByParent_DR.
        dr = New WebFileLoadByParent(Me.WebFileLoadByParent_DR(parentId))
        While dr.Read
          objectData = GartaNia.Fundamentals.Model.Web.WebFile.Create(Me.DatabaseProvider)
          ' Resolves to the LoadByParent overload because dr is declared as WebFileLoadByParent.
          Me.FillProperties(objectData, dr)
          objectList.Add(objectData)
        End While
      Finally
        ' As in the other loaders, this Close also closes the connection, and it is skipped only
        ' when opening the reader itself failed.
        If dr IsNot Nothing Then dr.Close()
      End Try

      Return objectList
    End Function

    ''' <summary>
    ''' Copies the current by-parent row into the object. The ParentId copied back should equal the
    ''' parentId requested, but that depends on the procedure's filter.
    ''' </summary>
    Private Sub FillProperties(objectData As Fundamentals.Model.Web.WebFile, dr As WebFileLoadByParent)
      objectData.WebFileId = dr.WebFileId
      objectData.Name = dr.Name
      objectData.ParentId = dr.ParentId
      objectData.Created = dr.Created
      objectData.CreatedBy = dr.CreatedBy
      objectData.Data = dr.Data
      objectData.DataSize = dr.DataSize
      objectData.Extension = dr.Extension
      objectData.IsImage = dr.IsImage
      objectData.ImageHeight = dr.ImageHeight
      objectData.ImageWidth = dr.ImageWidth
      objectData.ImageThumb = dr.ImageThumb
      objectData.WebFileGuid = dr.WebFileGuid
      objectData.LastEdited = dr.LastEdited
      objectData.LastEditedBy = dr.LastEditedBy
      objectData.LastUploaded = dr.LastUploaded
      objectData.LastUploadedBy = dr.LastUploadedBy
    End Sub

    ''' <summary>
    ''' Finds a single web file by a path string. How the path is matched (separators, case, partial
    ''' paths) is decided inside WebFile_LoadByPath, since the string is passed through unchanged.
    ''' Like LoadById, it returns Nothing when no row comes back.
    ''' </summary>
    Public Overrides Function LoadByPath(path As String, loadData As Boolean) As Fundamentals.Model.Web.WebFile
      Dim objectData As Fundamentals.Model.Web.WebFile
      Dim dr As WebFileLoadByPath

      Try
        ' Both the path and the loadData flag are forwarded to the procedure; nothing is trimmed
        ' or validated here, so an empty path string is sent as is.
        dr = New WebFileLoadByPath(Me.WebFileLoadByPath_DR(path, loadData))
        ' Only the first row is used, so if several files matched the path, the first one the
        ' procedure returns wins.
        If dr.Read Then
          objectData = GartaNia.Fundamentals.Model.Web.WebFile.Create(Me.DatabaseProvider)
          Me.FillProperties(objectData, dr)
        End If
      Finally
        ' The guarded Close covers the case where WebFileLoadByPath_DR threw and left dr as
        ' Nothing.
        If dr IsNot Nothing Then dr.Close()
      End Try

      ' Returns Nothing for a path with no match, because objectData is assigned only inside the
      ' If.
      Return objectData
    End Function

    ''' <summary>
    ''' Overload for the by-path wrapper; it copies the same 17 properties from the current row.
    ''' </summary>
    Private Sub FillProperties(objectData As Fundamentals.Model.Web.WebFile, dr As WebFileLoadByPath)
      objectData.WebFileId = dr.WebFileId
      objectData.Name = dr.Name
      objectData.ParentId = dr.ParentId
      objectData.Created = dr.Created
      objectData.CreatedBy = dr.CreatedBy
      objectData.Data = dr.Data
      objectData.DataSize = dr.DataSize
      objectData.Extension = dr.Extension
      objectData.IsImage = dr.IsImage
      objectData.ImageHeight = dr.ImageHeight
      objectData.ImageWidth = dr.ImageWidth
      objectData.ImageThumb = dr.ImageThumb
      objectData.WebFileGuid = dr.WebFileGuid
      objectData.LastEdited = dr.LastEdited
      objectData.LastEditedBy = dr.LastEditedBy
      objectData.LastUploaded = dr.LastUploaded
      objectData.LastUploadedBy = dr.LastUploadedBy
    End Sub

    ''' <summary>
    ''' Finds a single web file by its WebFileGuid, returning Nothing when no row matches. loadData
    ''' is forwarded so the procedure can decide what the Data column carries.
    ''' </summary>
    Public Overrides Function LoadByGuid(webFileGuid As Guid, loadData As Boolean) As Fundamentals.Model.Web.WebFile
      Dim objectData As Fundamentals.Model.Web.WebFile
      Dim dr As WebFileLoadByGuid

      Try
        ' The Guid is bound as UniqueIdentifier in WebFileLoadByGuid_DR, so no string conversion
        ' takes place.
        dr = New WebFileLoadByGuid(Me.WebFileLoadByGuid_DR(webFileGuid, loadData))
        ' Reads at most one row; if several rows share the Guid, only the first returned is used.
        If dr.Read Then
          objectData = GartaNia.Fundamentals.Model.Web.WebFile.Create(Me.DatabaseProvider)
          Me.FillProperties(objectData, dr)
        End If
      Finally
        ' Closing the wrapper releases the connection, whether or not a row was found.
        If dr IsNot Nothing Then dr.Close()
      End Try

      Return objectData
    End Function

    ''' <summary>
    ''' Overload for the by-Guid wrapper. WebFileGuid is copied back from the row, so the object
    ''' carries the database value rather than the argument.
    ''' </summary>
    Private Sub FillProperties(objectData As Fundamentals.Model.Web.WebFile, dr As WebFileLoadByGuid)
      objectData.WebFileId = dr.WebFileId
      objectData.Name = dr.Name
      objectData.ParentId = dr.ParentId
      objectData.Created = dr.Created
      objectData.CreatedBy = dr.CreatedBy
      objectData.Data = dr.Data
      objectData.DataSize = dr.DataSize
      objectData.Extension = dr.Extension
      objectData.IsImage = dr.IsImage
      objectData.ImageHeight = dr.ImageHeight
      objectData.ImageWidth = dr.ImageWidth
      objectData.ImageThumb = dr.ImageThumb
      objectData.WebFileGuid = dr.WebFileGuid
      objectData.LastEdited = dr.LastEdited
      objectData.LastEditedBy = dr.LastEditedBy
      objectData.LastUploaded = dr.LastUploaded
      objectData.LastUploadedBy = dr.LastUploadedBy
    End Sub

    ''' <summary>
    ''' Loads the web files that WebFile_LoadDocumentStreamImagesByDocumentId returns for one
    ''' document id. The result is a list that is empty, not Nothing, when there are no rows.
    ''' loadData is forwarded as a bit so the caller can choose whether the payload is requested.
    ''' </summary>
    Public Overrides Function LoadDocumentStreamImagesByDocumentId(documentId As Integer, loadData As Boolean) As GartaNiaObjectList(Of Fundamentals.Model.Web.WebFile)
      Dim objectList As New GartaNiaObjectList(Of Fundamentals.Model.Web.WebFile)
      Dim objectData As Fundamentals.Model.Web.WebFile
      Dim dr As WebFileLoadDocumentStreamImagesByDocumentId

      Try
        ' The reader is opened and wrapped in one step. If opening fails, dr stays Nothing and the
        ' Finally skips Close.
        dr = New WebFileLoadDocumentStreamImagesByDocumentId(Me.WebFileLoadDocumentStreamImagesByDocumentId_DR(documentId, loadData))
        While dr.Read
          objectData = GartaNia.Fundamentals.Model.Web.WebFile.Create(Me.DatabaseProvider)
          ' Resolves to the single-document overload, which does not set DocumentId on the object.
          Me.FillProperties(objectData, dr)
          objectList.Add(objectData)
        End While
      Finally
        ' Closing here also closes the connection, including when the loop stops because of an
        ' exception.
        If dr IsNot Nothing Then dr.Close()
      End Try

      Return objectList
    End Function

    ''' <summary>
    ''' Overload for the single-document wrapper. Unlike the multi-document overload, it copies only
    ''' the 17 common properties and leaves DocumentId as the object already had it, because this
    ''' wrapper does not read that column.
    ''' </summary>
    Private Sub FillProperties(objectData As Fundamentals.Model.Web.WebFile, dr As WebFileLoadDocumentStreamImagesByDocumentId)
      objectData.WebFileId = dr.WebFileId
      objectData.Name = dr.Name
      objectData.ParentId = dr.ParentId
      objectData.Created = dr.Created
      objectData.CreatedBy = dr.CreatedBy
      objectData.Data = dr.Data
      objectData.DataSize = dr.DataSize
      objectData.Extension = dr.Extension
      objectData.IsImage = dr.IsImage
      objectData.ImageHeight = dr.ImageHeight
      objectData.ImageWidth = dr.ImageWidth
      objectData.ImageThumb = dr.ImageThumb
      objectData.WebFileGuid = dr.WebFileGuid
      objectData.LastEdited = dr.LastEdited
      objectData.LastEditedBy = dr.LastEditedBy
      objectData.LastUploaded = dr.LastUploaded
      objectData.LastUploadedBy = dr.LastUploadedBy
    End Sub

    ''' <summary>
    ''' Same as the single-document load, but takes several document ids in one string. The string
    ''' is passed to WebFile_LoadDocumentStreamImagesByDocumentIds unchanged, so its format is
    ''' whatever that procedure parses. Each row also carries a DocumentId, which is copied onto the
    ''' object.
    ''' </summary>
    Public Overrides Function LoadDocumentStreamImagesByDocumentIds(documentIds As String, loadData As Boolean) As GartaNiaObjectList(Of Fundamentals.Model.Web.WebFile)
      Dim objectList As New GartaNiaObjectList(Of Fundamentals.Model.Web.WebFile)
      Dim objectData As Fundamentals.Model.Web.WebFile
      Dim dr As WebFileLoadDocumentStreamImagesByDocumentIds

      Try
        ' documentIds is bound as NVarChar with no size set, so its length is inferred from the
        ' string sent.
        dr = New WebFileLoadDocumentStreamImagesByDocumentIds(Me.WebFileLoadDocumentStreamImagesByDocumentIds_DR(documentIds, loadData))
        While dr.Read
          objectData = GartaNia.Fundamentals.Model.Web.WebFile.Create(Me.DatabaseProvider)
          ' Resolves to the overload that also copies DocumentId, because dr is declared as the
          ' multi-document wrapper type.
          Me.FillProperties(objectData, dr)
          objectList.Add(objectData)
        End While
      Finally
        ' The Finally closes the wrapper, and with it the connection, even if copying a row
        ' throws.
        If dr IsNot Nothing Then dr.Close()
      End Try

      Return objectList
    End Function

    ''' <summary>
    ''' Overload for the multi-document wrapper. It copies the 17 common properties and then
    ''' DocumentId.
    ''' </summary>
    Private Sub FillProperties(objectData As Fundamentals.Model.Web.WebFile, dr As WebFileLoadDocumentStreamImagesByDocumentIds)
      objectData.WebFileId = dr.WebFileId
      objectData.Name = dr.Name
      objectData.ParentId = dr.ParentId
      objectData.Created = dr.Created
      objectData.CreatedBy = dr.CreatedBy
      objectData.Data = dr.Data
      objectData.DataSize = dr.DataSize
      objectData.Extension = dr.Extension
      objectData.IsImage = dr.IsImage
      objectData.ImageHeight = dr.ImageHeight
      objectData.ImageWidth = dr.ImageWidth
      objectData.ImageThumb = dr.ImageThumb
      objectData.WebFileGuid = dr.WebFileGuid
      objectData.LastEdited = dr.LastEdited
      objectData.LastEditedBy = dr.LastEditedBy
      objectData.LastUploaded = dr.LastUploaded
      objectData.LastUploadedBy = dr.LastUploadedBy

      ' This is the only FillProperties overload that sets DocumentId. With ids for two documents
      ' in one call, each returned object therefore records which of the two it came from.
      objectData.DocumentId = dr.DocumentId
    End Sub

#Region " Stored Procedure Wrapper Classes "

    ''' <summary>
    ''' Typed view over the WebFile_LoadById reader. The column positions are looked up once by name
    ''' in GetOrdinal, and each property then reads the current row by that cached position, so
    ''' callers never handle ordinals or raw readers.
    ''' </summary>
    Private Class WebFileLoadById : Inherits Provider.StoredProcedureWrapperBase

      ''' <summary>
      ''' Each of these fields holds a column ordinal, not a column value; that is why they are all
      ''' Integer, whatever the column's type.
      ''' </summary>
      Private _WebFileId As Integer
      Private _Name As Integer
      Private _ParentId As Integer
      Private _Created As Integer
      Private _CreatedBy As Integer
      Private _Data As Integer
      Private _DataSize As Integer
      Private _Extension As Integer
      Private _IsImage As Integer
      Private _ImageHeight As Integer
      Private _ImageWidth As Integer
      Private _ImageThumb As Integer
      Private _WebFileGuid As Integer
      Private _LastEdited As Integer
      Private _LastEditedBy As Integer
      Private _LastUploaded As Integer
      Private _LastUploadedBy As Integer

      ''' <summary>
      ''' The reader is handed to the base wrapper, which exposes it to this class through
      ''' GartaNiaDB.
      ''' </summary>
      Public Sub New(dataReader As SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' Resolves each column by name. SqlDataReader.GetOrdinal throws IndexOutOfRangeException for
      ''' a name that is not in the result set, so the procedure must return every one of these 17
      ''' columns, including Data when loadData is False.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        _WebFileId = GartaNiaDB.SQLDataReader.GetOrdinal("WebFileId")
        _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
        _ParentId = GartaNiaDB.SQLDataReader.GetOrdinal("ParentId")
        _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
        _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
        _Data = GartaNiaDB.SQLDataReader.GetOrdinal("Data")
        _DataSize = GartaNiaDB.SQLDataReader.GetOrdinal("DataSize")
        _Extension = GartaNiaDB.SQLDataReader.GetOrdinal("Extension")
        _IsImage = GartaNiaDB.SQLDataReader.GetOrdinal("IsImage")
        _ImageHeight = GartaNiaDB.SQLDataReader.GetOrdinal("ImageHeight")
        _ImageWidth = GartaNiaDB.SQLDataReader.GetOrdinal("ImageWidth")
        _ImageThumb = GartaNiaDB.SQLDataReader.GetOrdinal("ImageThumb")
        _WebFileGuid = GartaNiaDB.SQLDataReader.GetOrdinal("WebFileGuid")
        _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
        _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
        _LastUploaded = GartaNiaDB.SQLDataReader.GetOrdinal("LastUploaded")
        _LastUploadedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastUploadedBy")
      End Sub

      ''' <summary>
      ''' Reads the id column of the current row through the cached ordinal; it is meaningful only
      ''' after Read has returned True.
      ''' </summary>
      Public ReadOnly Property WebFileId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_WebFileId)
        End Get
      End Property

      Public ReadOnly Property Name() As String
        Get
          Return GartaNiaDB.GetString(_Name)
        End Get
      End Property

      Public ReadOnly Property ParentId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_ParentId)
        End Get
      End Property

      Public ReadOnly Property Created() As Date
        Get
          Return GartaNiaDB.GetDateTime(_Created)
        End Get
      End Property

      Public ReadOnly Property CreatedBy() As Integer
        Get
          Return GartaNiaDB.GetInteger(_CreatedBy)
        End Get
      End Property

      ''' <summary>
      ''' Returns the payload column through GetByteArray. What it yields when the procedure omitted
      ''' the bytes for loadData = False depends on that helper and the procedure's output.
      ''' </summary>
      Public ReadOnly Property Data() As Byte()
        Get
          Return GartaNiaDB.GetByteArray(_Data)
        End Get
      End Property

      Public ReadOnly Property DataSize() As Integer
        Get
          Return GartaNiaDB.GetInteger(_DataSize)
        End Get
      End Property

      Public ReadOnly Property Extension() As String
        Get
          Return GartaNiaDB.GetString(_Extension)
        End Get
      End Property

      ''' <summary>
      ''' The bit column is read through GetBoolean, which is the counterpart of the Bit parameter
      ''' Save sends.
      ''' </summary>
      Public ReadOnly Property IsImage() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_IsImage)
        End Get
      End Property

      Public ReadOnly Property ImageHeight() As Integer
        Get
          Return GartaNiaDB.GetInteger(_ImageHeight)
        End Get
      End Property

      Public ReadOnly Property ImageWidth() As Integer
        Get
          Return GartaNiaDB.GetInteger(_ImageWidth)
        End Get
      End Property

      Public ReadOnly Property ImageThumb() As Byte()
        Get
          Return GartaNiaDB.GetByteArray(_ImageThumb)
        End Get
      End Property

      ''' <summary>
      ''' Read as a Guid, matching the UniqueIdentifier type used when saving and when looking up by
      ''' Guid.
      ''' </summary>
      Public ReadOnly Property WebFileGuid() As Guid
        Get
          Return GartaNiaDB.GetGuid(_WebFileGuid)
        End Get
      End Property

      Public ReadOnly Property LastEdited() As Date
        Get
          Return GartaNiaDB.GetDateTime(_LastEdited)
        End Get
      End Property

      Public ReadOnly Property LastEditedBy() As Integer
        Get
          Return GartaNiaDB.GetInteger(_LastEditedBy)
        End Get
      End Property

      ''' <summary>
      ''' LastUploaded is the timestamp Save refreshes only when it sends Data.
      ''' </summary>
      Public ReadOnly Property LastUploaded() As Date
        Get
          Return GartaNiaDB.GetDateTime(_LastUploaded)
        End Get
      End Property

      Public ReadOnly Property LastUploadedBy() As Integer
        Get
          Return GartaNiaDB.GetInteger(_LastUploadedBy)
        End Get
      End Property

    End Class

    ''' <summary>
    ''' Typed view over the WebFile_LoadAll reader, with the same 17 columns as the by-id wrapper.
    ''' Its ordinals are reused for every row LoadAll's loop reads.
    ''' </summary>
    Private Class WebFileLoadAll : Inherits Provider.StoredProcedureWrapperBase

      ''' <summary>
      ''' Ordinal holders, filled once by GetOrdinal and then read for each row of the result set.
      ''' </summary>
      Private _WebFileId As Integer
      Private _Name As Integer
      Private _ParentId As Integer
      Private _Created As Integer
      Private _CreatedBy As Integer
      Private _Data As Integer
      Private _DataSize As Integer
      Private _Extension As Integer
      Private _IsImage As Integer
      Private _ImageHeight As Integer
      Private _ImageWidth As Integer
      Private _ImageThumb As Integer
      Private _WebFileGuid As Integer
      Private _LastEdited As Integer
      Private _LastEditedBy As Integer
      Private _LastUploaded As Integer
      Private _LastUploadedBy As Integer

      ''' <summary>
      ''' Takes the reader opened by WebFileLoadAll_DR and passes it to the base wrapper.
      ''' </summary>
      Public Sub New(dataReader As SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' The column lookups run once per result set rather than once per row, which is what allows
      ''' the While loop in LoadAll to read columns by position.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        _WebFileId = GartaNiaDB.SQLDataReader.GetOrdinal("WebFileId")
        _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
        _ParentId = GartaNiaDB.SQLDataReader.GetOrdinal("ParentId")
        _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
        _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
        _Data = GartaNiaDB.SQLDataReader.GetOrdinal("Data")
        _DataSize = GartaNiaDB.SQLDataReader.GetOrdinal("DataSize")
        _Extension = GartaNiaDB.SQLDataReader.GetOrdinal("Extension")
        _IsImage = GartaNiaDB.SQLDataReader.GetOrdinal("IsImage")
        _ImageHeight = GartaNiaDB.SQLDataReader.GetOrdinal("ImageHeight")
        _ImageWidth = GartaNiaDB.SQLDataReader.GetOrdinal("ImageWidth")
        _ImageThumb = GartaNiaDB.SQLDataReader.GetOrdinal("ImageThumb")
        _WebFileGuid = GartaNiaDB.SQLDataReader.GetOrdinal("WebFileGuid")
        _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
        _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
        _LastUploaded = GartaNiaDB.SQLDataReader.GetOrdinal("LastUploaded")
        _LastUploadedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastUploadedBy")
      End Sub

      ''' <summary>
      ''' Reads the current row's id through the cached ordinal; after each Read it reflects the new
      ''' row.
      ''' </summary>
      Public ReadOnly Property WebFileId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_WebFileId)
        End Get
      End Property

      Public ReadOnly Property Name() As String
        Get
          Return GartaNiaDB.GetString(_Name)
        End Get
      End Property

      Public ReadOnly Property ParentId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_ParentId)
        End Get
      End Property

      Public ReadOnly Property Created() As Date
        Get
          Return GartaNiaDB.GetDateTime(_Created)
        End Get
      End Property

      Public ReadOnly Property CreatedBy() As Integer
        Get
          Return GartaNiaDB.GetInteger(_CreatedBy)
        End Get
      End Property

      ''' <summary>
      ''' Payload bytes for the current row. WebFileLoadAll_DR sends no loadData flag, so whether
      ''' this column holds data is fixed by the procedure.
      ''' </summary>
      Public ReadOnly Property Data() As Byte()
        Get
          Return GartaNiaDB.GetByteArray(_Data)
        End Get
      End Property

      Public ReadOnly Property DataSize() As Integer
        Get
          Return GartaNiaDB.GetInteger(_DataSize)
        End Get
      End Property

      Public ReadOnly Property Extension() As String
        Get
          Return GartaNiaDB.GetString(_Extension)
        End Get
      End Property

      Public ReadOnly Property IsImage() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_IsImage)
        End Get
      End Property

      Public ReadOnly Property ImageHeight() As Integer
        Get
          Return GartaNiaDB.GetInteger(_ImageHeight)
        End Get
      End Property

      Public ReadOnly Property ImageWidth() As Integer
        Get
          Return GartaNiaDB.GetInteger(_ImageWidth)
        End Get
      End Property

      ''' <summary>
      ''' Thumbnail bytes, read with the same helper as Data.
      ''' </summary>
      Public ReadOnly Property ImageThumb() As Byte()
        Get
          Return GartaNiaDB.GetByteArray(_ImageThumb)
        End Get
      End Property

      Public ReadOnly Property WebFileGuid() As Guid
        Get
          Return GartaNiaDB.GetGuid(_WebFileGuid)
        End Get
      End Property

      Public ReadOnly Property LastEdited() As Date
        Get
          Return GartaNiaDB.GetDateTime(_LastEdited)
        End Get
      End Property

      Public ReadOnly Property LastEditedBy() As Integer
        Get
          Return GartaNiaDB.GetInteger(_LastEditedBy)
        End Get
      End Property

      ''' <summary>
      ''' The upload timestamp of the current row, read as a Date through GetDateTime.
      ''' </summary>
      Public ReadOnly Property LastUploaded() As Date
        Get
          Return GartaNiaDB.GetDateTime(_LastUploaded)
        End Get
      End Property

      Public ReadOnly Property LastUploadedBy() As Integer
        Get
          Return GartaNiaDB.GetInteger(_LastUploadedBy)
        End Get
      End Property

    End Class

    ''' <summary>
    ''' Typed view over the WebFile_LoadByParent reader, exposing the same 17 columns read by cached
    ''' ordinal.
    ''' </summary>
    Private Class WebFileLoadByParent : Inherits Provider.StoredProcedureWrapperBase

      ''' <summary>
      ''' Each field stores the position of the column its name matches, resolved in GetOrdinal.
      ''' </summary>
      Private _WebFileId As Integer
      Private _Name As Integer
      Private _ParentId As Integer
      Private _Created As Integer
      Private _CreatedBy As Integer
      Private _Data As Integer
      Private _DataSize As Integer
      Private _Extension As Integer
      Private _IsImage As Integer
      Private _ImageHeight As Integer
      Private _ImageWidth As Integer
      Private _ImageThumb As Integer
      Private _WebFileGuid As Integer
      Private _LastEdited As Integer
      Private _LastEditedBy As Integer
      Private _LastUploaded As Integer
      Private _LastUploadedBy As Integer

      ''' <summary>
      ''' Wraps the reader that WebFileLoadByParent_DR opened with CloseConnection.
      ''' </summary>
      Public Sub New(dataReader As SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' A missing column in the by-parent procedure's result makes this throw, and LoadByParent's
      ''' Finally then closes the reader.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        _WebFileId = GartaNiaDB.SQLDataReader.GetOrdinal("WebFileId")
        _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
        _ParentId = GartaNiaDB.SQLDataReader.GetOrdinal("ParentId")
        _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
        _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
        _Data = GartaNiaDB.SQLDataReader.GetOrdinal("Data")
        _DataSize = GartaNiaDB.SQLDataReader.GetOrdinal("DataSize")
        _Extension = GartaNiaDB.SQLDataReader.GetOrdinal("Extension")
        _IsImage = GartaNiaDB.SQLDataReader.GetOrdinal("IsImage")
        _ImageHeight = GartaNiaDB.SQLDataReader.GetOrdinal("ImageHeight")
        _ImageWidth = GartaNiaDB.SQLDataReader.GetOrdinal("ImageWidth")
        _ImageThumb = GartaNiaDB.SQLDataReader.GetOrdinal("ImageThumb")
        _WebFileGuid = GartaNiaDB.SQLDataReader.GetOrdinal("WebFileGuid")
        _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
        _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
        _LastUploaded = GartaNiaDB.SQLDataReader.GetOrdinal("LastUploaded")
        _LastUploadedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastUploadedBy")
      End Sub

      Public ReadOnly Property WebFileId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_WebFileId)
        End Get
      End Property

      Public ReadOnly Property Name() As String
        Get
          Return GartaNiaDB.GetString(_Name)
        End Get
      End Property

      ''' <summary>
      ''' The parent id of the current row, which LoadByParent copies onto each object in the list.
      ''' </summary>
      Public ReadOnly Property ParentId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_ParentId)
        End Get
      End Property

      Public ReadOnly Property Created() As Date
        Get
          Return GartaNiaDB.GetDateTime(_Created)
        End Get
      End Property

      Public ReadOnly Property CreatedBy() As Integer
        Get
          Return GartaNiaDB.GetInteger(_CreatedBy)
        End Get
      End Property

      ''' <summary>
      ''' The payload column, whose content is set by the procedure because this call has no
      ''' loadData flag.
      ''' </summary>
      Public ReadOnly Property Data() As Byte()
        Get
          Return GartaNiaDB.GetByteArray(_Data)
        End Get
      End Property

      Public ReadOnly Property DataSize() As Integer
        Get
          Return GartaNiaDB.GetInteger(_DataSize)
        End Get
      End Property

      Public ReadOnly Property Extension() As String
        Get
          Return GartaNiaDB.GetString(_Extension)
        End Get
      End Property

      Public ReadOnly Property IsImage() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_IsImage)
        End Get
      End Property

      Public ReadOnly Property ImageHeight() As Integer
        Get
          Return GartaNiaDB.GetInteger(_ImageHeight)
        End Get
      End Property

      Public ReadOnly Property ImageWidth() As Integer
        Get
          Return GartaNiaDB.GetInteger(_ImageWidth)
        End Get
      End Property

      Public ReadOnly Property ImageThumb() As Byte()
        Get
          Return GartaNiaDB.GetByteArray(_ImageThumb)
        End Get
      End Property

      ''' <summary>
      ''' The row's Guid, read as a Guid rather than as a string.
      ''' </summary>
      Public ReadOnly Property WebFileGuid() As Guid
        Get
          Return GartaNiaDB.GetGuid(_WebFileGuid)
        End Get
      End Property

      Public ReadOnly Property LastEdited() As Date
        Get
          Return GartaNiaDB.GetDateTime(_LastEdited)
        End Get
      End Property

      Public ReadOnly Property LastEditedBy() As Integer
        Get
          Return GartaNiaDB.GetInteger(_LastEditedBy)
        End Get
      End Property

      Public ReadOnly Property LastUploaded() As Date
        Get
          Return GartaNiaDB.GetDateTime(_LastUploaded)
        End Get
      End Property

      Public ReadOnly Property LastUploadedBy() As Integer
        Get
          Return GartaNiaDB.GetInteger(_LastUploadedBy)
        End Get
      End Property

    End Class

    ''' <summary>
    ''' Typed view over the WebFile_LoadByPath reader; it reads only the row LoadByPath consumes.
    ''' </summary>
    Private Class WebFileLoadByPath : Inherits Provider.StoredProcedureWrapperBase

      ''' <summary>
      ''' Column ordinals, one per exposed property.
      ''' </summary>
      Private _WebFileId As Integer
      Private _Name As Integer
      Private _ParentId As Integer
      Private _Created As Integer
      Private _CreatedBy As Integer
      Private _Data As Integer
      Private _DataSize As Integer
      Private _Extension As Integer
      Private _IsImage As Integer
      Private _ImageHeight As Integer
      Private _ImageWidth As Integer
      Private _ImageThumb As Integer
      Private _WebFileGuid As Integer
      Private _LastEdited As Integer
      Private _LastEditedBy As Integer
      Private _LastUploaded As Integer
      Private _LastUploadedBy As Integer

      ''' <summary>
      ''' Receives the reader opened by WebFileLoadByPath_DR.
      ''' </summary>
      Public Sub New(dataReader As SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' All 17 names must be present in the by-path result set, or the by-name lookup throws
      ''' before any row is read.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        _WebFileId = GartaNiaDB.SQLDataReader.GetOrdinal("WebFileId")
        _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
        _ParentId = GartaNiaDB.SQLDataReader.GetOrdinal("ParentId")
        _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
        _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
        _Data = GartaNiaDB.SQLDataReader.GetOrdinal("Data")
        _DataSize = GartaNiaDB.SQLDataReader.GetOrdinal("DataSize")
        _Extension = GartaNiaDB.SQLDataReader.GetOrdinal("Extension")
        _IsImage = GartaNiaDB.SQLDataReader.GetOrdinal("IsImage")
        _ImageHeight = GartaNiaDB.SQLDataReader.GetOrdinal("ImageHeight")
        _ImageWidth = GartaNiaDB.SQLDataReader.GetOrdinal("ImageWidth")
        _ImageThumb = GartaNiaDB.SQLDataReader.GetOrdinal("ImageThumb")
        _WebFileGuid = GartaNiaDB.SQLDataReader.GetOrdinal("WebFileGuid")
        _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
        _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
        _LastUploaded = GartaNiaDB.SQLDataReader.GetOrdinal("LastUploaded")
        _LastUploadedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastUploadedBy")
      End Sub

      Public ReadOnly Property WebFileId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_WebFileId)
        End Get
      End Property

      ''' <summary>
      ''' The stored name of the file, read through GetString; the path itself is not a column of
      ''' this result.
      ''' </summary>
      Public ReadOnly Property Name() As String
        Get
          Return GartaNiaDB.GetString(_Name)
        End Get
      End Property

      Public ReadOnly Property ParentId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_ParentId)
        End Get
      End Property

      Public ReadOnly Property Created() As Date
        Get
          Return GartaNiaDB.GetDateTime(_Created)
        End Get
      End Property

      Public ReadOnly Property CreatedBy() As Integer
        Get
          Return GartaNiaDB.GetInteger(_CreatedBy)
        End Get
      End Property

      ''' <summary>
      ''' Payload bytes, whose content follows the loadData value LoadByPath passed.
      ''' </summary>
      Public ReadOnly Property Data() As Byte()
        Get
          Return GartaNiaDB.GetByteArray(_Data)
        End Get
      End Property

      Public ReadOnly Property DataSize() As Integer
        Get
          Return GartaNiaDB.GetInteger(_DataSize)
        End Get
      End Property

      ''' <summary>
      ''' Extension as stored, read through GetString.
      ''' </summary>
      Public ReadOnly Property Extension() As String
        Get
          Return GartaNiaDB.GetString(_Extension)
        End Get
      End Property

      Public ReadOnly Property IsImage() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_IsImage)
        End Get
      End Property

      Public ReadOnly Property ImageHeight() As Integer
        Get
          Return GartaNiaDB.GetInteger(_ImageHeight)
        End Get
      End Property

      Public ReadOnly Property ImageWidth() As Integer
        Get
          Return GartaNiaDB.GetInteger(_ImageWidth)
        End Get
      End Property

      Public ReadOnly Property ImageThumb() As Byte()
        Get
          Return GartaNiaDB.GetByteArray(_ImageThumb)
        End Get
      End Property

      Public ReadOnly Property WebFileGuid() As Guid
        Get
          Return GartaNiaDB.GetGuid(_WebFileGuid)
        End Get
      End Property

      Public ReadOnly Property LastEdited() As Date
        Get
          Return GartaNiaDB.GetDateTime(_LastEdited)
        End Get
      End Property

      Public ReadOnly Property LastEditedBy() As Integer
        Get
          Return GartaNiaDB.GetInteger(_LastEditedBy)
        End Get
      End Property

      Public ReadOnly Property LastUploaded() As Date
        Get
          Return GartaNiaDB.GetDateTime(_LastUploaded)
        End Get
      End Property

      Public ReadOnly Property LastUploadedBy() As Integer
        Get
          Return GartaNiaDB.GetInteger(_LastUploadedBy)
        End Get
      End Property

    End Class

    ''' <summary>
    ''' Typed view over the WebFile_LoadByGuid reader, exposing the same 17 columns as the other
    ''' single-row wrappers.
    ''' </summary>
    Private Class WebFileLoadByGuid : Inherits Provider.StoredProcedureWrapperBase

      ''' <summary>
      ''' Ordinal cache for the by-Guid result set.
      ''' </summary>
      Private _WebFileId As Integer
      Private _Name As Integer
      Private _ParentId As Integer
      Private _Created As Integer
      Private _CreatedBy As Integer
      Private _Data As Integer
      Private _DataSize As Integer
      Private _Extension As Integer
      Private _IsImage As Integer
      Private _ImageHeight As Integer
      Private _ImageWidth As Integer
      Private _ImageThumb As Integer
      Private _WebFileGuid As Integer
      Private _LastEdited As Integer
      Private _LastEditedBy As Integer
      Private _LastUploaded As Integer
      Private _LastUploadedBy As Integer

      ''' <summary>
      ''' Wraps the reader returned by WebFileLoadByGuid_DR.
      ''' </summary>
      Public Sub New(dataReader As SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' Resolves the 17 column positions by name; a missing name throws IndexOutOfRangeException.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        _WebFileId = GartaNiaDB.SQLDataReader.GetOrdinal("WebFileId")
        _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
        _ParentId = GartaNiaDB.SQLDataReader.GetOrdinal("ParentId")
        _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
        _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
        _Data = GartaNiaDB.SQLDataReader.GetOrdinal("Data")
        _DataSize = GartaNiaDB.SQLDataReader.GetOrdinal("DataSize")
        _Extension = GartaNiaDB.SQLDataReader.GetOrdinal("Extension")
        _IsImage = GartaNiaDB.SQLDataReader.GetOrdinal("IsImage")
        _ImageHeight = GartaNiaDB.SQLDataReader.GetOrdinal("ImageHeight")
        _ImageWidth = GartaNiaDB.SQLDataReader.GetOrdinal("ImageWidth")
        _ImageThumb = GartaNiaDB.SQLDataReader.GetOrdinal("ImageThumb")
        _WebFileGuid = GartaNiaDB.SQLDataReader.GetOrdinal("WebFileGuid")
        _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
        _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
        _LastUploaded = GartaNiaDB.SQLDataReader.GetOrdinal("LastUploaded")
        _LastUploadedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastUploadedBy")
      End Sub

      Public ReadOnly Property WebFileId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_WebFileId)
        End Get
      End Property

      Public ReadOnly Property Name() As String
        Get
          Return GartaNiaDB.GetString(_Name)
        End Get
      End Property

      Public ReadOnly Property ParentId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_ParentId)
        End Get
      End Property

      Public ReadOnly Property Created() As Date
        Get
          Return GartaNiaDB.GetDateTime(_Created)
        End Get
      End Property

      Public ReadOnly Property CreatedBy() As Integer
        Get
          Return GartaNiaDB.GetInteger(_CreatedBy)
        End Get
      End Property

      ''' <summary>
      ''' Payload bytes; with loadData = False, the procedure decides what this column carries.
      ''' </summary>
      Public ReadOnly Property Data() As Byte()
        Get
          Return GartaNiaDB.GetByteArray(_Data)
        End Get
      End Property

      Public ReadOnly Property DataSize() As Integer
        Get
          Return GartaNiaDB.GetInteger(_DataSize)
        End Get
      End Property

      Public ReadOnly Property Extension() As String
        Get
          Return GartaNiaDB.GetString(_Extension)
        End Get
      End Property

      Public ReadOnly Property IsImage() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_IsImage)
        End Get
      End Property

      Public ReadOnly Property ImageHeight() As Integer
        Get
          Return GartaNiaDB.GetInteger(_ImageHeight)
        End Get
      End Property

      Public ReadOnly Property ImageWidth() As Integer
        Get
          Return GartaNiaDB.GetInteger(_ImageWidth)
        End Get
      End Property

      Public ReadOnly Property ImageThumb() As Byte()
        Get
          Return GartaNiaDB.GetByteArray(_ImageThumb)
        End Get
      End Property

      ''' <summary>
      ''' The Guid column, which LoadByGuid copies back onto the object it returns.
      ''' </summary>
      Public ReadOnly Property WebFileGuid() As Guid
        Get
          Return GartaNiaDB.GetGuid(_WebFileGuid)
        End Get
      End Property

      Public ReadOnly Property LastEdited() As Date
        Get
          Return GartaNiaDB.GetDateTime(_LastEdited)
        End Get
      End Property

      Public ReadOnly Property LastEditedBy() As Integer
        Get
          Return GartaNiaDB.GetInteger(_LastEditedBy)
        End Get
      End Property

      Public ReadOnly Property LastUploaded() As Date
        Get
          Return GartaNiaDB.GetDateTime(_LastUploaded)
        End Get
      End Property

      Public ReadOnly Property LastUploadedBy() As Integer
        Get
          Return GartaNiaDB.GetInteger(_LastUploadedBy)
        End Get
      End Property

    End Class

    ''' <summary>
    ''' Typed view over the single-document image reader. It resolves the same 17 columns but not
    ''' DocumentId, which is why its FillProperties overload does not set that property.
    ''' </summary>
    Private Class WebFileLoadDocumentStreamImagesByDocumentId : Inherits Provider.StoredProcedureWrapperBase

      ''' <summary>
      ''' Ordinal fields for the 17 common columns only.
      ''' </summary>
      Private _WebFileId As Integer
      Private _Name As Integer
      Private _ParentId As Integer
      Private _Created As Integer
      Private _CreatedBy As Integer
      Private _Data As Integer
      Private _DataSize As Integer
      Private _Extension As Integer
      Private _IsImage As Integer
      Private _ImageHeight As Integer
      Private _ImageWidth As Integer
      Private _ImageThumb As Integer
      Private _WebFileGuid As Integer
      Private _LastEdited As Integer
      Private _LastEditedBy As Integer
      Private _LastUploaded As Integer
      Private _LastUploadedBy As Integer

      ''' <summary>
      ''' Receives the reader from WebFileLoadDocumentStreamImagesByDocumentId_DR.
      ''' </summary>
      Public Sub New(dataReader As SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' Looks up only the common columns. Any extra columns the procedure returns are ignored, and
      ''' a missing one throws.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        _WebFileId = GartaNiaDB.SQLDataReader.GetOrdinal("WebFileId")
        _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
        _ParentId = GartaNiaDB.SQLDataReader.GetOrdinal("ParentId")
        _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
        _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
        _Data = GartaNiaDB.SQLDataReader.GetOrdinal("Data")
        _DataSize = GartaNiaDB.SQLDataReader.GetOrdinal("DataSize")
        _Extension = GartaNiaDB.SQLDataReader.GetOrdinal("Extension")
        _IsImage = GartaNiaDB.SQLDataReader.GetOrdinal("IsImage")
        _ImageHeight = GartaNiaDB.SQLDataReader.GetOrdinal("ImageHeight")
        _ImageWidth = GartaNiaDB.SQLDataReader.GetOrdinal("ImageWidth")
        _ImageThumb = GartaNiaDB.SQLDataReader.GetOrdinal("ImageThumb")
        _WebFileGuid = GartaNiaDB.SQLDataReader.GetOrdinal("WebFileGuid")
        _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
        _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
        _LastUploaded = GartaNiaDB.SQLDataReader.GetOrdinal("LastUploaded")
        _LastUploadedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastUploadedBy")
      End Sub

      Public ReadOnly Property WebFileId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_WebFileId)
        End Get
      End Property

      Public ReadOnly Property Name() As String
        Get
          Return GartaNiaDB.GetString(_Name)
        End Get
      End Property

      Public ReadOnly Property ParentId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_ParentId)
        End Get
      End Property

      Public ReadOnly Property Created() As Date
        Get
          Return GartaNiaDB.GetDateTime(_Created)
        End Get
      End Property

      Public ReadOnly Property CreatedBy() As Integer
        Get
          Return GartaNiaDB.GetInteger(_CreatedBy)
        End Get
      End Property

      ''' <summary>
      ''' Image payload bytes, requested or not according to the loadData flag.
      ''' </summary>
      Public ReadOnly Property Data() As Byte()
        Get
          Return GartaNiaDB.GetByteArray(_Data)
        End Get
      End Property

      Public ReadOnly Property DataSize() As Integer
        Get
          Return GartaNiaDB.GetInteger(_DataSize)
        End Get
      End Property

      Public ReadOnly Property Extension() As String
        Get
          Return GartaNiaDB.GetString(_Extension)
        End Get
      End Property

      ''' <summary>
      ''' The image flag of the current row, read through GetBoolean.
      ''' </summary>
      Public ReadOnly Property IsImage() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_IsImage)
        End Get
      End Property

      ''' <summary>
      ''' Height of the current row's image, read as an integer through the cached ordinal.
      ''' </summary>
      Public ReadOnly Property ImageHeight() As Integer
        Get
          Return GartaNiaDB.GetInteger(_ImageHeight)
        End Get
      End Property

      Public ReadOnly Property ImageWidth() As Integer
        Get
          Return GartaNiaDB.GetInteger(_ImageWidth)
        End Get
      End Property

      Public ReadOnly Property ImageThumb() As Byte()
        Get
          Return GartaNiaDB.GetByteArray(_ImageThumb)
        End Get
      End Property

      Public ReadOnly Property WebFileGuid() As Guid
        Get
          Return GartaNiaDB.GetGuid(_WebFileGuid)
        End Get
      End Property

      Public ReadOnly Property LastEdited() As Date
        Get
          Return GartaNiaDB.GetDateTime(_LastEdited)
        End Get
      End Property

      Public ReadOnly Property LastEditedBy() As Integer
        Get
          Return GartaNiaDB.GetInteger(_LastEditedBy)
        End Get
      End Property

      Public ReadOnly Property LastUploaded() As Date
        Get
          Return GartaNiaDB.GetDateTime(_LastUploaded)
        End Get
      End Property

      Public ReadOnly Property LastUploadedBy() As Integer
        Get
          Return GartaNiaDB.GetInteger(_LastUploadedBy)
        End Get
      End Property

    End Class

    ''' <summary>
    ''' Typed view over the multi-document image reader. It is the only wrapper that also resolves a
    ''' DocumentId column, so that each row can be traced to its document.
    ''' </summary>
    Private Class WebFileLoadDocumentStreamImagesByDocumentIds : Inherits Provider.StoredProcedureWrapperBase

      Private _WebFileId As Integer
      Private _Name As Integer
      Private _ParentId As Integer
      Private _Created As Integer
      Private _CreatedBy As Integer
      Private _Data As Integer
      Private _DataSize As Integer
      Private _Extension As Integer
      Private _IsImage As Integer
      Private _ImageHeight As Integer
      Private _ImageWidth As Integer
      Private _ImageThumb As Integer
      Private _WebFileGuid As Integer
      Private _LastEdited As Integer
      Private _LastEditedBy As Integer
      Private _LastUploaded As Integer
      Private _LastUploadedBy As Integer
      ''' <summary>
      ''' The extra ordinal; it exists only in this wrapper.
      ''' </summary>
      Private _DocumentId As Integer

      ''' <summary>
      ''' Receives the reader from WebFileLoadDocumentStreamImagesByDocumentIds_DR.
      ''' </summary>
      Public Sub New(dataReader As SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' Resolves 18 columns by name. DocumentId must be present in this procedure's result, or the
      ''' lookup throws before any row is read.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        _WebFileId = GartaNiaDB.SQLDataReader.GetOrdinal("WebFileId")
        _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
        _ParentId = GartaNiaDB.SQLDataReader.GetOrdinal("ParentId")
        _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
        _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
        _Data = GartaNiaDB.SQLDataReader.GetOrdinal("Data")
        _DataSize = GartaNiaDB.SQLDataReader.GetOrdinal("DataSize")
        _Extension = GartaNiaDB.SQLDataReader.GetOrdinal("Extension")
        _IsImage = GartaNiaDB.SQLDataReader.GetOrdinal("IsImage")
        _ImageHeight = GartaNiaDB.SQLDataReader.GetOrdinal("ImageHeight")
        _ImageWidth = GartaNiaDB.SQLDataReader.GetOrdinal("ImageWidth")
        _ImageThumb = GartaNiaDB.SQLDataReader.GetOrdinal("ImageThumb")
        _WebFileGuid = GartaNiaDB.SQLDataReader.GetOrdinal("WebFileGuid")
        _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
        _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
        _LastUploaded = GartaNiaDB.SQLDataReader.GetOrdinal("LastUploaded")
        _LastUploadedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastUploadedBy")
        _DocumentId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentId")
      End Sub

      Public ReadOnly Property WebFileId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_WebFileId)
        End Get
      End Property

      Public ReadOnly Property Name() As String
        Get
          Return GartaNiaDB.GetString(_Name)
        End Get
      End Property

      Public ReadOnly Property ParentId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_ParentId)
        End Get
      End Property

      Public ReadOnly Property Created() As Date
        Get
          Return GartaNiaDB.GetDateTime(_Created)
        End Get
      End Property

      Public ReadOnly Property CreatedBy() As Integer
        Get
          Return GartaNiaDB.GetInteger(_CreatedBy)
        End Get
      End Property

      ''' <summary>
      ''' Image payload bytes, present or absent according to the loadData value passed with the
      ''' ids.
      ''' </summary>
      Public ReadOnly Property Data() As Byte()
        Get
          Return GartaNiaDB.GetByteArray(_Data)
        End Get
      End Property

      Public ReadOnly Property DataSize() As Integer
        Get
          Return GartaNiaDB.GetInteger(_DataSize)
        End Get
      End Property

      Public ReadOnly Property Extension() As String
        Get
          Return GartaNiaDB.GetString(_Extension)
        End Get
      End Property

      Public ReadOnly Property IsImage() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_IsImage)
        End Get
      End Property

      Public ReadOnly Property ImageHeight() As Integer
        Get
          Return GartaNiaDB.GetInteger(_ImageHeight)
        End Get
      End Property

      Public ReadOnly Property ImageWidth() As Integer
        Get
          Return GartaNiaDB.GetInteger(_ImageWidth)
        End Get
      End Property

      Public ReadOnly Property ImageThumb() As Byte()
        Get
          Return GartaNiaDB.GetByteArray(_ImageThumb)
        End Get
      End Property

      Public ReadOnly Property WebFileGuid() As Guid
        Get
          Return GartaNiaDB.GetGuid(_WebFileGuid)
        End Get
      End Property

      Public ReadOnly Property LastEdited() As Date
        Get
          Return GartaNiaDB.GetDateTime(_LastEdited)
        End Get
      End Property

      Public ReadOnly Property LastEditedBy() As Integer
        Get
          Return GartaNiaDB.GetInteger(_LastEditedBy)
        End Get
      End Property

      Public ReadOnly Property LastUploaded() As Date
        Get
          Return GartaNiaDB.GetDateTime(_LastUploaded)
        End Get
      End Property

      Public ReadOnly Property LastUploadedBy() As Integer
        Get
          Return GartaNiaDB.GetInteger(_LastUploadedBy)
        End Get
      End Property

      ''' <summary>
      ''' The document id of the current row, which the multi-document FillProperties copies onto
      ''' the object.
      ''' </summary>
      Public ReadOnly Property DocumentId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_DocumentId)
        End Get
      End Property

    End Class

#End Region

#Region " Data Reader "
    ''' <summary>
    ''' Opens a connection and returns an open reader for WebFile_LoadById. CloseConnection ties the
    ''' connection's lifetime to the reader, so the caller owns both and must close the reader;
    ''' LoadById does so through its wrapper in Finally.
    ''' </summary>
    Private Function WebFileLoadById_DR(webFileId As Integer, loadData As Boolean) As SqlDataReader
      Dim db As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
      Dim cmd As New SqlCommand("WebFile_LoadById", db) With {
        .CommandType = CommandType.StoredProcedure
      }
      With cmd.Parameters
        .Add("@WebFileId", SqlDbType.Int).Value = webFileId
        ' loadData is sent as a bit; which columns it affects is decided inside the procedure.
        .Add("@LoadData", SqlDbType.Bit).Value = loadData
      End With
      ' The connection must be open before ExecuteReader, and it stays open after this function
      ' returns because the reader still needs it.
      db.Open()
      ' After the reader is returned, nothing in this method keeps a reference to the connection;
      ' closing the reader is the only way it gets closed.
      Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
    End Function

    ''' <summary>
    ''' Opens a reader over WebFile_LoadAll. It has no parameters, so the result set is whatever the
    ''' procedure returns in full.
    ''' </summary>
    Private Function WebFileLoadAll_DR() As SqlDataReader
      Dim db As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
      Dim cmd As New SqlCommand("WebFile_LoadAll", db)
      cmd.CommandType = CommandType.StoredProcedure
      db.Open()
      ' CloseConnection means LoadAll's Close on the wrapper also ends this connection.
      Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
    End Function

    ''' <summary>
    ''' Opens a reader over WebFile_LoadByParent, with the parent id as its only parameter.
    ''' </summary>
    Private Function WebFileLoadByParent_DR(parentId As Integer) As SqlDataReader
      Dim db As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
      Dim cmd As New SqlCommand("WebFile_LoadByParent", db) With {
        .CommandType = CommandType.StoredProcedure
      }
      cmd.Parameters.Add("@ParentId", SqlDbType.Int).Value = parentId
      db.Open()
      ' The returned reader owns the connection, which LoadByParent closes in its Finally.
      Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
    End Function

    ''' <summary>
    ''' Opens a reader over WebFile_LoadByPath with the path string and the loadData flag.
    ''' </summary>
    Private Function WebFileLoadByPath_DR(path As String, loadData As Boolean) As SqlDataReader
      Dim db As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
      Dim cmd As New SqlCommand("WebFile_LoadByPath", db) With {
        .CommandType = CommandType.StoredProcedure
      }
      With cmd.Parameters
        ' The path is bound as NVarChar with an inferred size, so non-ASCII characters reach the
        ' procedure intact.
        .Add("@Path", SqlDbType.NVarChar).Value = path
        .Add("@LoadData", SqlDbType.Bit).Value = loadData
      End With
      db.Open()
      ' The caller must close the reader to release the connection, as LoadByPath does in Finally.
      Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
    End Function

    ''' <summary>
    ''' Opens a reader over WebFile_LoadByGuid with the Guid bound as UniqueIdentifier and the
    ''' loadData flag.
    ''' </summary>
    Private Function WebFileLoadByGuid_DR(webFileGuid As Guid, loadData As Boolean) As SqlDataReader
      Dim db As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
      Dim cmd As New SqlCommand("WebFile_LoadByGuid", db) With {
        .CommandType = CommandType.StoredProcedure
      }
      With cmd.Parameters
        .Add("@WebFileGuid", SqlDbType.UniqueIdentifier).Value = webFileGuid
        .Add("@LoadData", SqlDbType.Bit).Value = loadData
      End With
      db.Open()
      ' The reader owns the connection through CloseConnection.
      Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
    End Function

    ''' <summary>
    ''' Opens a reader over WebFile_LoadDocumentStreamImagesByDocumentId for a single integer
    ''' document id.
    ''' </summary>
    Private Function WebFileLoadDocumentStreamImagesByDocumentId_DR(documentId As Integer, loadData As Boolean) As SqlDataReader
      Dim db As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
      Dim cmd As New SqlCommand("WebFile_LoadDocumentStreamImagesByDocumentId", db) With {
        .CommandType = CommandType.StoredProcedure
      }
      With cmd.Parameters
        .Add("@DocumentId", SqlDbType.Int).Value = documentId
        .Add("@LoadData", SqlDbType.Bit).Value = loadData
      End With
      db.Open()
      ' LoadDocumentStreamImagesByDocumentId closes this reader, and with it the connection, in
      ' its Finally.
      Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
    End Function

    ''' <summary>
    ''' Opens a reader over WebFile_LoadDocumentStreamImagesByDocumentIds. The ids travel as one
    ''' NVarChar string, so splitting and validating them is left to the procedure.
    ''' </summary>
    Private Function WebFileLoadDocumentStreamImagesByDocumentIds_DR(documentIds As String, loadData As Boolean) As SqlDataReader
      Dim db As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
      Dim cmd As New SqlCommand("WebFile_LoadDocumentStreamImagesByDocumentIds", db) With {
        .CommandType = CommandType.StoredProcedure
      }
      With cmd.Parameters
        .Add("@DocumentIds", SqlDbType.NVarChar).Value = documentIds
        .Add("@LoadData", SqlDbType.Bit).Value = loadData
      End With
      db.Open()
      ' Returns a reader that owns its connection. The multi-document loader closes it, and with
      ' it the connection, after reading every row.
      Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
    End Function
#End Region

  End Class
End Namespace
