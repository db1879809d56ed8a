' Stores and loads configuration objects, each kept as one XML value per configuration type,
' through schema-prefixed stored procedures. LoadByType asks the model factory for a typed object,
' then fills its Xml and unpacks it if a row exists. LoadAll calls LoadByType once for each enum
' value it does not skip. LoadAllWithoutCashe instead reads every stored row in one query and sets
' only the raw Xml. Readers own their connections, and the callers close them.
Imports Microsoft.Data.SqlClient
Imports GartaNia.Fundamentals.GartaNiaDB

Namespace Model.Providers.Database
Public Class Configuration
  Inherits Model.Providers.Configuration.Configuration

  Private ReadOnly Property DatabaseProvider() As Model.Providers.Database.Provider
    Get
      Return CType(Provider, Model.Providers.Database.Provider)
    End Get
  End Property

  ''' <summary>
  ''' Obsolete configuration enumerations
  ''' </summary>
  Private ObsoleteConfigurationEnum As GartaNiaObjectList(Of Model.Configuration.ConfigurationEnum)

  ''' <summary>
  ''' The type and raw XML go to the save procedure, and the procedure's RETURN value becomes the
  ''' result. The parameter is read after the connection is disposed, which works because the value
  ''' lives on the command's parameter collection.
  ''' </summary>
  Public Overrides Function Save(ByVal configuration As Model.Configuration.Configuration) As Integer
    Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
    ' SchemaName is prepended directly to the procedure name, so it must carry any separator the
    ' name needs.
    Dim cmd As New SqlCommand(DatabaseProvider.SchemaName & "Configuration_Save", cn)
    With configuration
      cmd.Parameters.Add("@Type", SqlDbType.Int).Value = .Type
      cmd.Parameters.Add("@Xml", SqlDbType.Xml).Value = .Xml
      cmd.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
    End With
    cmd.CommandType = CommandType.StoredProcedure
    Try
      cn.Open()
      cmd.ExecuteNonQuery()
    Finally
      cn.Close()
      cn.Dispose()
    End Try
    Return CInt(cmd.Parameters("@ReturnId").Value)
  End Function

  Public Overrides Function LoadByType(ByVal type As Model.Configuration.ConfigurationEnum) As Model.Configuration.Configuration
    ' The object is created before the query, so a type with no stored row still returns the
    ' factory's object, without Xml assigned or unpacked.
    Dim config As Model.Configuration.Configuration = Model.Configuration.Configuration.Create(DatabaseProvider, type)
    Dim dr As ConfigurationLoadByType = Nothing
    Try
      dr = New ConfigurationLoadByType(ConfigurationLoadByType_DR(type))
      If dr.Read Then
        With dr
          config.Xml = .Xml
          ' UnPackXml runs only after Xml has been set from the row.
          config.UnPackXml()
        End With
      End If
    Catch ex As Exception
      Throw
    Finally
      If dr IsNot Nothing Then dr.Close()
    End Try
    Return config
  End Function

  ''' <summary>
  ''' Denne loader alle konfigurations objekterne - dog bort fra den nul indstilling.
  ''' </summary>
  Public Overrides Function LoadAll() As GartaNiaObjectList(Of Model.Configuration.Configuration)
    Dim configurations As GartaNiaObjectList(Of Model.Configuration.Configuration) = New GartaNiaObjectList(Of Model.Configuration.Configuration)
    Dim config As Model.Configuration.Configuration
    For Each type As Model.Configuration.ConfigurationEnum In [Enum].GetValues(GetType(Model.Configuration.ConfigurationEnum))
      ' Skips the value 0, the listed obsolete values and Notused. For example, an enum of 0, 1, 2
      ' and Notused, with nothing obsolete, loads types 1 and 2 with one database call each.
      If type <> 0 AndAlso Not ObsoleteConfigurationEnum.Contains(type) AndAlso type <> Model.Configuration.ConfigurationEnum.Notused Then
        config = LoadByType(type)
        configurations.Add(config)
      End If
    Next
    Return configurations
  End Function

  ''' <summary>
  ''' Denne loader alle konfigurations objekterne direkte fra databasen og dermed uden brug af cache
  ''' </summary>
  Public Overrides Function LoadAllWithoutCashe() As GartaNiaObjectList(Of Model.Configuration.Configuration)
    ' Returns one object per stored row, so values that LoadAll skips are included if rows exist
    ' for them. UnPackXml is not called, and only Xml is set.
    Dim configurations As GartaNiaObjectList(Of Model.Configuration.Configuration) = New GartaNiaObjectList(Of Model.Configuration.Configuration)
    Dim config As Model.Configuration.Configuration
    Dim dr As ConfigurationLoadAll = Nothing
    Try
      dr = New ConfigurationLoadAll(ConfigurationLoadAll_DR())
      While dr.Read()
        ' CType from Integer to an enum does not validate, so a stored number with no named member
        ' still converts and is passed to Create.
        Dim type As Model.Configuration.ConfigurationEnum = CType(dr.Type, Model.Configuration.ConfigurationEnum)
        config = Model.Configuration.Configuration.Create(DatabaseProvider, type)
        config.Xml = dr.Xml
        configurations.Add(config)
      End While
    Finally
      If dr IsNot Nothing Then dr.Close()
    End Try
    Return configurations
  End Function

  'Her oprettes datereaderen.
  Private Function ConfigurationLoadAll_DR() As SqlDataReader
    Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
    Dim cmd As New SqlCommand(DatabaseProvider.SchemaName & "Configuration_LoadAll", cn)
    cmd.CommandType = CommandType.StoredProcedure
    ' The connection is opened before the Try. If ExecuteReader throws, the Catch closes the
    ' connection, because no reader exists yet to own it.
    cn.Open()
    Try
      Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
    Catch
      cn.Close()
      Throw
    End Try
  End Function

