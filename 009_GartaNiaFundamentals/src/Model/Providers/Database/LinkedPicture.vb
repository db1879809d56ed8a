' Reads and writes linked pictures (images tied to a record identified by a table id and a record
' id) through SQL Server stored procedures, overriding the provider-neutral base class. Each
' public method opens its own connection from the database provider's connection string, adds
' typed parameters and runs one procedure. Loads get a reader from a private _DR helper, wrap it
' in a nested wrapper class that resolves column ordinals, and copy the current row into a new
' model object through a FillProperties overload. Saves write the procedure's return value back
' onto the passed object as its id, and the two list queries return ids plus a date output
' parameter that is read after the reader closes.
Imports CommonEnums
Imports Microsoft.Data.SqlClient
Imports System.Collections.Generic
Imports System.Drawing

Namespace Model.Providers.Database
  Public Class LinkedPicture
    Inherits Providers.LinkedPicture

#Region " Constructors "

    ''' <summary>
    ''' The provider is handed to the base class, and DatabaseProvider later reads it back to build
    ''' connections.
    ''' </summary>
    Public Sub New(ByVal provider As Provider)
      MyBase.New(provider)
    End Sub

#End Region

#Region " Private Methods "

    Private ReadOnly Property DatabaseProvider As Provider
      Get
        ' Narrows the base class's provider to this namespace's Provider type so that
        ' ConnectionString is reachable. If the object was built with a provider of another type,
        ' this cast throws InvalidCastException.
        Return CType(Provider, Provider)
      End Get
    End Property

    ''' <summary>
    ''' Returns an open reader rather than a filled object so that LoadByRecordId can wrap it.
    ''' Because of CloseConnection, the connection stays open until the caller closes the reader,
    ''' and closing the reader also closes the connection. The caller owns that close.
    ''' </summary>
    Private Function LinkedPictureLoadByRecordId_DR(ByVal tableId As Enums.TableId, ByVal recordId As Integer) As SqlDataReader
      Dim dbConnection As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim dbCommand As New SqlCommand("LinkedPicture_LoadByRecordId", dbConnection)
      ' The parameter type is fixed to Int, so the enum goes to the procedure as its integer
      ' value.
      dbCommand.Parameters.Add("@TableId", SqlDbType.Int).Value = tableId
      dbCommand.Parameters.Add("@RecordId", SqlDbType.Int).Value = recordId
      dbCommand.CommandType = CommandType.StoredProcedure
      dbConnection.Open()
      Return dbCommand.ExecuteReader(CommandBehavior.CloseConnection)
    End Function

    ''' <summary>
    ''' Same pattern as LinkedPictureLoadByRecordId_DR but calls the thumbnail procedure, whose
    ''' result set has no OriginalPicture column. The caller again owns closing the reader and,
    ''' through it, the connection.
    ''' </summary>
    Private Function LinkedPictureLoadThumbByRecordId_DR(ByVal tableId As Enums.TableId, ByVal recordId As Integer) As SqlDataReader
      Dim dbConnection As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim dbCommand As New SqlCommand("LinkedPicture_LoadThumbByRecordId", dbConnection)
      dbCommand.Parameters.Add("@TableId", SqlDbType.Int).Value = tableId
      dbCommand.Parameters.Add("@RecordId", SqlDbType.Int).Value = recordId
      dbCommand.CommandType = CommandType.StoredProcedure
      dbConnection.Open()
      Return dbCommand.ExecuteReader(CommandBehavior.CloseConnection)
    End Function

#End Region

#Region " Public Methods "

