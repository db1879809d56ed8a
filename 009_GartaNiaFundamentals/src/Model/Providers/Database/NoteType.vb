' Database implementation of note types, using one stored procedure per operation: save, delete,
' in-use check, name check, load all and load by id. Scalar calls read an integer ReturnValue
' parameter after execution and convert it to the needed type. The load methods open a reader with
' CloseConnection and wrap it in a nested class that resolves column positions by name. Two
' FillProperties overloads, one per wrapper type, copy rows into Model.NoteType. Delete calls
' InUse first, which opens a separate connection for the check before the delete runs.
Imports SqlClient = Microsoft.Data.SqlClient
Imports GartaNia.Fundamentals.Exceptions
Imports GartaNia.Fundamentals.Enums

Namespace Model.Providers.Database
  Public Class NoteType
    Inherits Providers.NoteType

    Public Sub New(ByVal provider As Database.Provider)
      MyBase.New(provider)
    End Sub

    Private ReadOnly Property DatabaseProvider() As Database.Provider
      Get
        Return Provider
      End Get
    End Property

    Public Overrides Function Save(ByVal noteType As Model.NoteType) As Integer
      Dim conn As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim cmd As New SqlClient.SqlCommand("NoteType_Save", conn)
      ' The starting 0 is never returned after a failure. The Try has no Catch, so exceptions
      ' propagate once Finally has closed the connection.
      Dim noteTypeId As Integer = 0

      Try
        With noteType
          cmd.Parameters.Add("@NoteTypeId", SqlDbType.Int).Value = .NoteTypeId
          cmd.Parameters.Add("@Name", SqlDbType.NVarChar, 255).Value = .Name
          cmd.Parameters.Add("@IconId", SqlDbType.Int).Value = .IconId
          ' PublicAccess is sent as its integer value. The load wrappers read it back as an
          ' Integer before assigning it to the model.
          cmd.Parameters.Add("@PublicAccess", SqlDbType.Int).Value = CInt(.PublicAccess)
          cmd.Parameters.Add("@DefaultSubject", SqlDbType.NVarChar, 500).Value = .DefaultSubject
          cmd.Parameters.Add("@Modifications", SqlDbType.Int).Value = .Modifications
          cmd.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
        End With
        cmd.CommandType = CommandType.StoredProcedure
        conn.Open()

        cmd.ExecuteNonQuery()
        noteTypeId = CType(cmd.Parameters("@ReturnId").Value, Integer)
      Finally
        conn.Close()
      End Try

      Return noteTypeId
    End Function


    ''' <summary>
    ''' When InUse reports true, Delete throws ObjectIsUsed and never opens its own connection. The
    ''' check and the delete run as separate calls on separate connections.
    ''' </summary>
    Public Overrides Sub Delete(ByVal noteTypeId As Integer)
      Dim conn As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim cmd As New SqlClient.SqlCommand("NoteType_Delete", conn)

      If (InUse(noteTypeId)) Then
        Throw New ObjectIsUsed
      Else
        cmd.Parameters.Add("@NoteTypeId", SqlDbType.Int).Value = noteTypeId
        cmd.CommandType = CommandType.StoredProcedure
        Try
          conn.Open()

          cmd.ExecuteNonQuery()
        Finally
          conn.Close()
        End Try
      End If
    End Sub

    ''' <summary>
    ''' The procedure's integer return value becomes Boolean: zero gives False and any other value
    ''' gives True, so a return of 3 means in use.
    ''' </summary>
    Public Overrides Function InUse(ByVal noteTypeId As Integer) As Boolean
      Dim conn As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim cmd As New SqlClient.SqlCommand("NoteType_InUse", conn)


      Try
        cmd.Parameters.Add("@NoteTypeId", SqlDbType.Int).Value = noteTypeId
        cmd.Parameters.Add("@ReturnResult", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
        cmd.CommandType = CommandType.StoredProcedure
        conn.Open()

        cmd.ExecuteNonQuery()
      Finally
        conn.Close()
      End Try

      Return CType(cmd.Parameters("@ReturnResult").Value, Boolean)
    End Function

    ''' <summary>
    ''' Uses the same integer-to-Boolean conversion as InUse. The name is sent as NVarChar(255), the
    ''' same size Save uses.
    ''' </summary>
    Public Overrides Function CheckName(ByVal noteTypeId As Integer, ByVal name As String) As Boolean
      Dim conn As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim cmd As New SqlClient.SqlCommand("NoteType_CheckName", conn)

      Try
        cmd.Parameters.Add("@NoteTypeId", SqlDbType.Int).Value = noteTypeId
        cmd.Parameters.Add("@Name", SqlDbType.NVarChar, 255).Value = name
        cmd.Parameters.Add("@ReturnResult", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
        cmd.CommandType = CommandType.StoredProcedure
        conn.Open()

        cmd.ExecuteNonQuery()
      Finally
        conn.Close()
      End Try


      Return CType(cmd.Parameters("@ReturnResult").Value, Boolean)
    End Function

    Public Overrides Function LoadAll() As GartaNiaObjectList(Of Model.NoteType)
      Dim objectDataList As New GartaNiaObjectList(Of Model.NoteType)

      ' dr stays Nothing if opening the reader or building the wrapper throws, so Finally checks
      ' it before closing.
      Dim dr As NoteTypeLoadAll

      Try
        dr = New NoteTypeLoadAll(NoteTypeLoadAll_DR)

        While (dr.Read())
          Dim objectData As New Model.NoteType(DatabaseProvider)
          FillProperties(objectData, dr)
          objectDataList.Add(objectData)
        End While
      Finally
        If (dr IsNot Nothing) Then
          dr.Close()
        End If
      End Try

      Return objectDataList
    End Function

    ''' <summary>
    ''' The two wrapper classes are separate types with the same properties, so each needs its own
    ''' FillProperties overload. A column change must be made in both.
    ''' </summary>
    Private Sub FillProperties(ByVal ObjectData As Model.NoteType, ByVal dr As NoteTypeLoadAll)
      ObjectData.NoteTypeId = dr.NoteTypeId
      ObjectData.Name = dr.Name
      ObjectData.IconId = dr.IconId
      ObjectData.PublicAccess = dr.PublicAccess
      ObjectData.DefaultSubject = dr.DefaultSubject
      ObjectData.Modifications = dr.Modifications
    End Sub

    ''' <summary>
    ''' Closing the returned reader also closes conn, because of CloseConnection.
    ''' </summary>
    Private Function NoteTypeLoadAll_DR() As SqlClient.SqlDataReader
      Dim conn As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim cmd As New SqlClient.SqlCommand("NoteType_LoadAll", conn)

      cmd.CommandType = CommandType.StoredProcedure
      conn.Open()

      Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
    End Function


    ''' <summary>
    ''' Reads at most one row, and any further rows are ignored. When no row matches, ObjectData is
    ''' never assigned and Nothing is returned.
    ''' </summary>
    Public Overrides Function LoadById(ByVal noteTypeId As Integer) As Model.NoteType
      Dim ObjectData As Model.NoteType

      Dim dr As NoteTypeLoadById

      Try
        dr = New NoteTypeLoadById(NoteTypeLoadById_DR(noteTypeId))

        If (dr.Read()) Then
          ObjectData = New Model.NoteType(DatabaseProvider)
          FillProperties(ObjectData, dr)
        End If
      Finally
        If (dr IsNot Nothing) Then
          dr.Close()
        End If
      End Try

      Return ObjectData
    End Function

    Private Sub FillProperties(ByVal ObjectData As Model.NoteType, ByVal dr As NoteTypeLoadById)
      ObjectData.NoteTypeId = dr.NoteTypeId
      ObjectData.Name = dr.Name
      ObjectData.IconId = dr.IconId
      ObjectData.PublicAccess = dr.PublicAccess
      ObjectData.DefaultSubject = dr.DefaultSubject
      ObjectData.Modifications = dr.Modifications
    End Sub

    Private Function NoteTypeLoadById_DR(ByVal noteTypeId As Integer) As SqlClient.SqlDataReader
      Dim conn As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
      Dim cmd As New SqlClient.SqlCommand("NoteType_LoadById", conn)

      cmd.Parameters.Add("@NoteTypeId", SqlDbType.Int).Value = noteTypeId

      cmd.CommandType = CommandType.StoredProcedure
      conn.Open()

      Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
    End Function

#Region "LoadAll Wrapper"

    ''' <summary>
    ''' Maps the NoteType_LoadAll result columns to typed properties for the current row.
    ''' </summary>
    Private Class NoteTypeLoadAll
      Inherits Provider.StoredProcedureWrapperBase

      Private _NoteTypeId As Integer
      Private _Name As Integer
      Private _IconId As Integer
      Private _PublicAccess As Integer
      Private _DefaultSubject As Integer
      Private _Modifications As Integer

      Public Sub New(ByVal dataReader As SqlClient.SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' Positions are looked up by column name, so the procedure may return its columns in any
      ''' order. A renamed or missing column makes SqlDataReader.GetOrdinal throw.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        _NoteTypeId = SQLDataReader.GetOrdinal("NoteTypeId")
        _Name = SQLDataReader.GetOrdinal("Name")
        _IconId = SQLDataReader.GetOrdinal("IconId")
        _PublicAccess = SQLDataReader.GetOrdinal("PublicAccess")
        _DefaultSubject = SQLDataReader.GetOrdinal("DefaultSubject")
        _Modifications = SQLDataReader.GetOrdinal("Modifications")
      End Sub

      Public ReadOnly Property NoteTypeId As Integer
        Get
          Return GetInteger(_NoteTypeId)
        End Get
      End Property


      Public ReadOnly Property Name As String
        Get
          Return GetString(_Name)
        End Get
      End Property

      Public ReadOnly Property IconId As Integer
        Get
          Return GetInteger(_IconId)
        End Get
      End Property

      Public ReadOnly Property PublicAccess As Integer
        Get
          Return GetInteger(_PublicAccess)
        End Get
      End Property

      Public ReadOnly Property DefaultSubject As String
        Get
          Return GetString(_DefaultSubject)
        End Get
      End Property

      Public ReadOnly Property Modifications As Integer
        Get
          Return GetInteger(_Modifications)
        End Get
      End Property
    End Class

    ''' <summary>
    ''' Has the same columns as NoteTypeLoadAll but wraps the NoteType_LoadById result. Changes must
    ''' be mirrored in both wrappers and both FillProperties overloads.
    ''' </summary>
    Private Class NoteTypeLoadById
      Inherits Provider.StoredProcedureWrapperBase

      Private _NoteTypeId As Integer
      Private _Name As Integer
      Private _IconId As Integer
      Private _PublicAccess As Integer
      Private _DefaultSubject As Integer
      Private _Modifications As Integer

      Public Sub New(ByVal dataReader As SqlClient.SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      Protected Overrides Sub GetOrdinal()
        _NoteTypeId = SQLDataReader.GetOrdinal("NoteTypeId")
        _Name = SQLDataReader.GetOrdinal("Name")
        _IconId = SQLDataReader.GetOrdinal("IconId")
        _PublicAccess = SQLDataReader.GetOrdinal("PublicAccess")
        _DefaultSubject = SQLDataReader.GetOrdinal("DefaultSubject")
        _Modifications = SQLDataReader.GetOrdinal("Modifications")
      End Sub

      Public ReadOnly Property NoteTypeId As Integer
        Get
          Return GetInteger(_NoteTypeId)
        End Get
      End Property


      Public ReadOnly Property Name As String
        Get
          Return GetString(_Name)
        End Get
      End Property

      Public ReadOnly Property IconId As Integer
        Get
          Return GetInteger(_IconId)
        End Get
      End Property

      Public ReadOnly Property PublicAccess As Integer
        Get
          Return GetInteger(_PublicAccess)
        End Get
      End Property

      Public ReadOnly Property DefaultSubject As String
        Get
          Return GetString(_DefaultSubject)
        End Get
      End Property

      Public ReadOnly Property Modifications As Integer
        Get
          Return GetInteger(_Modifications)
        End Get
      End Property
    End Class

#End Region

  End Class
End Namespace
