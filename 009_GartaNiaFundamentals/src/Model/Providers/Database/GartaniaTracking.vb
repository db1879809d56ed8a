' Reads and writes tracking records through SQL Server stored procedures for the database
' provider. Each load method takes a reader from one of the _DR wrapper functions and wraps it in
' a nested typed class that caches column positions. It then copies rows into
' Model.Diagnostics.GartaniaTracking objects through the FillProperties overload that matches that
' wrapper type. LoadAll and LoadByUserId collect every row into a list, while LoadById reads at
' most the first row. Save binds the object's fields to the save procedure and returns the integer
' the procedure returns. No connection outlives a call: each reader closes its connection when it
' is closed, and Save closes its own.
Imports System.ComponentModel
Imports GartaNia.Fundamentals.Model.Diagnostics
Imports SqlClient = Microsoft.Data.SqlClient

Namespace Model.Providers.Database

  Public Class GartaniaTracking
    Inherits Model.Providers.GartaniaTracking

    Public Sub New(provider As Provider)
      MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' DirectCast exposes the database Provider's ConnectionString and throws InvalidCastException
    ''' if the base Provider is another type.
    ''' </summary>
    Private ReadOnly Property DatabaseProvider As Provider
      Get
        Return DirectCast(Me.Provider, Provider)
      End Get
    End Property

    ''' <summary>
    ''' The three FillProperties overloads copy the same seven columns. The compiler picks one by
    ''' the wrapper's type, so each wrapper class needs its own overload.
    ''' </summary>
    Private Overloads Sub FillProperties(ByRef objectData As Model.Diagnostics.GartaniaTracking, dr As GartaniaTrackingLoadAll)
      With objectData
        .GartaniaTrackingId = dr.GartaniaTrackingId
        .CustomInfo = dr.CustomInfo
        .RecordId = dr.RecordId
        .TableId = dr.TableId
        .TrackingDate = dr.TrackingDate
        .TrackingJob = dr.TrackingJob
        .UserId = dr.UserId
      End With
    End Sub

    ''' <summary>
    ''' Overload used by LoadById.
    ''' </summary>
    Private Overloads Sub FillProperties(ByRef objectData As Model.Diagnostics.GartaniaTracking, dr As GartaniaTrackingLoadById)
      With objectData
        .GartaniaTrackingId = dr.GartaniaTrackingId
        .CustomInfo = dr.CustomInfo
        .RecordId = dr.RecordId
        .TableId = dr.TableId
        .TrackingDate = dr.TrackingDate
        .TrackingJob = dr.TrackingJob
        .UserId = dr.UserId
      End With
    End Sub

    ''' <summary>
    ''' Overload used by LoadByUserId.
    ''' </summary>
    Private Overloads Sub FillProperties(ByRef objectData As Model.Diagnostics.GartaniaTracking, dr As GartaniaTrackingLoadByUserId)
      With objectData
        .GartaniaTrackingId = dr.GartaniaTrackingId
        .CustomInfo = dr.CustomInfo
        .RecordId = dr.RecordId
        .TableId = dr.TableId
        .TrackingDate = dr.TrackingDate
        .TrackingJob = dr.TrackingJob
        .UserId = dr.UserId
      End With
    End Sub

    ''' <summary>
    ''' Returns an empty list when the procedure yields no rows.
    ''' </summary>
    Public Overrides Function LoadAll() As GartaNiaObjectList(Of Model.Diagnostics.GartaniaTracking)
      Dim rv As New GartaNiaObjectList(Of Model.Diagnostics.GartaniaTracking)
      Dim dr As GartaniaTrackingLoadAll = Nothing

      Try
        ' Constructing the wrapper runs the procedure. The Finally block closes it, and through
        ' CommandBehavior.CloseConnection that also releases the connection.
        dr = New GartaniaTrackingLoadAll(GartaniaTrackingLoadAll_DR())
        While dr.Read
          Dim objectData As New Model.Diagnostics.GartaniaTracking(DatabaseProvider)
          FillProperties(objectData, dr)
          rv.Add(objectData)
        End While
      Finally
        ' dr is still Nothing if opening the connection or executing the procedure threw; in that
        ' case the wrapper function has already closed the connection itself.
        If dr Is Nothing = False Then
          dr.Close()
        End If
      End Try
      Return rv
    End Function

    ''' <summary>
    ''' Returns Nothing when no row matches gartaniaTrackingId, so callers must test for Nothing.
    ''' </summary>
    Public Overrides Function LoadById(gartaniaTrackingId As Integer) As Model.Diagnostics.GartaniaTracking
      Dim rv As Model.Diagnostics.GartaniaTracking = Nothing
      Dim dr As GartaniaTrackingLoadById = Nothing

      Try
        dr = New GartaniaTrackingLoadById(GartaniaTrackingLoadById_DR(gartaniaTrackingId))
        ' If rather than While: at most one row is consumed, and any further rows are ignored.
        If dr.Read Then
          rv = New Model.Diagnostics.GartaniaTracking(DatabaseProvider)
          FillProperties(rv, dr)
        End If
      Finally
        If dr Is Nothing = False Then
          dr.Close()
        End If
      End Try
      Return rv
    End Function

    ''' <summary>
    ''' Lists every row the procedure returns for userId; an unknown userId gives an empty list
    ''' rather than Nothing.
    ''' </summary>
    Public Overrides Function LoadByUserId(userId As Integer) As GartaNiaObjectList(Of Model.Diagnostics.GartaniaTracking)
      Dim rv As New GartaNiaObjectList(Of Model.Diagnostics.GartaniaTracking)
      Dim dr As GartaniaTrackingLoadByUserId = Nothing

      Try
        dr = New GartaniaTrackingLoadByUserId(GartaniaTrackingLoadByUserId_DR(userId))
        While dr.Read
          Dim objectData As New Model.Diagnostics.GartaniaTracking(DatabaseProvider)
          FillProperties(objectData, dr)
          rv.Add(objectData)
        End While
      Finally
        If dr Is Nothing = False Then
          dr.Close()
        End If
      End Try
      Return rv
    End Function

    ''' <summary>
    ''' Returns the procedure's RETURN value, read from the ReturnValue parameter after execution;
    ''' rv holds -1 until then.
    ''' </summary>
    Public Overrides Function Save(gartaniaTracking As Model.Diagnostics.GartaniaTracking) As Integer
      Const SP As String = "GartaniaTracking_Save"
      Dim cn As SqlClient.SqlConnection
      Dim rv As Integer = -1

      cn = New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)

      Try
        Dim cm As New SqlClient.SqlCommand(SP, cn)
        If cm Is Nothing = False Then
          With gartaniaTracking
            ' The object's own id is sent together with its data, so the procedure receives the
            ' key and the values in one call.
            cm.Parameters.Add("@GartaniaTrackingId", SqlDbType.Int).Value = .GartaniaTrackingId
            cm.Parameters.Add("@TrackingJob", SqlDbType.Int).Value = .TrackingJob
            cm.Parameters.Add("@UserId", SqlDbType.Int).Value = .UserId
            ' SqlDbType.DateTime is SQL Server's datetime type, so dates before 1753 are rejected
            ' and times are rounded to about 3 milliseconds.
            cm.Parameters.Add("@TrackingDate", SqlDbType.DateTime).Value = .TrackingDate
            cm.Parameters.Add("@TableId", SqlDbType.Int).Value = .TableId
            cm.Parameters.Add("@RecordId", SqlDbType.Int).Value = .RecordId
            ' CustomInfo is a String bound as SqlDbType.Xml, so the server parses it and rejects
            ' text that is not well-formed XML.
            cm.Parameters.Add("@CustomInfo", SqlDbType.Xml).Value = .CustomInfo
          End With
          ' The ReturnValue direction makes SQL Server fill this parameter with the procedure's
          ' integer RETURN value rather than with a result column.
          cm.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
          cm.CommandType = CommandType.StoredProcedure
          cn.Open()
          cm.ExecuteNonQuery()
          ' The value is only available after ExecuteNonQuery completes; a procedure that ends
          ' without an explicit RETURN yields 0 here.
          rv = CInt(cm.Parameters("@ReturnId").Value)
        End If
      Finally
        ' Runs whether or not execution failed, so the connection is released on both paths.
        cn.Close()
      End Try
      Return rv
    End Function

