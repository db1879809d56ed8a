' Loads, saves, deletes and name-checks custom time periods through SQL Server stored procedures.
' Reads go through a private _DR helper, which opens a connection and returns a reader that owns
' it. The nested CustomTimePeriodLoadAll class wraps that reader and reads columns by cached
' ordinal, and FillProperties copies each row into a model object. Writes build a stored procedure
' command with typed parameters and take their result from the procedure's RETURN value. Each call
' opens and closes its own connection, so calls share no connection state.
Imports GartaNia.Fundamentals.Model.Providers.Database
Imports GartaNiaDB

Namespace Model.Providers.Database

  Public Class CustomTimePeriod
    Inherits GartaNia.Fundamentals.Model.Providers.CustomTimePeriod

    Public Sub New(provider As Provider)
      MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' Returns the base class's Provider as this namespace's Provider; every connection string in
    ''' this class comes from it.
    ''' </summary>
    Private ReadOnly Property DatabaseProvider As Provider
      Get
        Return Me.Provider
      End Get
    End Property

    Public Overrides Function LoadAll(loadOnlyEnabledItems As Boolean) As GartaNiaObjectList(Of Model.CustomTimePeriod)
      Dim ObjectList As New GartaNiaObjectList(Of Model.CustomTimePeriod)
      Dim dr As CustomTimePeriodLoadAll
      Try
        dr = New CustomTimePeriodLoadAll(CustomTimePeriodLoadAll_DR(loadOnlyEnabledItems))

        While dr.Read
          Dim ObjectData As New Model.CustomTimePeriod(Me.DatabaseProvider)
          FillProperties(ObjectData, dr)
          ObjectList.Add(ObjectData)
        End While
      Finally
        ' The reader was opened with CommandBehavior.CloseConnection, so the connection stays open
        ' until the reader behind dr is closed, which is why this runs in Finally even when
        ' reading fails.
        If Not dr Is Nothing Then dr.Close()
      End Try
      Return ObjectList
    End Function

    ''' <summary>
    ''' Uses only the first row returned for the name and ignores any others; returns Nothing when
    ''' no row comes back, so callers must check the result.
    ''' </summary>
    Public Overrides Function LoadByName(name As String) As Model.CustomTimePeriod
      Dim ObjectData As Model.CustomTimePeriod
      Dim dr As CustomTimePeriodLoadAll
      Try
        dr = New CustomTimePeriodLoadAll(Me.CustomTimePeriodLoadByName_DR(name))
        If dr.Read Then
          ObjectData = New Model.CustomTimePeriod(Me.DatabaseProvider)
          FillProperties(ObjectData, dr)
        End If
      Finally
        If Not dr Is Nothing Then dr.Close()
      End Try
      Return ObjectData
    End Function

    Public Overrides Function Save(customTimePeriod As Model.CustomTimePeriod) As Integer
      Dim Result As Integer
      Dim cn As New Microsoft.Data.SqlClient.SqlConnection(Me.DatabaseProvider.ConnectionString)
      Dim cm As New Microsoft.Data.SqlClient.SqlCommand("CustomTimePeriod_Save", cn)
      Try
        With cm.Parameters
          .Add("@CustomTimePeriodId", SqlDbType.Int).Value = customTimePeriod.CustomTimePeriodId
          .Add("@Name", SqlDbType.NVarChar, 100).Value = customTimePeriod.Name
          .Add("@ShiftFrom", SqlDbType.Int).Value = customTimePeriod.ShiftFrom
          .Add("@ShiftTo", SqlDbType.Int).Value = customTimePeriod.ShiftTo
          ' A from-date that fails IsDateNotMinAndValid is left out of the call entirely rather
          ' than sent as a value; the to-date is filtered by IsDateNotMax instead, so the two
          ' bounds pass different checks.
          If Model.CustomTimePeriod.IsDateNotMinAndValid(customTimePeriod.FixedDateFrom) Then
            .Add("@FixedDateFrom", SqlDbType.DateTime).Value = customTimePeriod.FixedDateFrom
          End If
          If Model.CustomTimePeriod.IsDateNotMax(customTimePeriod.FixedDateTo) Then
            .Add("@FixedDateTo", SqlDbType.DateTime).Value = customTimePeriod.FixedDateTo
          End If
          .Add("@TimePeriodConstantFrom", SqlDbType.Int).Value = customTimePeriod.TimePeriodConstantFrom
          .Add("@TimePeriodConstantTo", SqlDbType.Int).Value = customTimePeriod.TimePeriodConstantTo
          .Add("@Enabled", SqlDbType.Bit).Value = customTimePeriod.Enabled
          .Add("@Position", SqlDbType.Int).Value = customTimePeriod.Position
          ' Filled from the procedure's RETURN statement only after ExecuteNonQuery completes, so
          ' it is read afterwards.
          .Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
        End With

        cm.CommandType = CommandType.StoredProcedure
        cn.Open()
        cm.ExecuteNonQuery()
        Result = CInt(cm.Parameters.Item("@ReturnId").Value)
      Catch ex As Exception
        ' Rethrown as a plain Exception with the original as InnerException, so callers catching
        ' SqlException by type will not match it.
        Throw New Exception(ex.Message, ex)
      Finally
        If Not cn Is Nothing Then cn.Close()
      End Try
      Return Result
    End Function

    ''' <summary>
    ''' Returns the RETURN value of CustomTimePeriod_Delete unchanged; this code gives the number no
    ''' meaning of its own.
    ''' </summary>
    Public Overrides Function Delete(customTimePeriodId As Integer) As Integer
      Dim Result As Integer
      Dim cn As New Microsoft.Data.SqlClient.SqlConnection(Me.DatabaseProvider.ConnectionString)
      Dim cm As New Microsoft.Data.SqlClient.SqlCommand("CustomTimePeriod_Delete", cn)
      Try
        With cm.Parameters
          .Add("@CustomTimePeriodId", SqlDbType.Int).Value = customTimePeriodId
          .Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
        End With

        cm.CommandType = CommandType.StoredProcedure
        cn.Open()
        cm.ExecuteNonQuery()
        Result = CType(cm.Parameters.Item("@ReturnId").Value, Integer)
      Catch ex As Exception
        Throw New Exception(ex.Message, ex)
      Finally
        If Not cn Is Nothing Then cn.Close()
      End Try
      Return Result
    End Function

    ''' <summary>
    ''' CBool maps any non-zero RETURN value to True and zero to False; for example, a return of 1
    ''' or -1 both give True.
    ''' </summary>
    Public Overrides Function CheckName(name As String) As Boolean
      Dim Result As Boolean
      Dim cn As New Microsoft.Data.SqlClient.SqlConnection(Me.DatabaseProvider.ConnectionString)
      Dim cm As New Microsoft.Data.SqlClient.SqlCommand("CustomTimePeriod_CheckName", cn)

      cm.Parameters.Add("@Name", SqlDbType.NVarChar, 100).Value = name
      cm.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue

      cm.CommandType = CommandType.StoredProcedure
      Try
        cn.Open()
        cm.ExecuteNonQuery()
        cn.Close()

        Result = CBool(cm.Parameters.Item("@ReturnId").Value)
      Finally
        ' Dispose runs on both paths, releasing the connection even when Open or execution throws;
        ' errors here are not wrapped, unlike in Save and Delete.
        cn.Dispose()
      End Try
      Return Result
    End Function