#Region " DeleteByRecordId "

    ''' <summary>Delete LinkedPicture by recordId</summary>
    ''' <param name="tableId">The Id corresponding to the table to delete the records of</param>
    ''' <param name="recordId">The id of the record (owner of the picture) to be deleted</param>
    Public Overrides Sub DeleteByRecordId(ByVal tableId As Enums.TableId, ByVal recordId As Integer)
      ' Opens a dedicated connection for this single call. The Finally closes it even when the
      ' procedure raises an error, so a failed delete does not leave the connection open.
      Dim dbConnection As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim dbCommand As New SqlCommand("LinkedPicture_DeleteByRecordId", dbConnection)
      dbCommand.Parameters.Add("@TableId", SqlDbType.Int).Value = tableId
      dbCommand.Parameters.Add("@RecordId", SqlDbType.Int).Value = recordId
      dbCommand.CommandType = CommandType.StoredProcedure
      dbConnection.Open()
      Try
        dbCommand.ExecuteNonQuery()
      Finally
        dbConnection.Close()
      End Try
    End Sub

#End Region

#Region " Save "

    ''' <summary>Save the linkedPicture object</summary>
    ''' <returns>The LinkedPictureId of the object</returns>
    Public Overrides Function Save(ByVal linkedPicture As Model.LinkedPicture) As Integer
      ' One procedure serves both insert and update, and the current LinkedPictureId is passed for
      ' the procedure to decide which. The id it returns replaces the object's id.
      Dim dbConnection As New SqlConnection(DatabaseProvider.ConnectionString)

      Dim dbCommand As New SqlCommand("LinkedPicture_Save", dbConnection)
      With dbCommand.Parameters
        .Add("@LinkedPictureId", SqlDbType.Int).Value = linkedPicture.LinkedPictureId
        .Add("@TableId", SqlDbType.Int).Value = linkedPicture.TableId
        .Add("@RecordId", SqlDbType.Int).Value = linkedPicture.RecordId
        ' Both images are sent as raw byte arrays in VarBinary parameters, and no size is given,
        ' so the parameter takes the length of the array.
        .Add("@OriginalPicture", SqlDbType.VarBinary).Value = linkedPicture.OriginalPicture
        .Add("@ThumbPicture", SqlDbType.VarBinary).Value = linkedPicture.ThumbPicture
        ' The thumbnail crop rectangle is stored as four integer columns. For example, ThumbArea
        ' (10, 20, 100, 80) is sent as left 10, top 20, width 100, height 80. FillProperties
        ' rebuilds the Rectangle from the same four values.
        .Add("@ThumbLeft", SqlDbType.Int).Value = linkedPicture.ThumbArea.X
        .Add("@ThumbTop", SqlDbType.Int).Value = linkedPicture.ThumbArea.Y
        .Add("@ThumbWidth", SqlDbType.Int).Value = linkedPicture.ThumbArea.Width
        .Add("@ThumbHeight", SqlDbType.Int).Value = linkedPicture.ThumbArea.Height
        .Add("@Synced", SqlDbType.Bit).Value = linkedPicture.Synced
        ' Captures the procedure's integer RETURN value, which this method treats as the saved
        ' row's id.
        .Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
      End With
      dbCommand.CommandType = CommandType.StoredProcedure
      dbConnection.Open()
      Try
        dbCommand.ExecuteNonQuery()
      Finally
        dbConnection.Close()
      End Try

      ' The return value is read after the call has finished. Writing it onto the object means a
      ' caller holding the same reference sees the id assigned to a newly created row.
      linkedPicture.LinkedPictureId = CInt(dbCommand.Parameters("@ReturnId").Value)

      dbConnection.Dispose()

      Return linkedPicture.LinkedPictureId
    End Function

    ''' <summary>Save only the Thumbpicture and the ThumbArea (or create new if not exists)</summary>
    ''' <returns>The LinkedPictureId of the object</returns>
    Public Overrides Function SaveThumb(ByVal linkedPicture As Model.LinkedPicture) As Integer
      ' Updates only the thumbnail image and crop area. The original image, table id, record id
      ' and Synced flag are not sent, so those columns are left to the procedure.
      Dim dbConnection As New SqlConnection(DatabaseProvider.ConnectionString)

      Dim dbCommand As New SqlCommand("LinkedPicture_SaveThumb", dbConnection)
      With dbCommand.Parameters
        .Add("@LinkedPictureId", SqlDbType.Int).Value = linkedPicture.LinkedPictureId
        .Add("@ThumbPicture", SqlDbType.VarBinary).Value = linkedPicture.ThumbPicture
        .Add("@ThumbLeft", SqlDbType.Int).Value = linkedPicture.ThumbArea.X
        .Add("@ThumbTop", SqlDbType.Int).Value = linkedPicture.ThumbArea.Y
        .Add("@ThumbWidth", SqlDbType.Int).Value = linkedPicture.ThumbArea.Width
        .Add("@ThumbHeight", SqlDbType.Int).Value = linkedPicture.ThumbArea.Height
        .Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
      End With
      dbCommand.CommandType = CommandType.StoredProcedure
      dbConnection.Open()
      Try
        dbCommand.ExecuteNonQuery()
      Finally
        dbConnection.Close()
      End Try

      ' As in Save, the id returned by the procedure is copied onto the object and also returned.
      linkedPicture.LinkedPictureId = CInt(dbCommand.Parameters("@ReturnId").Value)

      dbConnection.Dispose()

      Return linkedPicture.LinkedPictureId
    End Function

#End Region

#Region " LoadByRecordId "

    ''' <summary>Load a LinkedPicture object by the recordId-owner of the image</summary>
    ''' <param name="tableId">The Id corresponding to the table to load the record from</param>
    ''' <param name="recordId">The Id of the (owner of the picture) record to be loaded</param>
    Public Overrides Function LoadByRecordId(ByVal tableId As Enums.TableId, ByVal recordId As Integer) As Model.LinkedPicture
      ' Stays Nothing when the procedure returns no row, so callers get Nothing for a record
      ' without a picture rather than an empty object.
      Dim objectData As Model.LinkedPicture = Nothing
      Dim dr As LinkedPictureLoadByRecordId = Nothing

      Try
        ' The wrapper is created inside the Try, so if it throws, dr is still Nothing and the
        ' guarded Close is skipped. In that case the reader from the helper is not closed here.
        dr = New LinkedPictureLoadByRecordId(LinkedPictureLoadByRecordId_DR(tableId, recordId))
        ' Only the first row is read, and any further rows from the procedure are ignored.
        If dr.Read Then
          objectData = Model.LinkedPicture.Create(DatabaseProvider)
          FillProperties(objectData, dr)
        End If
      Finally
        If dr IsNot Nothing Then
          ' Closing the wrapper here is what ends the reader opened with CloseConnection, and with
          ' it the connection.
          dr.Close()
        End If
      End Try

      Return objectData
    End Function

    ''' <summary>
    ''' This overload is chosen by the wrapper type, and it copies every column including the full
    ''' original image.
    ''' </summary>
    Private Sub FillProperties(ByRef objectData As Model.LinkedPicture, ByVal dr As LinkedPictureLoadByRecordId)
      With objectData
        .LinkedPictureId = dr.LinkedPictureId
        ' CType converts the stored integer to the enum without checking it is a defined member,
        ' so an unknown number still yields an enum value.
        .TableId = CType(dr.TableId, Enums.TableId)
        .RecordId = dr.RecordId
        .OriginalPicture = dr.OriginalPicture
        .ThumbPicture = dr.ThumbPicture
        ' Rebuilds the crop area from its four columns. For example, left 10, top 20, width 100
        ' and height 80 give a rectangle whose Right is 110 and Bottom is 100.
        .ThumbArea = New Rectangle(dr.ThumbLeft, dr.ThumbTop, dr.ThumbWidth, dr.ThumbHeight)
        .LastEdited = dr.LastEdited
        .Synced = dr.Synced
      End With
    End Sub

    ''' <summary>
    ''' Loads the same record as LoadByRecordId but through the thumbnail procedure, which avoids
    ''' transferring the original image. On no row it returns Nothing.
    ''' </summary>
    Public Overrides Function LoadThumbByRecordId(ByVal tableId As Enums.TableId, ByVal recordId As Integer) As Model.LinkedPicture
      Dim objectData As Model.LinkedPicture = Nothing
      Dim dr As LinkedPictureLoadThumbByRecordId = Nothing

      Try
        dr = New LinkedPictureLoadThumbByRecordId(LinkedPictureLoadThumbByRecordId_DR(tableId, recordId))
        If dr.Read Then
          objectData = Model.LinkedPicture.Create(DatabaseProvider)
          FillProperties(objectData, dr)
        End If
      Finally
        If dr IsNot Nothing Then
          dr.Close()
        End If
      End Try

      Return objectData
    End Function

    ''' <summary>
    ''' This overload does not set OriginalPicture, so the returned object carries whatever value
    ''' Model.LinkedPicture.Create gives it. Code that needs the full image must use LoadByRecordId.
    ''' </summary>
    Private Sub FillProperties(ByRef objectData As Model.LinkedPicture, ByVal dr As LinkedPictureLoadThumbByRecordId)
      With objectData
        .LinkedPictureId = dr.LinkedPictureId
        .TableId = CType(dr.TableId, Enums.TableId)
        .RecordId = dr.RecordId
        .ThumbPicture = dr.ThumbPicture
        .ThumbArea = New Rectangle(dr.ThumbLeft, dr.ThumbTop, dr.ThumbWidth, dr.ThumbHeight)
        .LastEdited = dr.LastEdited
        .Synced = dr.Synced
      End With
    End Sub

