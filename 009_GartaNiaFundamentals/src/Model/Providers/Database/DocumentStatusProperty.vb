' Database-backed provider for document status properties that runs stored procedures through
' SqlClient and maps rows into Model.DocumentStatusProperty objects. LoadAll and LoadById each get
' a reader from a *_DR helper opened with CommandBehavior.CloseConnection. They wrap it in a
' private class that resolves column ordinals and copy each row with the matching FillProperties
' overload. Save runs a procedure and writes the returned id back into the passed object. Each
' call uses its own connection built from the shared provider's connection string.
Imports Microsoft.Data
Imports GartaNia.Fundamentals.Model

Namespace Model.Providers.Database
  ''' <summary>
  ''' Overrides the abstract Providers.DocumentStatusProperty members against the database provider
  ''' passed to the constructor.
  ''' </summary>
  Public Class DocumentStatusProperty
    Inherits Providers.DocumentStatusProperty

#Region "Constructors"

    ''' <summary>
    ''' Initialize Document Status Property data provider object.
    ''' </summary>
    Public Sub New(ByVal provider As Provider)
      MyBase.New(provider)
    End Sub

#End Region

#Region "Private members"
    Private ReadOnly Property DatabaseProvider As Provider
      Get
        ' DirectCast throws InvalidCastException unless the base class was given a database
        ' Provider.
        Return DirectCast(Provider, Provider)
      End Get
    End Property

    ''' <summary>
    ''' The two overloads copy the same three fields; the compiler picks one by the wrapper type
    ''' passed in, and both require a prior successful Read.
    ''' </summary>
    Private Sub FillProperties(ByVal ObjectData As Model.DocumentStatusProperty, ByVal dr As DocumentStatusProperty.DocumentStatusPropertyLoadAll)
      ObjectData.DocumentStatusPropertyId = dr.DocumentStatusPropertyId
      ObjectData.DocumentStatusPropertyName = dr.DocumentStatusPropertyName
      ObjectData.IsUniqueProperty = dr.IsUniqueProperty
    End Sub

    Private Sub FillProperties(ByVal ObjectData As Model.DocumentStatusProperty, ByVal dr As DocumentStatusProperty.DocumentStatusPropertyLoadById)
      ObjectData.DocumentStatusPropertyId = dr.DocumentStatusPropertyId
      ObjectData.DocumentStatusPropertyName = dr.DocumentStatusPropertyName
      ObjectData.IsUniqueProperty = dr.IsUniqueProperty
    End Sub

#End Region
#Region "Public Members"
    ''' <summary>
    ''' Returns an empty list if the procedure yields no rows; the Finally closes the wrapper, the
    ''' only release point for the reader and its connection.
    ''' </summary>
    Public Overrides Function LoadAll() As GartaNiaObjectList(Of Model.DocumentStatusProperty)
      Dim returnObject As New GartaNiaObjectList(Of Model.DocumentStatusProperty)
      Dim dr As DocumentStatusProperty.DocumentStatusPropertyLoadAll
      Try
        dr = New DocumentStatusProperty.DocumentStatusPropertyLoadAll(DocumentStatusPropertyLoadAll_DR)
        While dr.Read
          Dim objectItem As New Model.DocumentStatusProperty(DatabaseProvider)
          FillProperties(objectItem, dr)
          returnObject.Add(objectItem)
        End While
      Finally
        ' If the _DR helper threw, dr is still Nothing and Close is skipped.
        If Not dr Is Nothing Then dr.Close()
      End Try
      Return returnObject
    End Function

    Public Overrides Function LoadById(ByVal documentStatusPropertyId As Integer) As Model.DocumentStatusProperty
      ' Remains Nothing when no row matches the id, and that Nothing is what the caller gets back.
      Dim returnObject As Model.DocumentStatusProperty
      Dim dr As DocumentStatusProperty.DocumentStatusPropertyLoadById
      Try
        dr = New DocumentStatusProperty.DocumentStatusPropertyLoadById(DocumentStatusPropertyLoadById_DR(documentStatusPropertyId))
        If dr.Read Then
          returnObject = New Model.DocumentStatusProperty(DatabaseProvider)
          FillProperties(returnObject, dr)
        End If
      Finally
        If Not dr Is Nothing Then dr.Close()
      End Try
      Return returnObject
    End Function

    ''' <summary>
    ''' Sends only id and name, so IsUniqueProperty is not passed to DocumentStatusProperty_Save;
    ''' the procedure's return code then overwrites the object's id.
    ''' </summary>
    Public Overrides Sub Save(ByVal documentStatusProperty As Model.DocumentStatusProperty)
      Dim connection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim command As New SqlClient.SqlCommand("DocumentStatusProperty_Save", connection)
      Try
        With documentStatusProperty
          command.Parameters.Add("@DocumentStatusPropertyId", SqlDbType.Int).Value = .DocumentStatusPropertyId
          command.Parameters.Add("@DocumentStatusPropertyName", SqlDbType.NVarChar, 100).Value = .DocumentStatusPropertyName
          command.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
        End With
        command.CommandType = CommandType.StoredProcedure
        connection.Open()
        command.ExecuteNonQuery()
        ' Done inside the Try, before the Finally closes the connection; if execution fails the
        ' object's id is left unchanged.
        documentStatusProperty.DocumentStatusPropertyId = CInt(command.Parameters("@ReturnId").Value)
      Finally
        connection.Close()
      End Try

    End Sub

    ''' <summary>
    ''' The caller owns the returned reader, and closing it closes the connection because of
    ''' CloseConnection.
    ''' </summary>
    Private Function DocumentStatusPropertyLoadById_DR(ByVal documentStatusPropertyId As Integer) As SqlClient.SqlDataReader
      Dim connection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim command As New SqlClient.SqlCommand("DocumentStatusProperty_LoadById", connection)
      command.Parameters.Add("@DocumentStatusPropertyId", SqlDbType.Int).Value = documentStatusPropertyId
      command.CommandType = CommandType.StoredProcedure
      connection.Open()
      Try
        Return command.ExecuteReader(CommandBehavior.CloseConnection)
      Catch
        connection.Close()
        Throw
      End Try
    End Function


    Private Function DocumentStatusPropertyLoadAll_DR() As SqlClient.SqlDataReader
      Dim connection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim command As New SqlClient.SqlCommand("DocumentStatusProperty_LoadAll", connection)
      command.CommandType = CommandType.StoredProcedure
      connection.Open()
      Try
        Return command.ExecuteReader(CommandBehavior.CloseConnection)
      Catch
        connection.Close()
        Throw
      End Try
    End Function


    ''' <summary>
    ''' Wrapper used by LoadById; the procedure must return DocumentStatusPropertyId,
    ''' DocumentStatusPropertyName and IsUniqueProperty, since SqlDataReader.GetOrdinal throws for a
    ''' missing name.
    ''' </summary>
    Private Class DocumentStatusPropertyLoadById
      Inherits Provider.StoredProcedureWrapperBase

      Public Sub New(ByVal dataReader As SqlClient.SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      Protected Overrides Sub GetOrdinal()
        _DocumentStatusPropertyId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentStatusPropertyId")
        _DocumentStatusPropertyName = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentStatusPropertyName")
        _IsUniqueProperty = GartaNiaDB.SQLDataReader.GetOrdinal("IsUniqueProperty")
      End Sub
      ''' <summary>
      ''' These fields store column positions, so the name ordinal is an Integer even though its
      ''' property returns a String.
      ''' </summary>
      Dim _DocumentStatusPropertyId As Integer
      Dim _DocumentStatusPropertyName As Integer
      Dim _IsUniqueProperty As Integer

      Public ReadOnly Property DocumentStatusPropertyId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_DocumentStatusPropertyId)
        End Get
      End Property

      Public ReadOnly Property DocumentStatusPropertyName() As String
        Get
          Return GartaNiaDB.GetString(_DocumentStatusPropertyName)
        End Get
      End Property

      Public ReadOnly Property IsUniqueProperty() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_IsUniqueProperty)
        End Get
      End Property
    End Class

    ''' <summary>
    ''' Same columns and reads as the LoadById wrapper, used by LoadAll.
    ''' </summary>
    Private Class DocumentStatusPropertyLoadAll
      Inherits Provider.StoredProcedureWrapperBase

      Public Sub New(ByVal dataReader As SqlClient.SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      Protected Overrides Sub GetOrdinal()
        _DocumentStatusPropertyId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentStatusPropertyId")
        _DocumentStatusPropertyName = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentStatusPropertyName")
        _IsUniqueProperty = GartaNiaDB.SQLDataReader.GetOrdinal("IsUniqueProperty")
      End Sub
      Dim _DocumentStatusPropertyId As Integer
      Dim _DocumentStatusPropertyName As Integer
      Dim _IsUniqueProperty As Integer

      Public ReadOnly Property DocumentStatusPropertyId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_DocumentStatusPropertyId)
        End Get
      End Property

      Public ReadOnly Property DocumentStatusPropertyName() As String
        Get
          Return GartaNiaDB.GetString(_DocumentStatusPropertyName)
        End Get
      End Property

      Public ReadOnly Property IsUniqueProperty() As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_IsUniqueProperty)
        End Get
      End Property
    End Class
#End Region
  End Class
End Namespace