#Region "Private functions - DataReaders"

    ''' <summary>
    ''' Exposes the current reader row as typed properties. LoadAll, LoadByName and LoadById all use
    ''' it, so their procedures must return columns with exactly these names.
    ''' </summary>
    Private Class CustomTimePeriodLoadAll
      Inherits Provider.StoredProcedureWrapperBase

      Public Sub New(dataReader As Microsoft.Data.SqlClient.SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' Each field holds a column position, not a value, so each one is an Integer even where its
      ''' property returns a string, date or flag.
      ''' </summary>
      Private _CustomTimePeriodId As Integer
      Private _Name As Integer
      Private _ShiftFrom As Integer
      Private _ShiftTo As Integer
      Private _FixedDateFrom As Integer
      Private _FixedDateTo As Integer
      Private _TimePeriodConstantFrom As Integer
      Private _TimePeriodConstantTo As Integer
      Private _Enabled As Integer
      Private _IsPredefined As Integer
      Private _Position As Integer

      ''' <summary>
      ''' Looks up each column's position by name on the base class's SQLDataReader, so the typed
      ''' getters read by position.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        _CustomTimePeriodId = SQLDataReader.GetOrdinal("CustomTimePeriodId")
        _Name = SQLDataReader.GetOrdinal("Name")
        _ShiftFrom = SQLDataReader.GetOrdinal("ShiftFrom")
        _ShiftTo = SQLDataReader.GetOrdinal("ShiftTo")
        _FixedDateFrom = SQLDataReader.GetOrdinal("FixedDateFrom")
        _FixedDateTo = SQLDataReader.GetOrdinal("FixedDateTo")
        _TimePeriodConstantFrom = SQLDataReader.GetOrdinal("TimePeriodConstantFrom")
        _TimePeriodConstantTo = SQLDataReader.GetOrdinal("TimePeriodConstantTo")
        _Enabled = SQLDataReader.GetOrdinal("Enabled")
        _IsPredefined = SQLDataReader.GetOrdinal("IsPredefined")
        _Position = SQLDataReader.GetOrdinal("Position")
      End Sub

      Public ReadOnly Property CustomTimePeriodId As Integer
        Get
          Return GetInteger(_CustomTimePeriodId)
        End Get
      End Property

      Public ReadOnly Property Name As String
        Get
          Return GetString(_Name)
        End Get
      End Property

      Public ReadOnly Property ShiftFrom As Integer
        Get
          Return GetInteger(_ShiftFrom)
        End Get
      End Property

      Public ReadOnly Property ShiftTo As Integer
        Get
          Return GetInteger(_ShiftTo)
        End Get
      End Property

      Public ReadOnly Property FixedDateFrom As Date
        Get
          Return GetDateTime(_FixedDateFrom)
        End Get
      End Property

      Public ReadOnly Property FixedDateTo As Date
        Get
          Return GetDateTime(_FixedDateTo)
        End Get
      End Property

      Public ReadOnly Property TimePeriodConstantFrom As Integer
        Get
          Return GetInteger(_TimePeriodConstantFrom)
        End Get
      End Property

      Public ReadOnly Property TimePeriodConstantTo As Integer
        Get
          Return GetInteger(_TimePeriodConstantTo)
        End Get
      End Property

      Public ReadOnly Property Enabled As Boolean
        Get
          Return GetBoolean(_Enabled)
        End Get
      End Property

      Public ReadOnly Property IsPredefined As Boolean
        Get
          Return GetBoolean(_IsPredefined)
        End Get
      End Property

      Public ReadOnly Property Position As Integer
        Get
          Return GetInteger(_Position)
        End Get
      End Property

    End Class
    ''' <summary>
    ''' CommandBehavior.CloseConnection makes the returned reader close the connection when it is
    ''' closed. If ExecuteReader throws, there is no reader to do that, so the Catch closes the
    ''' connection and rethrows.
    ''' </summary>
    Private Function CustomTimePeriodLoadAll_DR(loadOnlyEnabledItems As Boolean) As Microsoft.Data.SqlClient.SqlDataReader
      Dim cn As New Microsoft.Data.SqlClient.SqlConnection(Me.DatabaseProvider.ConnectionString)
      Dim cm As New Microsoft.Data.SqlClient.SqlCommand("CustomTimePeriod_LoadAll", cn)
      cm.Parameters.Add("@LoadOnlyEnabledItems", SqlDbType.Bit).Value = loadOnlyEnabledItems
      cm.CommandType = CommandType.StoredProcedure
      cn.Open()
      Try
        Return cm.ExecuteReader(CommandBehavior.CloseConnection)
      Catch
        cn.Close()
        Throw
      End Try
    End Function

    Private Function CustomTimePeriodLoadByName_DR(name As String) As Microsoft.Data.SqlClient.SqlDataReader
      Dim cn As New Microsoft.Data.SqlClient.SqlConnection(Me.DatabaseProvider.ConnectionString)
      Dim cm As New Microsoft.Data.SqlClient.SqlCommand("CustomTimePeriod_LoadByName", cn)
      cm.Parameters.Add("@Name", SqlDbType.NVarChar, 100).Value = name
      cm.CommandType = CommandType.StoredProcedure
      cn.Open()
      Try
        Return cm.ExecuteReader(CommandBehavior.CloseConnection)
      Catch
        cn.Close()
        Throw
      End Try
    End Function

    Private Function CustomTimePeriodLoadById_DR(id As Integer) As Microsoft.Data.SqlClient.SqlDataReader
      Dim cn As New Microsoft.Data.SqlClient.SqlConnection(Me.DatabaseProvider.ConnectionString)
      Dim cm As New Microsoft.Data.SqlClient.SqlCommand("CustomTimePeriod_LoadById", cn)
      cm.Parameters.Add("@id", SqlDbType.Int).Value = id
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
    ''' The two constant columns are cast straight to the TimePeriodConstant enum without a range
    ''' check, so an integer that matches no member is kept as that number.
    ''' </summary>
    Private Sub FillProperties(objectData As Model.CustomTimePeriod, dr As CustomTimePeriodLoadAll)
      objectData.CustomTimePeriodId = dr.CustomTimePeriodId
      objectData.Name = dr.Name
      objectData.ShiftFrom = dr.ShiftFrom
      objectData.ShiftTo = dr.ShiftTo
      objectData.FixedDateFrom = dr.FixedDateFrom
      objectData.FixedDateTo = dr.FixedDateTo
      objectData.TimePeriodConstantFrom = CType(dr.TimePeriodConstantFrom, Model.CustomTimePeriod.TimePeriodConstant)
      objectData.TimePeriodConstantTo = CType(dr.TimePeriodConstantTo, Model.CustomTimePeriod.TimePeriodConstant)
      objectData.Enabled = dr.Enabled
      objectData.IsPredefined = dr.IsPredefined
      objectData.Position = dr.Position
    End Sub

    ''' <summary>
    ''' Same pattern as LoadByName: uses the first row only and returns Nothing when the id yields
    ''' no row.
    ''' </summary>
    Public Overrides Function LoadById(id As Integer) As Model.CustomTimePeriod
      Dim objectData As Model.CustomTimePeriod
      Dim dr As CustomTimePeriodLoadAll
      Try
        dr = New CustomTimePeriodLoadAll(Me.CustomTimePeriodLoadById_DR(id))

        If dr.Read Then
          objectData = New Model.CustomTimePeriod(Me.DatabaseProvider)
          FillProperties(objectData, dr)
        End If
      Finally
        If Not dr Is Nothing Then dr.Close()
      End Try
      Return objectData
    End Function

#End Region

  End Class

End Namespace