#End Region

#Region " GetUpdatedIds "

    ''' <summary>Gets a list of linkedPictureIds updated after the given lastUpdated date and the current date</summary>
    ''' <param name="lastUpdatedUtc">The latest update of the data acquired on the provided machine</param>
    ''' <param name="currentDateUtc">The current date</param>
    Public Overrides Function GetUpdatedIds(ByVal lastUpdatedUtc As DateTime, ByRef currentDateUtc As DateTime) As Integer()
      ' Gets the ids of pictures changed since lastUpdatedUtc, together with the server's current
      ' date. The caller can pass that date as lastUpdatedUtc on its next call.
      Dim dbConnection As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim dbCommand As New SqlCommand("LinkedPicture_GetUpdatedIds", dbConnection)
      ' SqlDbType.DateTime rounds to roughly 3 ms steps and cannot hold dates before 1753, so an
      ' earlier lastUpdatedUtc makes the call fail.
      dbCommand.Parameters.Add("@LastUpdated", SqlDbType.DateTime).Value = lastUpdatedUtc
      dbCommand.Parameters.Add("@CurrentDate", SqlDbType.DateTime).Direction = ParameterDirection.Output
      dbCommand.CommandType = CommandType.StoredProcedure
      dbConnection.Open()
      ' No CloseConnection here, so the Finally must close both the reader and the connection
      ' itself.
      Dim dataReader As SqlDataReader = dbCommand.ExecuteReader()
      Dim updatedIdList As New List(Of Integer)

      Dim dr As LinkedPictureGetUpdatedIds = Nothing
      Try
        dr = New LinkedPictureGetUpdatedIds(dataReader)
        ' One id is added per row, so an empty result gives an empty array, not Nothing.
        Do While dr.Read()
          updatedIdList.Add(dr.LinkedPictureId)
        Loop
      Finally
        ' The reader must be closed before output parameters are filled in, which is why
        ' @CurrentDate is read only after this Finally.
        dataReader.Close()
        dbConnection.Close()
      End Try

      ' DirectCast expects the procedure to have set @CurrentDate. A DBNull there would raise
      ' InvalidCastException.
      currentDateUtc = DirectCast(dbCommand.Parameters("@CurrentDate").Value, DateTime)

      Return updatedIdList.ToArray()
    End Function

#End Region

#Region " GetListOfUserIdWithLinkedPicture "

    ''' <summary>Gets a list of UserIds that have a linked picture, and the latest edit date of these pictures</summary>
    Public Overrides Function GetListOfUserIdWithLinkedPicture(ByRef mAXLastEdited As DateTime) As Integer()
      ' Returns the RecordId of every row the procedure yields, plus the latest LastEdited among
      ' the pictures through the ByRef argument.
      Dim dbConnection As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim dbCommand As New SqlCommand("LinkedPicture_GetListOfUserIdWithLinkedPicture", dbConnection)
      dbCommand.Parameters.Add("@MAXLastEdited", SqlDbType.DateTime).Direction = ParameterDirection.Output
      dbCommand.CommandType = CommandType.StoredProcedure
      dbConnection.Open()
      Dim dataReader As SqlDataReader = dbCommand.ExecuteReader()
      Dim returnList As New List(Of Integer)
      Try
        ' The RecordId column is what this method reports as the user id.
        Dim linkedPictureRead As New LinkedPictureGetListOfUserIdWithLinkedPicture(dataReader)
        Do While linkedPictureRead.Read()
          returnList.Add(linkedPictureRead.RecordId)
        Loop
      Finally
        dataReader.Close()
        dbConnection.Close()
      End Try

      dbConnection.Dispose()

      ' When there are no pictures, the MAX output comes back as DBNull. The shared minimum-date
      ' constant is then used so that callers get a comparable DateTime.
      If dbCommand.Parameters("@MAXLastEdited").Value IsNot DBNull.Value Then
        mAXLastEdited = DirectCast(dbCommand.Parameters("@MAXLastEdited").Value, DateTime)
      Else
        mAXLastEdited = GartaNia.Fundamentals.General.MIN_DATE_2DIGIT_YEAR
      End If

      Return returnList.ToArray()
    End Function