#Region " ConfigurationLoadAll "

  ' Denne håndterer indlæsning og oprettelse af en Configuration data reader ud fra LoadAll proceduren
  Private Class ConfigurationLoadAll
    Inherits Provider.StoredProcedureWrapperBase

    ''' <summary>
    ''' Column ordinals for Type and Xml, resolved by name from the LoadAll result.
    ''' </summary>
    Private _Type As Integer
    Private _Xml As Integer

    ' Initialisering
    Public Sub New(ByVal dataReader As SqlDataReader)
      MyBase.New(dataReader)
    End Sub

    ''' <summary>
    ''' Both procedures must return columns named Type and Xml, or GetOrdinal throws.
    ''' </summary>
    Protected Overrides Sub GetOrdinal()
      _Type = SQLDataReader.GetOrdinal("Type")
      _Xml = SQLDataReader.GetOrdinal("Xml")
    End Sub

    Public ReadOnly Property Type() As Integer
      Get
        Return GetInteger(_Type)
      End Get
    End Property

    Public ReadOnly Property Xml() As String
      Get
        Return GetString(_Xml)
      End Get
    End Property

  End Class

#End Region

  'Her oprettes datereaderen.
  Private Function ConfigurationLoadByType_DR(ByVal type As Model.Configuration.ConfigurationEnum) As SqlDataReader
    Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
    Dim cmd As New SqlCommand(DatabaseProvider.SchemaName & "Configuration_LoadByType", cn)
    ' The enum is sent as its underlying integer in the Int parameter.
    cmd.Parameters.Add("@Type", SqlDbType.Int).Value = type
    cmd.CommandType = CommandType.StoredProcedure
    cn.Open()
    Try
      ' On success the connection closes with the reader through CloseConnection. On failure the
      ' Catch closes it and rethrows.
      Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
    Catch
      cn.Close()
      Throw
    End Try
  End Function

#Region " ConfigurationLoadByType "

  ' Denne håndterer indlæsning og oprettelse af en Configuration data reader ud fra LoadByType proceduren
  Private Class ConfigurationLoadByType
    Inherits Provider.StoredProcedureWrapperBase

    ''' <summary>
    ''' Same column ordinals as the LoadAll wrapper. Type is mapped here, but LoadByType reads only
    ''' Xml.
    ''' </summary>
    Private _Type As Integer
    Private _Xml As Integer

    ' Initialisering
    Public Sub New(ByVal dataReader As SqlDataReader)
      MyBase.New(dataReader)
    End Sub

    Protected Overrides Sub GetOrdinal()
      _Type = SQLDataReader.GetOrdinal("Type")
      _Xml = SQLDataReader.GetOrdinal("Xml")
    End Sub

    Public ReadOnly Property Type() As Integer
      Get
        Return GetInteger(_Type)
      End Get
    End Property

    Public ReadOnly Property Xml() As String
      Get
        Return GetString(_Xml)
      End Get
    End Property

  End Class

#End Region

End Class

End Namespace
