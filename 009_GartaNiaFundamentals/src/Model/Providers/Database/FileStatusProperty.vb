' Reads and writes file status property records through SQL Server stored procedures. Each load
' takes the same path: a private _DR function opens a connection and returns a reader, a nested
' wrapper class turns column names into positions, and a FillProperties overload copies each row
' into a new model object. The overload is chosen by the wrapper's type. Save and IsSetOnFile each
' open their own connection and close it in a Finally block.
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Enums

Namespace Model.Providers.Database

  Public Class FileStatusProperty
    Inherits Fundamentals.Model.Providers.FileStatusProperty

    Public Sub New(ByVal provider As Provider)
      MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' Casts the base class's Provider to the database provider so its ConnectionString can be
    ''' reached. CType throws InvalidCastException if this instance was built with a provider of
    ''' another type.
    ''' </summary>
    Private ReadOnly Property DatabaseProvider As Database.Provider
      Get
        Return CType(Provider, Database.Provider)
      End Get
    End Property

    ''' <summary>
    ''' Returns one object per row, in the order the procedure yields them. A procedure that returns
    ''' no rows gives an empty list rather than Nothing.
    ''' </summary>
    Public Overrides Function LoadAll() As GartaNiaObjectList(Of Fundamentals.Model.FileStatusProperty)
      Dim fileStatusPropertyList As New GartaNiaObjectList(Of Fundamentals.Model.FileStatusProperty)

      Dim dr As FileStatusPropertyLoadAll

      Try
        dr = New FileStatusPropertyLoadAll(FileStatusPropertyLoadAll_DR())
        While dr.Read()
          Dim statusProperty As New Fundamentals.Model.FileStatusProperty(DatabaseProvider)
          FillProperties(statusProperty, dr)
          fileStatusPropertyList.Add(statusProperty)
        End While
      Finally
        ' If FileStatusPropertyLoadAll_DR throws, dr is never assigned, so the null-conditional
        ' skips Close. Otherwise Close still runs when mapping a row fails part way through the
        ' loop.
        dr?.Close()
      End Try

      Return fileStatusPropertyList
    End Function

    ''' <summary>
    ''' Copies the three columns the LoadAll wrapper exposes. A column added to the procedure's
    ''' result has to be added here and also to the wrapper's GetOrdinal and properties.
    ''' </summary>
    Private Sub FillProperties(ByVal objectData As Fundamentals.Model.FileStatusProperty, ByVal dr As FileStatusPropertyLoadAll)
      objectData.FileStatusPropertyId = dr.FileStatusPropertyId
      objectData.FileStatusPropertyName = dr.FileStatusPropertyName
      objectData.IsUniqueProperty = dr.IsUniqueProperty
    End Sub

    ''' <summary>
    ''' Builds a parameterless stored procedure call and hands back an open reader. The connection
    ''' has to be opened before ExecuteReader, because a reader cannot run on a closed connection.
    ''' </summary>
    Private Function FileStatusPropertyLoadAll_DR() As Microsoft.Data.SqlClient.SqlDataReader
      Dim cn As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim command As New Microsoft.Data.SqlClient.SqlCommand("FileStatusProperty_LoadAll", cn)

      command.CommandType = CommandType.StoredProcedure

      cn.Open()

      ' CloseConnection ties the connection's lifetime to the returned reader. The caller must
      ' close the reader, because cn is closed here only when execution fails.
      Try
        Return command.ExecuteReader(CommandBehavior.CloseConnection)
      Catch
        cn.Close()
        Throw
      End Try
    End Function

    ''' <summary>
    ''' Reads only the first row, and any extra rows are ignored. If the procedure returns no row,
    ''' statusProperty keeps its default of Nothing, so the caller gets Nothing instead of an
    ''' exception.
    ''' </summary>
    Public Overrides Function LoadById(ByVal fileStatusPropertyId As Integer) As Fundamentals.Model.FileStatusProperty

      Dim statusProperty As Fundamentals.Model.FileStatusProperty

      Dim dr As FileStatusPropertyLoadById

      Try
        dr = New FileStatusPropertyLoadById(FileStatusPropertyLoadById_DR(fileStatusPropertyId))
        If dr.Read() Then
          statusProperty = New Fundamentals.Model.FileStatusProperty(DatabaseProvider)
          FillProperties(statusProperty, dr)
        End If
      Finally
        dr?.Close()
      End Try

      Return statusProperty
    End Function

    ''' <summary>
    ''' Has the same body as the LoadAll overload. It exists separately because overloads are
    ''' resolved by the wrapper's type at compile time.
    ''' </summary>
    Private Sub FillProperties(ByVal objectData As Fundamentals.Model.FileStatusProperty, ByVal dr As FileStatusPropertyLoadById)
      objectData.FileStatusPropertyId = dr.FileStatusPropertyId
      objectData.FileStatusPropertyName = dr.FileStatusPropertyName
      objectData.IsUniqueProperty = dr.IsUniqueProperty
    End Sub

    Private Function FileStatusPropertyLoadById_DR(ByVal FileStatusPropertyId As Integer) As Microsoft.Data.SqlClient.SqlDataReader
      Dim cn As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim command As New Microsoft.Data.SqlClient.SqlCommand("FileStatusProperty_LoadById", cn)

      ' With CommandType.StoredProcedure the parameter is bound by name, so the name must match
      ' the procedure's parameter exactly.
      command.Parameters.Add("@fileStatusPropertyId", SqlDbType.Int).Value = FileStatusPropertyId
      command.CommandType = CommandType.StoredProcedure
      cn.Open()
      Try
        Return command.ExecuteReader(CommandBehavior.CloseConnection)
      Catch
        cn.Close()
        Throw
      End Try
    End Function

    ''' <summary>
    ''' Sends only the id and the name. The procedure's return value comes back through the
    ''' ReturnValue parameter after ExecuteNonQuery and is written to the object's id. For example,
    ''' if the procedure returns 7, the object passed in now has FileStatusPropertyId 7.
    ''' </summary>
    Public Overrides Sub Save(fileStatusProperty As Fundamentals.Model.FileStatusProperty)
      Dim cn As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim command As New Microsoft.Data.SqlClient.SqlCommand("FileStatusProperty_Save", cn)

      Try
        With fileStatusProperty
          command.Parameters.Add("@fileStatusPropertyId", SqlDbType.Int).Value = .FileStatusPropertyId
          command.Parameters.Add("@fileStatusPropertyName", SqlDbType.NVarChar, 100).Value = .FileStatusPropertyName
          command.Parameters.Add("@returnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
        End With

        command.CommandType = CommandType.StoredProcedure

        cn.Open()
        command.ExecuteNonQuery()
        fileStatusProperty.FileStatusPropertyId = CInt(command.Parameters("@returnId").Value)
      Finally
        ' Closing in Finally releases the connection whether the call succeeds or throws. Calling
        ' Close on a connection that never opened does nothing.
        cn.Close()
      End Try
    End Sub

    ''' <summary>
    ''' The enum argument goes into an Int parameter, so the procedure sees its underlying number.
    ''' ExecuteScalar yields the first column of the first row. CBool turns any nonzero number into
    ''' True, and no row at all (Nothing) into False.
    ''' </summary>
    Public Overrides Function IsSetOnFile(fileId As Integer, fileStatusPropertyId As Fundamentals.Enums.FileStatusProperty) As Boolean
      Dim cn As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim command As New Microsoft.Data.SqlClient.SqlCommand("FileStatusProperty_IsSetOnFile", cn)

      Dim ret = False

      Try
        command.Parameters.Add("@fileId", SqlDbType.Int).Value = fileId
        command.Parameters.Add("@fileStatusPropertyId", SqlDbType.Int).Value = fileStatusPropertyId

        command.CommandType = CommandType.StoredProcedure

        cn.Open()
        ret = CBool(command.ExecuteScalar)

      Finally
        cn.Close()

      End Try

      Return ret
    End Function

    ''' <summary>
    ''' The private fields hold column positions, not values, which is why even the name and flag
    ''' fields are Integer. Each property reads the current row at its stored position.
    ''' </summary>
    Private Class FileStatusPropertyLoadAll
      Inherits Provider.StoredProcedureWrapperBase

      Private _FileStatusPropertyId As Integer
      Private _FileStatusPropertyName As Integer
      Private _IsUniqueProperty As Integer

      Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      Protected Overrides Sub GetOrdinal()
        _FileStatusPropertyId = GartaNiaDB.SQLDataReader.GetOrdinal("FileStatusPropertyId")
        _FileStatusPropertyName = GartaNiaDB.SQLDataReader.GetOrdinal("FileStatusPropertyName")
        _IsUniqueProperty = GartaNiaDB.SQLDataReader.GetOrdinal("IsUniqueProperty")
      End Sub

      Public ReadOnly Property FileStatusPropertyId As Integer
        Get
          Return GartaNiaDB.GetInteger(_FileStatusPropertyId)
        End Get
      End Property

      Public ReadOnly Property FileStatusPropertyName As String
        Get
          Return GartaNiaDB.GetString(_FileStatusPropertyName)
        End Get
      End Property

      Public ReadOnly Property IsUniqueProperty As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_IsUniqueProperty)
        End Get
      End Property
    End Class

    Private Class FileStatusPropertyLoadById
      Inherits Provider.StoredProcedureWrapperBase

      Private _FileStatusPropertyId As Integer
      Private _FileStatusPropertyName As Integer
      Private _IsUniqueProperty As Integer

      Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      Protected Overrides Sub GetOrdinal()
        ' These column names are written in lower case, unlike the LoadAll wrapper. They have to
        ' resolve against the columns FileStatusProperty_LoadById returns.
        _FileStatusPropertyId = GartaNiaDB.SQLDataReader.GetOrdinal("fileStatusPropertyId")
        _FileStatusPropertyName = GartaNiaDB.SQLDataReader.GetOrdinal("fileStatusPropertyName")
        _IsUniqueProperty = GartaNiaDB.SQLDataReader.GetOrdinal("IsUniqueProperty")
      End Sub

      Public ReadOnly Property FileStatusPropertyId As Integer
        Get
          Return GartaNiaDB.GetInteger(_FileStatusPropertyId)
        End Get
      End Property

      Public ReadOnly Property FileStatusPropertyName As String
        Get
          Return GartaNiaDB.GetString(_FileStatusPropertyName)
        End Get
      End Property

      Public ReadOnly Property IsUniqueProperty As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_IsUniqueProperty)
        End Get
      End Property
    End Class

  End Class

End Namespace