#End Region

#End Region

#Region " StoredProcedure Wrapper Classes "

    ''' <summary>
    ''' Each nested wrapper holds the column positions of one procedure's result set and exposes
    ''' typed reads of the reader's current row through the base class's GetInteger, GetByteArray,
    ''' GetDateTime and GetBoolean.
    ''' </summary>
    Private Class LinkedPictureGetListOfUserIdWithLinkedPicture
      Inherits Provider.StoredProcedureWrapperBase

      Private _RecordId As Integer

      Public Sub New(ByVal dataReader As SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      Protected Overrides Sub GetOrdinal()
        ' The field stores the ordinal of the RecordId column, not a value, so each property read
        ' indexes the current row directly.
        _RecordId = SQLDataReader.GetOrdinal("RecordId")
      End Sub

      Public ReadOnly Property RecordId As Integer
        Get
          Return GetInteger(_RecordId)
        End Get
      End Property

    End Class

    ''' <summary>
    ''' Wraps the full-picture result set. Its fields are column ordinals, resolved by name in
    ''' GetOrdinal.
    ''' </summary>
    Private Class LinkedPictureLoadByRecordId
      Inherits Provider.StoredProcedureWrapperBase

      Private _LinkedPictureId As Integer
      Private _TableId As Integer
      Private _RecordId As Integer
      Private _OriginalPicture As Integer
      Private _ThumbPicture As Integer
      Private _ThumbLeft As Integer
      Private _ThumbTop As Integer
      Private _ThumbWidth As Integer
      Private _ThumbHeight As Integer
      Private _LastEdited As Integer
      Private _Synced As Integer

      Public Sub New(ByVal dataReader As SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' GetOrdinal throws IndexOutOfRangeException if the procedure's result set lacks any of
      ''' these column names, so a renamed column surfaces here.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        _LinkedPictureId = SQLDataReader.GetOrdinal("LinkedPictureId")
        _TableId = SQLDataReader.GetOrdinal("TableId")
        _RecordId = SQLDataReader.GetOrdinal("RecordId")
        _OriginalPicture = SQLDataReader.GetOrdinal("OriginalPicture")
        _ThumbPicture = SQLDataReader.GetOrdinal("ThumbPicture")
        _ThumbLeft = SQLDataReader.GetOrdinal("ThumbLeft")
        _ThumbTop = SQLDataReader.GetOrdinal("ThumbTop")
        _ThumbWidth = SQLDataReader.GetOrdinal("ThumbWidth")
        _ThumbHeight = SQLDataReader.GetOrdinal("ThumbHeight")
        _LastEdited = SQLDataReader.GetOrdinal("LastEdited")
        _Synced = SQLDataReader.GetOrdinal("Synced")
      End Sub

      Public ReadOnly Property LinkedPictureId As Integer
        Get
          Return GetInteger(_LinkedPictureId)
        End Get
      End Property

      Public ReadOnly Property TableId As Integer
        Get
          Return GetInteger(_TableId)
        End Get
      End Property

      Public ReadOnly Property RecordId As Integer
        Get
          Return GetInteger(_RecordId)
        End Get
      End Property


      Public ReadOnly Property OriginalPicture As Byte()
        Get
          ' Reads the whole stored image for the current row as a byte array.
          Return GetByteArray(_OriginalPicture)
        End Get
      End Property

      Public ReadOnly Property ThumbPicture As Byte()
        Get
          Return GetByteArray(_ThumbPicture)
        End Get
      End Property

      Public ReadOnly Property ThumbLeft As Integer
        Get
          Return GetInteger(_ThumbLeft)
        End Get
      End Property

      Public ReadOnly Property ThumbTop As Integer
        Get
          Return GetInteger(_ThumbTop)
        End Get
      End Property

      Public ReadOnly Property ThumbWidth As Integer
        Get
          Return GetInteger(_ThumbWidth)
        End Get
      End Property

      Public ReadOnly Property ThumbHeight As Integer
        Get
          Return GetInteger(_ThumbHeight)
        End Get
      End Property

      Public ReadOnly Property LastEdited As DateTime
        Get
          Return GetDateTime(_LastEdited)
        End Get
      End Property

      Public ReadOnly Property Synced As Boolean
        Get
          Return GetBoolean(_Synced)
        End Get
      End Property

    End Class

    ''' <summary>
    ''' Wraps the thumbnail result set. It mirrors LinkedPictureLoadByRecordId without the
    ''' OriginalPicture column, and FillProperties' thumbnail overload relies on that difference.
    ''' </summary>
    Private Class LinkedPictureLoadThumbByRecordId
      Inherits Provider.StoredProcedureWrapperBase

      Private _LinkedPictureId As Integer
      Private _TableId As Integer
      Private _RecordId As Integer
      Private _ThumbPicture As Integer
      Private _ThumbLeft As Integer
      Private _ThumbTop As Integer
      Private _ThumbWidth As Integer
      Private _ThumbHeight As Integer
      Private _LastEdited As Integer
      Private _Synced As Integer

      Public Sub New(ByVal dataReader As SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' Only these ten columns are looked up, so the thumbnail procedure need not return the
      ''' original image.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        _LinkedPictureId = SQLDataReader.GetOrdinal("LinkedPictureId")
        _TableId = SQLDataReader.GetOrdinal("TableId")
        _RecordId = SQLDataReader.GetOrdinal("RecordId")
        _ThumbPicture = SQLDataReader.GetOrdinal("ThumbPicture")
        _ThumbLeft = SQLDataReader.GetOrdinal("ThumbLeft")
        _ThumbTop = SQLDataReader.GetOrdinal("ThumbTop")
        _ThumbWidth = SQLDataReader.GetOrdinal("ThumbWidth")
        _ThumbHeight = SQLDataReader.GetOrdinal("ThumbHeight")
        _LastEdited = SQLDataReader.GetOrdinal("LastEdited")
        _Synced = SQLDataReader.GetOrdinal("Synced")
      End Sub

      Public ReadOnly Property LinkedPictureId As Integer
        Get
          Return GetInteger(_LinkedPictureId)
        End Get
      End Property

      Public ReadOnly Property TableId As Integer
        Get
          Return GetInteger(_TableId)
        End Get
      End Property

      Public ReadOnly Property RecordId As Integer
        Get
          Return GetInteger(_RecordId)
        End Get
      End Property

      Public ReadOnly Property ThumbPicture As Byte()
        Get
          Return GetByteArray(_ThumbPicture)
        End Get
      End Property

      Public ReadOnly Property ThumbLeft As Integer
        Get
          Return GetInteger(_ThumbLeft)
        End Get
      End Property

      Public ReadOnly Property ThumbTop As Integer
        Get
          Return GetInteger(_ThumbTop)
        End Get
      End Property

      Public ReadOnly Property ThumbWidth As Integer
        Get
          Return GetInteger(_ThumbWidth)
        End Get
      End Property

      Public ReadOnly Property ThumbHeight As Integer
        Get
          Return GetInteger(_ThumbHeight)
        End Get
      End Property

      Public ReadOnly Property LastEdited As DateTime
        Get
          Return GetDateTime(_LastEdited)
        End Get
      End Property

      Public ReadOnly Property Synced As Boolean
        Get
          Return GetBoolean(_Synced)
        End Get
      End Property

    End Class

    ''' <summary>
    ''' Wraps the update query's result set, where only LinkedPictureId is read from each row.
    ''' </summary>
    Private Class LinkedPictureGetUpdatedIds
      Inherits Provider.StoredProcedureWrapperBase

      Private _LinkedPictureId As Integer

      Public Sub New(ByVal dataReader As SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      Protected Overrides Sub GetOrdinal()
        _LinkedPictureId = SQLDataReader.GetOrdinal("LinkedPictureId")
      End Sub

      Public ReadOnly Property LinkedPictureId As Integer
        Get
          Return GetInteger(_LinkedPictureId)
        End Get
      End Property

    End Class

#End Region

  End Class

End Namespace
