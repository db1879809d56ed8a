' Stores and loads custom send-to entries through the CustomSendTo_* stored procedures. Save and
' Delete run a non-query, return the procedure's RETURN value and wrap any error in a plain
' Exception. The two loads each have their own reader wrapper and FillProperties overload, and the
' wrapper type passed in picks the overload. LoadAll also reads UserNames and UserGroups.
' LoadByTypeId filters by item type, sends the provider's UserId and leaves those two fields
' unset.
Imports GartaNia.Fundamentals.Model
Imports Microsoft.Data.SqlClient

Namespace Model.Providers.Database
  Public Class CustomSendTo
    Inherits Model.Providers.CustomSendTo

#Region "Constructors"
    Public Sub New(provider As Provider)
      MyBase.New(provider)
    End Sub
#End Region

    Private ReadOnly Property DatabaseProvider As Provider
      Get
        Return CType(Provider, Provider)
      End Get
    End Property

#Region "Save"
    ''' <summary>
    ''' Returns the procedure's RETURN value; unlike CustomImage.Save, it does not write the id back
    ''' onto customSendTo.
    ''' </summary>
    Public Overrides Function Save(customSendTo As Model.CustomSendTo) As Integer
      Dim connection As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
      Dim command As SqlCommand = New SqlCommand("CustomSendTo_Save", connection)
      Try
        With command.Parameters
          .Add("@Id", SqlDbType.Int).Value = customSendTo.CustomSendToId
          .Add("@Type", SqlDbType.Int).Value = customSendTo.Type
          ' Name and Target are given explicit sizes of 100 and 255, so the values sent are
          ' limited to those lengths.
          .Add("@Name", SqlDbType.NVarChar, 100).Value = customSendTo.Name
          .Add("@SaveAsName", SqlDbType.NVarChar).Value = customSendTo.SaveAsName
          .Add("@Target", SqlDbType.NVarChar, 255).Value = customSendTo.Target
          .Add("@TargetLock", SqlDbType.Bit).Value = customSendTo.TargetLock
          ' The parameter is spelled @ShotcutAction; that spelling must match the procedure's
          ' parameter, and the column read back in both wrappers uses it too.
          .Add("@ShotcutAction", SqlDbType.Int).Value = customSendTo.ShortcutAction
          .Add("@Position", SqlDbType.Int).Value = customSendTo.Position

          'dit mag beslist niet vergeten worden
          .Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
        End With

        command.CommandType = CommandType.StoredProcedure


        connection.Open()
        command.ExecuteNonQuery()

        ' Returning inside Try still runs Finally, so the connection is closed after the value has
        ' been read.
        Return CType(command.Parameters("@ReturnId").Value, Integer)
      Catch ex As Exception
        Throw New Exception(ex.Message, ex)
      Finally
        ' Close also runs when Open itself failed; closing an unopened SqlConnection does nothing.
        If connection IsNot Nothing Then connection.Close()
      End Try
    End Function
#End Region

#Region "Delete"
    ''' <summary>
    ''' Returns the RETURN value of CustomSendTo_Delete, with the same error wrapping and connection
    ''' handling as Save.
    ''' </summary>
    Public Overrides Function Delete(id As Integer) As Integer
      Dim connection As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
      Dim command As SqlCommand = New SqlCommand("CustomSendTo_Delete", connection)
      Try
        With command.Parameters
          .Add("@Id", SqlDbType.Int).Value = id

          'dit mag beslist niet vergeten worden
          .Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
        End With

        command.CommandType = CommandType.StoredProcedure


        connection.Open()
        command.ExecuteNonQuery()

        Return CType(command.Parameters("@ReturnId").Value, Integer)
      Catch ex As Exception
        Throw New Exception(ex.Message, ex)
      Finally
        If connection IsNot Nothing Then connection.Close()
      End Try
    End Function
#End Region