#Region " Stored Procedure Wrappers "
    ''' <summary>
    ''' Returns a reader positioned before the first row for one id; CommandBehavior.CloseConnection
    ''' hands the connection's lifetime to that reader.
    ''' </summary>
    Private Function GartaniaTrackingLoadById_DR(id As Integer) As SqlClient.SqlDataReader
      Const SP As String = "GartaniaTracking_LoadById"
      Dim cn As SqlClient.SqlConnection = New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim cm As SqlClient.SqlCommand = New SqlClient.SqlCommand(SP, cn)
      cm.Parameters.Add("@GartaniaTrackingId", SqlDbType.Int).Value = id
      cm.CommandType = CommandType.StoredProcedure
      cn.Open()
      ' If ExecuteReader throws, no reader exists to close the connection, so it is closed here
      ' before the exception is rethrown unchanged.
      Try
        Return cm.ExecuteReader(CommandBehavior.CloseConnection)
      Catch
        cn.Close()
        Throw
      End Try
    End Function

    Private Function GartaniaTrackingLoadByUserId_DR(userId As Integer) As SqlClient.SqlDataReader
      Const SP As String = "GartaniaTracking_LoadByUserId"
      Dim cn As SqlClient.SqlConnection = New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim cm As SqlClient.SqlCommand = New SqlClient.SqlCommand(SP, cn)
      cm.Parameters.Add("@UserId", SqlDbType.Int).Value = userId
      cm.CommandType = CommandType.StoredProcedure
      cn.Open()
      Try
        Return cm.ExecuteReader(CommandBehavior.CloseConnection)
      Catch
        cn.Close()
        Throw
      End Try
    End Function

    ''' <summary>
    ''' Same pattern with no parameters; the reader covers every tracking row.
    ''' </summary>
    Private Function GartaniaTrackingLoadAll_DR() As SqlClient.SqlDataReader
      Const SP As String = "GartaniaTracking_LoadAll"
      Dim cn As SqlClient.SqlConnection = New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim cm As SqlClient.SqlCommand = New SqlClient.SqlCommand(SP, cn)
      cm.CommandType = CommandType.StoredProcedure
      cn.Open()
      Try
        Return cm.ExecuteReader(CommandBehavior.CloseConnection)
      Catch
        cn.Close()
        Throw
      End Try
    End Function

    ''' <summary>
    ''' Typed view over the load-by-id reader. It has the same columns as the other two wrappers but
    ''' is its own type so that FillProperties can be chosen by overload.
    ''' </summary>
    Private Class GartaniaTrackingLoadById
      Inherits Provider.StoredProcedureWrapperBase

      ''' <summary>
      ''' These fields cache column positions resolved in GetOrdinal, not row values.
      ''' </summary>
      Private _GartaniaTrackingId As Integer
      Private _TrackingJob As Integer
      Private _UserId As Integer
      Private _TrackingDate As Integer
      Private _TableId As Integer
      Private _RecordId As Integer
      Private _CustomInfo As Integer

      Public Sub New(ByVal dataReader As SqlClient.SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' SqlDataReader.GetOrdinal throws IndexOutOfRangeException for a name the result does not
      ''' contain, so each string must name a column the procedure returns.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        _GartaniaTrackingId = SQLDataReader.GetOrdinal("GartaniaTrackingId")
        _TrackingJob = SQLDataReader.GetOrdinal("TrackingJob")
        _UserId = SQLDataReader.GetOrdinal("UserId")
        _TrackingDate = SQLDataReader.GetOrdinal("TrackingDate")
        _TableId = SQLDataReader.GetOrdinal("TableId")
        _RecordId = SQLDataReader.GetOrdinal("RecordId")
        _CustomInfo = SQLDataReader.GetOrdinal("CustomInfo")
      End Sub

      ''' <summary>
      ''' Each getter reads the current row at its cached ordinal, so it gives a row value only
      ''' after Read has returned True.
      ''' </summary>
      Public ReadOnly Property GartaniaTrackingId As Integer
        Get
          GartaniaTrackingId = GetInteger(_GartaniaTrackingId)
        End Get
      End Property

      Public ReadOnly Property TrackingJob As Integer
        Get
          TrackingJob = GetInteger(_TrackingJob)
        End Get
      End Property

      Public ReadOnly Property UserId As Integer
        Get
          UserId = GetInteger(_UserId)
        End Get
      End Property

      ''' <summary>
      ''' TrackingDate comes back as Date, the same type Save sends as DateTime.
      ''' </summary>
      Public ReadOnly Property TrackingDate As Date
        Get
          TrackingDate = GetDateTime(_TrackingDate)
        End Get
      End Property

      Public ReadOnly Property TableId As Integer
        Get
          TableId = GetInteger(_TableId)
        End Get
      End Property

      Public ReadOnly Property RecordId As Integer
        Get
          RecordId = GetInteger(_RecordId)
        End Get
      End Property

      ''' <summary>
      ''' CustomInfo is read as a plain string, which is the form Save sends back as XML.
      ''' </summary>
      Public ReadOnly Property CustomInfo As String
        Get
          CustomInfo = GetString(_CustomInfo)
        End Get
      End Property

    End Class

    ''' <summary>
    ''' Typed view over the load-by-user reader, with the same ordinal caching as the load-by-id
    ''' wrapper.
    ''' </summary>
    Private Class GartaniaTrackingLoadByUserId
      Inherits Provider.StoredProcedureWrapperBase

      Private _GartaniaTrackingId As Integer
      Private _TrackingJob As Integer
      Private _UserId As Integer
      Private _TrackingDate As Integer
      Private _TableId As Integer
      Private _RecordId As Integer
      Private _CustomInfo As Integer

      Public Sub New(ByVal dataReader As SqlClient.SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' Column names must match the load-by-user procedure's result, or GetOrdinal throws.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        _GartaniaTrackingId = SQLDataReader.GetOrdinal("GartaniaTrackingId")
        _TrackingJob = SQLDataReader.GetOrdinal("TrackingJob")
        _UserId = SQLDataReader.GetOrdinal("UserId")
        _TrackingDate = SQLDataReader.GetOrdinal("TrackingDate")
        _TableId = SQLDataReader.GetOrdinal("TableId")
        _RecordId = SQLDataReader.GetOrdinal("RecordId")
        _CustomInfo = SQLDataReader.GetOrdinal("CustomInfo")
      End Sub

      ''' <summary>
      ''' Reads the current row, valid only while Read's last result was True.
      ''' </summary>
      Public ReadOnly Property GartaniaTrackingId As Integer
        Get
          GartaniaTrackingId = GetInteger(_GartaniaTrackingId)
        End Get
      End Property

      Public ReadOnly Property TrackingJob As Integer
        Get
          TrackingJob = GetInteger(_TrackingJob)
        End Get
      End Property

      Public ReadOnly Property UserId As Integer
        Get
          UserId = GetInteger(_UserId)
        End Get
      End Property

      Public ReadOnly Property TrackingDate As Date
        Get
          TrackingDate = GetDateTime(_TrackingDate)
        End Get
      End Property

      Public ReadOnly Property TableId As Integer
        Get
          TableId = GetInteger(_TableId)
        End Get
      End Property

      Public ReadOnly Property RecordId As Integer
        Get
          RecordId = GetInteger(_RecordId)
        End Get
      End Property

      ''' <summary>
      ''' CustomInfo arrives as a string and is passed unchanged to the model object.
      ''' </summary>
      Public ReadOnly Property CustomInfo As String
        Get
          CustomInfo = GetString(_CustomInfo)
        End Get
      End Property

    End Class

    ''' <summary>
    ''' Typed view over the load-all reader; LoadAll drives its Read loop and closes it.
    ''' </summary>
    Private Class GartaniaTrackingLoadAll
      Inherits Provider.StoredProcedureWrapperBase

      Private _GartaniaTrackingId As Integer
      Private _TrackingJob As Integer
      Private _UserId As Integer
      Private _TrackingDate As Integer
      Private _TableId As Integer
      Private _RecordId As Integer
      Private _CustomInfo As Integer

      Public Sub New(ByVal dataReader As SqlClient.SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' Column names must match the load-all procedure's result, or GetOrdinal throws.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        _GartaniaTrackingId = SQLDataReader.GetOrdinal("GartaniaTrackingId")
        _TrackingJob = SQLDataReader.GetOrdinal("TrackingJob")
        _UserId = SQLDataReader.GetOrdinal("UserId")
        _TrackingDate = SQLDataReader.GetOrdinal("TrackingDate")
        _TableId = SQLDataReader.GetOrdinal("TableId")
        _RecordId = SQLDataReader.GetOrdinal("RecordId")
        _CustomInfo = SQLDataReader.GetOrdinal("CustomInfo")
      End Sub

      ''' <summary>
      ''' Reads the current row at the cached ordinal; LoadAll calls it only inside its Read loop.
      ''' </summary>
      Public ReadOnly Property GartaniaTrackingId As Integer
        Get
          GartaniaTrackingId = GetInteger(_GartaniaTrackingId)
        End Get
      End Property

      Public ReadOnly Property TrackingJob As Integer
        Get
          TrackingJob = GetInteger(_TrackingJob)
        End Get
      End Property

      Public ReadOnly Property UserId As Integer
        Get
          UserId = GetInteger(_UserId)
        End Get
      End Property

      Public ReadOnly Property TrackingDate As Date
        Get
          TrackingDate = GetDateTime(_TrackingDate)
        End Get
      End Property

      Public ReadOnly Property TableId As Integer
        Get
          TableId = GetInteger(_TableId)
        End Get
      End Property

      Public ReadOnly Property RecordId As Integer
        Get
          RecordId = GetInteger(_RecordId)
        End Get
      End Property

      ''' <summary>
      ''' Last of the seven columns; FillProperties copies it into CustomInfo on the model object.
      ''' </summary>
      Public ReadOnly Property CustomInfo As String
        Get
          CustomInfo = GetString(_CustomInfo)
        End Get
      End Property

    End Class
#End Region

  End Class

End Namespace
