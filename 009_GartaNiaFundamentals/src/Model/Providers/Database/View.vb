' Provides SQL Server access for views: checking a name, testing whether a view is in use,
' deleting, saving, and loading all or one. The command methods each open a connection, run one
' stored procedure and close it in Finally, returning the procedure's RETURN value where they have
' a result. The two loaders get a reader from a _DR function, wrap it in a nested class that maps
' column names to ordinals, and copy rows into Model.View objects through the FillProperties
' overload matching the wrapper type.
Imports SqlClient = Microsoft.Data.SqlClient

Namespace Model.Providers.Database

Public Class View
  Inherits GartaNia.Fundamentals.Model.Providers.View

  Public Sub New(ByVal provider As GartaNia.Fundamentals.Model.Providers.Database.Provider)
    MyBase.New(provider)
  End Sub

  Private ReadOnly Property DatabaseProvider As GartaNia.Fundamentals.Model.Providers.Database.Provider
    Get
      Return Provider
    End Get
  End Property

#Region "PUBLIC METHODS"

  ''' <summary>
  ''' Passes the view id and the name as NVarChar(50) to View_CheckName and converts its RETURN
  ''' value to Boolean. The Return inside Try evaluates the value first, then the Finally closes the
  ''' connection.
  ''' </summary>
  Public Overrides Function ChekName(viewId As Integer, name As String) As Boolean
    Dim cn As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
    Dim cm As New SqlClient.SqlCommand("View_CheckName", cn)

    Try
      cm.Parameters.Add("@viewId", SqlDbType.Int).Value = viewId
      cm.Parameters.Add("@name", SqlDbType.NVarChar, 50).Value = name
      cm.Parameters.Add("@ReturnResult", SqlDbType.Bit).Direction = ParameterDirection.ReturnValue

      cm.CommandType = CommandType.StoredProcedure
      cn.Open()
      cm.ExecuteNonQuery()

      Return CBool(cm.Parameters("@ReturnResult").Value)
    Finally
      cn.Close()
    End Try
  End Function

  ''' <summary>
  ''' Same pattern as ChekName, but the result is read after the Finally; the parameter keeps its
  ''' value once the connection is closed. CBool gives True for any nonzero return.
  ''' </summary>
  Public Overrides Function InUse(viewId As Integer) As Boolean
    Dim cn As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
    Dim cm As New SqlClient.SqlCommand("View_InUse", cn)

    Try
      cm.Parameters.Add("@ViewId", SqlDbType.Int).Value = viewId
      cm.Parameters.Add("@ReturnResult", SqlDbType.Int).Direction = ParameterDirection.ReturnValue

      cm.CommandType = CommandType.StoredProcedure
      cn.Open()
      cm.ExecuteNonQuery()

    Finally
      cn.Close()
    End Try

    Return CBool(cm.Parameters("@ReturnResult").Value)
  End Function

  ''' <summary>
  ''' Runs View_Delete for one id; nothing is returned, and the connection is closed even if the
  ''' call fails.
  ''' </summary>
  Public Overrides Sub Delete(ByVal viewId As Integer)
    Dim cn As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
    Dim cm As New SqlClient.SqlCommand("View_Delete", cn)

    Try
      cm.Parameters.Add("@viewId", SqlDbType.Int).Value = viewId
      cm.CommandType = CommandType.StoredProcedure
      cn.Open()
      cm.ExecuteNonQuery()
    Finally
      cn.Close()
    End Try
  End Sub

  ''' <summary>
  ''' Used by LoadAll; overload resolution picks it by the ViewLoadAll reader type. Both overloads
  ''' copy the same four columns.
  ''' </summary>
  Private Sub FillProperties(ByVal ObjectData As Model.View, ByVal dr As ViewLoadAll)
    ObjectData.ViewId = dr.ViewId
    ObjectData.Name = dr.Name
    ObjectData.TableId = dr.TableId
    ObjectData.Sort = dr.Sort
  End Sub

  Public Overrides Function LoadAll(ByVal typeLoadAll As Model.View.TypeLoadAll) As GartaNiaObjectList(Of Model.View)
    Dim result As New GartaNiaObjectList(Of Model.View)

    Dim dr As ViewLoadAll = Nothing
    Try
      dr = New ViewLoadAll(ViewLoadAll_DR(typeLoadAll))

      Do While dr.Read()
        Dim view As New Model.View(DatabaseProvider)
        FillProperties(view, dr)
        result.Add(view)
      Loop
    Finally
      If Not dr Is Nothing Then
        dr.Close()
      End If
    End Try
    Return result
  End Function

  Private Sub FillProperties(ByVal ObjectData As Model.View, ByVal dr As ViewLoadById)
    ObjectData.ViewId = dr.ViewId
    ObjectData.Name = dr.Name
    ObjectData.TableId = dr.TableId
    ObjectData.Sort = dr.Sort
  End Sub

  ''' <summary>
  ''' Returns Nothing if no row matches; otherwise only the first row is used.
  ''' </summary>
  Public Overrides Function LoadById(ByVal viewId As Integer) As Model.View
    Dim result As Model.View = Nothing

    Dim dr As ViewLoadById = Nothing
    Try
      dr = New ViewLoadById(ViewLoadById_DR(viewId))
      If dr.Read() Then
        result = New Model.View(DatabaseProvider)
        FillProperties(result, dr)
      End If
    Finally
      If Not dr Is Nothing Then
        dr.Close()
      End If
    End Try
    Return result
  End Function

  ''' <summary>
  ''' Sends the view's four fields to View_Save and returns the procedure's RETURN value converted
  ''' with Convert.ToInt32. If execution throws, the exception leaves through the Finally, so the
  ''' initial 0 is never returned by itself.
  ''' </summary>
  Public Overrides Function Save(ByVal view As Model.View) As Integer
    Dim cn As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
    Dim cm As New SqlClient.SqlCommand("View_Save", cn)

    Dim result As Integer = 0
    Try
      With view
        cm.Parameters.Add("@ViewId", SqlDbType.Int).Value = .ViewId
        cm.Parameters.Add("@Name", SqlDbType.NVarChar, 50).Value = .Name
        cm.Parameters.Add("@TableId", SqlDbType.Int).Value = .TableId
        cm.Parameters.Add("@Sort", SqlDbType.Int).Value = .Sort
        cm.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
      End With

      cm.CommandType = CommandType.StoredProcedure
      cn.Open()
      cm.ExecuteNonQuery()
      result = System.Convert.ToInt32(cm.Parameters("@ReturnId").Value)
    Finally
      cn.Close()
    End Try

    Return result
  End Function


#End Region

#Region "STORED PROCEDURE ViewLoadAll"

  ''' <summary>
  ''' Opens the connection before the Try, so only an ExecuteReader failure is caught and closes it;
  ''' the returned reader closes the connection when it is closed.
  ''' </summary>
  Private Function ViewLoadAll_DR(ByVal typeLoadAll As GartaNia.Fundamentals.Model.View.TypeLoadAll) As SqlClient.SqlDataReader
    Dim cn As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
    Dim cm As New SqlClient.SqlCommand("View_LoadAll", cn)

    cm.Parameters.Add("@TypeLoadAll", SqlDbType.Int).Value = typeLoadAll
    cm.CommandType = CommandType.StoredProcedure
    cn.Open()
    Try
      Return cm.ExecuteReader(CommandBehavior.CloseConnection)
    Catch
      cn.Close()
      Throw
    End Try
  End Function

  Private Class ViewLoadAll
    Inherits GartaNia.Fundamentals.Model.Providers.Database.Provider.StoredProcedureWrapperBase

    ''' <summary>
    ''' Column ordinals for the four View_LoadAll columns; GetOrdinal sets them and the properties
    ''' read through them.
    ''' </summary>
    Private _ViewId As Int32 'Int32
    Private _Name As Int32 'String
    Private _TableId As Int32 'Int32
    Private _Sort As Int32 'Int32

    Public Sub New(ByVal dataReader As SqlClient.SqlDataReader)
      MyBase.New(dataReader)
    End Sub


    Protected Overrides Sub GetOrdinal()
      _ViewId = GartaNiaDB.SQLDataReader.GetOrdinal("ViewId")
      _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
      _TableId = GartaNiaDB.SQLDataReader.GetOrdinal("TableId")
      _Sort = GartaNiaDB.SQLDataReader.GetOrdinal("Sort")
    End Sub

    Public ReadOnly Property ViewId() As Int32
      Get
        Return GartaNiaDB.GetInteger(_ViewId)
      End Get
    End Property

    Public ReadOnly Property Name() As String
      Get
        Return GartaNiaDB.GetString(_Name)
      End Get
    End Property

    Public ReadOnly Property TableId() As Int32
      Get
        Return GartaNiaDB.GetInteger(_TableId)
      End Get
    End Property

    Public ReadOnly Property Sort() As Int32
      Get
        Return GartaNiaDB.GetInteger(_Sort)
      End Get
    End Property

  End Class
#End Region

#Region "STORED PROCEDURE ViewLoadById"

  ''' <summary>
  ''' Same pattern as ViewLoadAll_DR, for View_LoadById.
  ''' </summary>
  Private Function ViewLoadById_DR(ByVal viewId As Int32) As SqlClient.SqlDataReader
    Dim cn As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
    Dim cm As New SqlClient.SqlCommand("View_LoadById", cn)

    cm.Parameters.Add("@ViewId", SqlDbType.Int).Value = viewId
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
  ''' Same columns as ViewLoadAll; its distinct type selects the second FillProperties overload.
  ''' </summary>
  Private Class ViewLoadById
    Inherits GartaNia.Fundamentals.Model.Providers.Database.Provider.StoredProcedureWrapperBase

    Private _ViewId As Int32 'Int32
    Private _Name As Int32 'String
    Private _TableId As Int32 'Int32
    Private _Sort As Int32 'Int32

    Public Sub New(ByVal dataReader As SqlClient.SqlDataReader)
      MyBase.New(dataReader)
    End Sub


    Protected Overrides Sub GetOrdinal()
      _ViewId = GartaNiaDB.SQLDataReader.GetOrdinal("ViewId")
      _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
      _TableId = GartaNiaDB.SQLDataReader.GetOrdinal("TableId")
      _Sort = GartaNiaDB.SQLDataReader.GetOrdinal("Sort")
    End Sub

    Public ReadOnly Property ViewId() As Int32
      Get
        Return GartaNiaDB.GetInteger(_ViewId)
      End Get
    End Property

    Public ReadOnly Property Name() As String
      Get
        Return GartaNiaDB.GetString(_Name)
      End Get
    End Property

    Public ReadOnly Property TableId() As Int32
      Get
        Return GartaNiaDB.GetInteger(_TableId)
      End Get
    End Property

    Public ReadOnly Property Sort() As Int32
      Get
        Return GartaNiaDB.GetInteger(_Sort)
      End Get
    End Property

  End Class
#End Region

End Class
End Namespace