#Region "LoadAll"
    ''' <summary>
    ''' Builds one CustomSendTo per row, in the order the procedure returns them; an empty result
    ''' gives an empty list, not Nothing.
    ''' </summary>
    Public Overrides Function LoadAll() As GartaNiaObjectList(Of Model.CustomSendTo)
      Dim collection As New GartaNiaObjectList(Of Model.CustomSendTo)
      Dim dr As CustomSendToLoadAll = Nothing
      Try
        dr = New CustomSendToLoadAll(CustomSendToLoadAll_DR())
        While dr.Read = True
          Dim objectData As Model.CustomSendTo = New Model.CustomSendTo(DatabaseProvider)
          FillProperties(objectData, dr)

          collection.Add(objectData)
        End While
      Finally
        If dr IsNot Nothing Then
          dr.Close()
        End If
      End Try

      Return collection
    End Function

    ''' <summary>
    ''' Reader wrapper for CustomSendTo_LoadAll. It expects UserNames and UserGroups in addition to
    ''' the columns LoadByTypeId reads, and GetOrdinal throws if any of them is missing.
    ''' </summary>
    Private Class CustomSendToLoadAll
      Inherits Provider.StoredProcedureWrapperBase

      Public Sub New(ByVal dataReader As SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      Protected Overrides Sub GetOrdinal()
        _Id = GartaNiaDB.SQLDataReader.GetOrdinal("Id")
        _Type = GartaNiaDB.SQLDataReader.GetOrdinal("Type")
        _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
        _SaveAsName = GartaNiaDB.SQLDataReader.GetOrdinal("SaveAsName")
        _Target = GartaNiaDB.SQLDataReader.GetOrdinal("Target")
        _TargetLock = GartaNiaDB.SQLDataReader.GetOrdinal("TargetLock")
        ' Reads the column under its stored spelling ShotcutAction and exposes it as
        ' ShortcutAction.
        _ShortcutAction = GartaNiaDB.SQLDataReader.GetOrdinal("ShotcutAction")
        _Position = GartaNiaDB.SQLDataReader.GetOrdinal("Position")
        _UserNames = GartaNiaDB.SQLDataReader.GetOrdinal("UserNames")
        _UserGroups = GartaNiaDB.SQLDataReader.GetOrdinal("UserGroups")
      End Sub

      Private _Id As Integer
      Public ReadOnly Property Id() As Integer
        Get
          Return GartaNiaDB.GetInteger(_Id)
        End Get
      End Property

      Private _Type As Integer
      Public ReadOnly Property Type() As Integer
        Get
          Return GartaNiaDB.GetInteger(_Type)
        End Get
      End Property

      Private _Name As Integer
      Public ReadOnly Property Name() As String
        Get
          Return GartaNiaDB.GetString(_Name)
        End Get
      End Property

      Private _SaveAsName As Integer
      Public ReadOnly Property SaveAsName() As String
        Get
          Return GartaNiaDB.GetString(_SaveAsName)
        End Get
      End Property

      Private _Target As Integer
      Public ReadOnly Property Target() As String
        Get
          Return GartaNiaDB.GetString(_Target)
        End Get
      End Property

      Private _TargetLock As Integer
      Public ReadOnly Property TargetLock As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_TargetLock)
        End Get
      End Property

      Private _ShortcutAction As Integer
      Public ReadOnly Property ShortcutAction() As Integer
        Get
          Return GartaNiaDB.GetInteger(_ShortcutAction)
        End Get
      End Property

      Private _Position As Integer
      Public ReadOnly Property Position() As Integer
        Get
          Return GartaNiaDB.GetInteger(_Position)
        End Get
      End Property

      Private _UserNames As Integer
      Public ReadOnly Property UserNames() As String
        Get
          Return GartaNiaDB.GetString(_UserNames)
        End Get
      End Property

      Private _UserGroups As Integer
      Public ReadOnly Property UserGroups() As String
        Get
          Return GartaNiaDB.GetString(_UserGroups)
        End Get
      End Property
    End Class

    ''' <summary>
    ''' CloseConnection ties the connection's lifetime to the reader, which LoadAll closes in
    ''' Finally.
    ''' </summary>
    Private Function CustomSendToLoadAll_DR() As SqlDataReader
      Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim command As New SqlCommand("CustomSendTo_LoadAll", connection)
      command.CommandType = CommandType.StoredProcedure

      connection.Open()
      Return command.ExecuteReader(CommandBehavior.CloseConnection)
    End Function

    Private Sub FillProperties(ByVal objectData As Model.CustomSendTo, ByVal dr As CustomSendToLoadAll)
      objectData.CustomSendToId = dr.Id
      ' CType from Integer to the ItemType enum does not check the value, so a type number with no
      ' enum member comes through as that number.
      objectData.Type = CType(dr.Type, Model.CustomSendTo.ItemType)
      objectData.Name = dr.Name
      objectData.SaveAsName = dr.SaveAsName
      objectData.Target = dr.Target
      objectData.TargetLock = dr.TargetLock
      objectData.ShortcutAction = dr.ShortcutAction
      objectData.Position = dr.Position
      objectData.UserNames = dr.UserNames
      objectData.UserGroups = dr.UserGroups
    End Sub

#End Region

#Region "LoadByTypeId"
    ''' <summary>
    ''' The enum is sent to the procedure as its Integer value.
    ''' </summary>
    Public Overrides Function LoadByTypeId(typeId As Model.CustomSendTo.ItemType) As GartaNiaObjectList(Of Model.CustomSendTo)
      Dim collection As New GartaNiaObjectList(Of Model.CustomSendTo)
      Dim dr As CustomSendToLoadByTypeId = Nothing
      Try
        dr = New CustomSendToLoadByTypeId(CustomSendToLoadByTypeId_DR(CType(typeId, Integer)))
        While dr.Read = True
          Dim objectData As Model.CustomSendTo = New Model.CustomSendTo(DatabaseProvider)
          FillProperties(objectData, dr)

          collection.Add(objectData)
        End While
      Finally
        If dr IsNot Nothing Then
          dr.Close()
        End If
      End Try

      Return collection
    End Function

    ''' <summary>
    ''' Has the same columns as CustomSendToLoadAll minus UserNames and UserGroups, so it works with
    ''' a procedure that does not return them.
    ''' </summary>
    Private Class CustomSendToLoadByTypeId
      Inherits Provider.StoredProcedureWrapperBase

      Public Sub New(ByVal dataReader As SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      Protected Overrides Sub GetOrdinal()
        _Id = GartaNiaDB.SQLDataReader.GetOrdinal("Id")
        _Type = GartaNiaDB.SQLDataReader.GetOrdinal("Type")
        _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
        _SaveAsName = GartaNiaDB.SQLDataReader.GetOrdinal("SaveAsName")
        _Target = GartaNiaDB.SQLDataReader.GetOrdinal("Target")
        _TargetLock = GartaNiaDB.SQLDataReader.GetOrdinal("TargetLock")
        _ShortcutAction = GartaNiaDB.SQLDataReader.GetOrdinal("ShotcutAction")
        _Position = GartaNiaDB.SQLDataReader.GetOrdinal("Position")
      End Sub

      Private _Id As Integer
      Public ReadOnly Property Id() As Integer
        Get
          Return GartaNiaDB.GetInteger(_Id)
        End Get
      End Property

      Private _Type As Integer
      Public ReadOnly Property Type() As Integer
        Get
          Return GartaNiaDB.GetInteger(_Type)
        End Get
      End Property

      Private _Name As Integer
      Public ReadOnly Property Name() As String
        Get
          Return GartaNiaDB.GetString(_Name)
        End Get
      End Property

      Private _SaveAsName As Integer
      Public ReadOnly Property SaveAsName() As String
        Get
          Return GartaNiaDB.GetString(_SaveAsName)
        End Get
      End Property

      Private _Target As Integer
      Public ReadOnly Property Target() As String
        Get
          Return GartaNiaDB.GetString(_Target)
        End Get
      End Property

      Private _TargetLock As Integer
      Public ReadOnly Property TargetLock As Boolean
        Get
          Return GartaNiaDB.GetBoolean(_TargetLock)
        End Get
      End Property

      Private _ShortcutAction As Integer
      Public ReadOnly Property ShortcutAction() As Integer
        Get
          Return GartaNiaDB.GetInteger(_ShortcutAction)
        End Get
      End Property

      Private _Position As Integer
      Public ReadOnly Property Position() As Integer
        Get
          Return GartaNiaDB.GetInteger(_Position)
        End Get
      End Property

    End Class

    Private Function CustomSendToLoadByTypeId_DR(ByVal typeId As Integer) As SqlDataReader
      Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim command As New SqlCommand("CustomSendTo_LoadByType", connection)
      command.Parameters.Add("@TypeId", SqlDbType.Int).Value = typeId
      ' The provider's UserId is sent along with the type, so the procedure can narrow the result
      ' to that user.
      command.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
      command.CommandType = CommandType.StoredProcedure

      connection.Open()
      Return command.ExecuteReader(CommandBehavior.CloseConnection)
    End Function

    ''' <summary>
    ''' Leaves UserNames and UserGroups untouched, so entries from LoadByTypeId keep whatever those
    ''' properties hold on a newly constructed CustomSendTo.
    ''' </summary>
    Private Sub FillProperties(ByVal objectData As Model.CustomSendTo, ByVal dr As CustomSendToLoadByTypeId)
      objectData.CustomSendToId = dr.Id
      objectData.Type = CType(dr.Type, Model.CustomSendTo.ItemType)
      objectData.Name = dr.Name
      objectData.SaveAsName = dr.SaveAsName
      objectData.Target = dr.Target
      objectData.TargetLock = dr.TargetLock
      objectData.ShortcutAction = dr.ShortcutAction
      objectData.Position = dr.Position
    End Sub

#End Region

#Region "LoadAllByCurrentUser"
    Public Overrides Function LoadAllByCurrentUserId() As GartaNiaDictionary(Of Model.CustomSendTo.ItemType, GartaNiaObjectList(Of Model.CustomSendTo))
      Throw New NotImplementedException("LoadAllByCurrentUserId  is not implemented in Model.Providers.Database.CustomSendTo")
    End Function

#End Region
  End Class
End Namespace
