' Stores and loads subjects through SQL Server stored procedures, one per operation, each run on
' its own SqlConnection built from the provider's connection string. Name checks, usage checks and
' saves return a single value through a ReturnValue parameter, read after the command has run and
' the connection is closed. Loads go through private helpers that open a reader with
' CommandBehavior.CloseConnection, so the connection stays open until that reader is closed. The
' public load methods wrap the reader in SubjectLoad, copy each row onto a new Model.Subject with
' FillProperties, and close the wrapper in a Finally block.
Imports Microsoft.Data.SqlClient

Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model

Namespace Model.Providers.Database
  Public Class Subject
    Inherits Providers.Subject

#Region "  Constructors  "
    Public Sub New(provider As Provider)
      MyBase.New(provider)
    End Sub
#End Region

#Region "  Properties  "
    ''' <summary>
    ''' Casts the base provider to the database provider; it throws InvalidCastException if this
    ''' instance was built with another provider type.
    ''' </summary>
    Private ReadOnly Property DatabaseProvider() As Database.Provider
      Get
        Return CType(MyBase.Provider, Database.Provider)
      End Get
    End Property
#End Region

#Region "  Methods  "
    ''' <summary>
    ''' Passes id and name to Subject_CheckName and converts the procedure's integer return value
    ''' with CBool, so 0 gives False and any other value gives True; what True means is decided by
    ''' the procedure.
    ''' </summary>
    Public Overrides Function CheckName(id As Integer, name As String) As Boolean
      Dim DBConnection As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim DBCommand As New SqlCommand("Subject_CheckName", DBConnection)

      DBCommand.Parameters.Add("@Id", SqlDbType.Int).Value = id
      DBCommand.Parameters.Add("@name", SqlDbType.NVarChar, 255).Value = name
      DBCommand.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
      DBCommand.CommandType = CommandType.StoredProcedure

      DBConnection.Open()
      Try
        DBCommand.ExecuteNonQuery()
      Finally
        DBConnection.Close()
      End Try

      ' The return value is still readable after Close because ExecuteNonQuery has already
      ' completed and filled the parameter.
      Dim returnId As Boolean = CBool(DBCommand.Parameters("@ReturnId").Value)

      DBConnection.Dispose()
      Return returnId
    End Function

    ''' <summary>
    ''' Sends the subject's id, name and description to Subject_Save and returns the procedure's
    ''' integer return value as the resulting id.
    ''' </summary>
    Public Overrides Function Save(subject As Model.Subject) As Integer
      Dim DBConnection As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim DBCommand As New SqlCommand("Subject_Save", DBConnection)

      DBCommand.Parameters.Add("@SubjectId", SqlDbType.Int).Value = subject.SubjectId
      DBCommand.Parameters.Add("@Subject", SqlDbType.NVarChar, 255).Value = subject.Subject
      DBCommand.Parameters.Add("@Description", SqlDbType.NVarChar, 255).Value = subject.Description
      DBCommand.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
      DBCommand.CommandType = CommandType.StoredProcedure

      DBConnection.Open()
      Try
        DBCommand.ExecuteNonQuery()
      Finally
        DBConnection.Close()
      End Try

      Dim returnId As Integer = CInt(DBCommand.Parameters("@ReturnId").Value)

      Return returnId
    End Function

    ''' <summary>
    ''' Passes the current provider user id and the loadOnlyAllowed flag, and returns one Subject
    ''' per row, or an empty list if there are no rows.
    ''' </summary>
    Public Overrides Function LoadAll(loadOnlyAllowed As Boolean) As GartaNiaObjectList(Of Model.Subject)
      Dim objectList As New GartaNiaObjectList(Of Model.Subject)
      Dim dr As SubjectLoad

      Try
        Dim reader As SqlDataReader = SubjectLoadAll_DR(loadOnlyAllowed)
        ' If wrapping the reader fails, dr is still Nothing and the outer Finally would close
        ' nothing, so the raw reader is closed here; with CloseConnection, that also releases its
        ' connection.
        Try
          dr = New SubjectLoad(reader)
        Catch
          reader.Close()
          Throw
        End Try
        While dr.Read()
          Dim newSubject As New Model.Subject(DatabaseProvider)
          FillProperties(newSubject, dr)
          objectList.Add(newSubject)
        End While
      Finally
        ' dr is Nothing when the reader helper or the wrapper constructor threw before assignment.
        If dr IsNot Nothing Then
          dr.Close()
        End If
      End Try

      Return objectList
    End Function

    ''' <summary>
    ''' Opens the connection and hands it to the returned reader. If ExecuteReader throws, no reader
    ''' exists to close the connection, so it is disposed here before rethrowing.
    ''' </summary>
    Private Function SubjectLoadAll_DR(loadOnlyAllowed As Boolean) As SqlDataReader
      Dim DBConnection As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim DBCommand As New SqlCommand("Subject_LoadAll", DBConnection)

      DBCommand.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
      DBCommand.Parameters.Add("@LoadOnlyAllowed", SqlDbType.Bit).Value = loadOnlyAllowed
      DBCommand.CommandType = CommandType.StoredProcedure

      DBConnection.Open()

      Try
        Return DBCommand.ExecuteReader(CommandBehavior.CloseConnection)
      Catch
        DBConnection.Dispose()
        Throw
      End Try
    End Function

    ''' <summary>
    ''' Returns Nothing when Subject_LoadById yields no row; only the first row is read.
    ''' </summary>
    Public Overrides Function LoadById(subjectId As Integer) As Model.Subject
      Dim subject As Model.Subject = Nothing
      Dim dr As SubjectLoad
      Try
        dr = New SubjectLoad(SubjectLoadById_DR(subjectId))
        If dr.Read() Then
          subject = New Model.Subject(DatabaseProvider)
          FillProperties(subject, dr)
        End If
      Finally
        If dr IsNot Nothing Then
          dr.Close()
        End If
      End Try

      Return subject
    End Function

    Private Function SubjectLoadById_DR(subjectId As Integer) As SqlDataReader
      Dim DBConnection As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim DBCommand As New SqlCommand("Subject_LoadById", DBConnection)

      DBCommand.Parameters.Add("@SubjectId", SqlDbType.Int).Value = subjectId
      DBCommand.CommandType = CommandType.StoredProcedure

      DBConnection.Open()

      Return DBCommand.ExecuteReader(CommandBehavior.CloseConnection)
    End Function

    ''' <summary>
    ''' Sends matchSubject as NVarChar(255) to Subject_LoadMatching; the matching rule belongs to
    ''' the procedure.
    ''' </summary>
    Public Overrides Function LoadMatching(matchSubject As String) As GartaNiaObjectList(Of Model.Subject)
      Dim objectList As New GartaNiaObjectList(Of Model.Subject)
      Dim dr As SubjectLoad

      Try
        dr = New SubjectLoad(SubjectLoadMatching_DR(matchSubject))
        While dr.Read()
          Dim newSubject As New Model.Subject(DatabaseProvider)
          FillProperties(newSubject, dr)
          objectList.Add(newSubject)
        End While
      Finally
        If dr IsNot Nothing Then
          dr.Close()
        End If
      End Try

      Return objectList
    End Function

    Private Function SubjectLoadMatching_DR(matchSubject As String) As SqlDataReader
      Dim DBConnection As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim DBCommand As New SqlCommand("Subject_LoadMatching", DBConnection)

      DBCommand.Parameters.Add("@MatchSubject", SqlDbType.NVarChar, 255).Value = matchSubject
      DBCommand.CommandType = CommandType.StoredProcedure

      DBConnection.Open()

      Return DBCommand.ExecuteReader(CommandBehavior.CloseConnection)
    End Function

    ''' <summary>
    ''' Runs Subject_Delete for the id; no InUse check is made here and nothing is returned.
    ''' </summary>
    Public Overrides Sub Delete(subjectId As Integer)
      Dim DBConnection As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim DBCommand As New SqlCommand("Subject_Delete", DBConnection)

      DBCommand.Parameters.Add("@SubjectId", SqlDbType.Int).Value = subjectId
      DBCommand.CommandType = CommandType.StoredProcedure

      DBConnection.Open()
      Try
        DBCommand.ExecuteNonQuery()
      Finally
        DBConnection.Close()
      End Try
    End Sub

    ''' <summary>
    ''' Copies one reader row onto a Subject and cleans the user-group text. Every " ({GROUP})" is
    ''' removed, then the last two characters are cut off. For example, "Admins ({GROUP}), Staff
    ''' ({GROUP}), " becomes "Admins, Staff, " (15 characters) and then "Admins, Staff" (13
    ''' characters).
    ''' </summary>
    Private Sub FillProperties(objectData As Model.Subject, dr As SubjectLoad)
      With objectData
        .SubjectId = dr.SubjectId
        .Subject = dr.Subject
        .Description = dr.Description

        .UserGroups = dr.UserGroups
        If .UserGroups.Length > 0 Then
          .UserGroups = .UserGroups.Replace(" ({GROUP})", "")
        End If
        ' Length-2 would be negative for a one-character string, so Substring is only called at
        ' length 2 or more; a two-character value ends up empty.
        If .UserGroups.Length > 1 Then
          .UserGroups = .UserGroups.Substring(0, .UserGroups.Length - 2)
        End If
      End With
    End Sub

    ''' <summary>
    ''' The TableId enum is sent as its integer value, and the id list is sent as one NVarChar
    ''' string whose format is interpreted by Subject_SaveListForObject.
    ''' </summary>
    Public Overrides Sub SaveSubjectListForObject(recordId As Integer, tableId As TableId, subjectIdList As String)
      Dim DBConnection As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim DBCommand As New SqlCommand("Subject_SaveListForObject", DBConnection)

      DBCommand.Parameters.Add("@RecordId", SqlDbType.Int).Value = recordId
      DBCommand.Parameters.Add("@TableId", SqlDbType.Int).Value = CInt(tableId)
      DBCommand.Parameters.Add("@SubjectIdList", SqlDbType.NVarChar).Value = subjectIdList
      DBCommand.CommandType = CommandType.StoredProcedure

      DBConnection.Open()
      Try
        DBCommand.ExecuteNonQuery()
      Finally
        DBConnection.Close()
      End Try
    End Sub

    ''' <summary>
    ''' Loads the subjects linked to the given record and table, with the current provider user id
    ''' also passed to the procedure; rows are mapped exactly as in LoadAll.
    ''' </summary>
    Public Overrides Function LoadSubjectListForObject(recordId As Integer, tableId As TableId) As GartaNiaObjectList(Of Model.Subject)
      Dim objectList As New GartaNiaObjectList(Of Model.Subject)
      Dim dr As SubjectLoad

      Try
        dr = New SubjectLoad(LoadSubjectListForObject_DR(recordId, tableId))
        While dr.Read()
          Dim newSubject As New Model.Subject(DatabaseProvider)
          FillProperties(newSubject, dr)
          objectList.Add(newSubject)
        End While
      Finally
        If dr IsNot Nothing Then
          dr.Close()
        End If
      End Try

      Return objectList
    End Function

    Private Function LoadSubjectListForObject_DR(recordId As Integer, tableId As TableId) As SqlDataReader
      Dim DBConnection As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim DBCommand As New SqlCommand("Subject_LoadListForObject", DBConnection)

      DBCommand.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
      DBCommand.Parameters.Add("@RecordId", SqlDbType.Int).Value = recordId
      DBCommand.Parameters.Add("@TableId", SqlDbType.Int).Value = CInt(tableId)
      DBCommand.CommandType = CommandType.StoredProcedure

      DBConnection.Open()

      Return DBCommand.ExecuteReader(CommandBehavior.CloseConnection)
    End Function

    ''' <summary>
    ''' Converts Subject_InUse's return value with CBool, so any non-zero value reports the subject
    ''' as in use.
    ''' </summary>
    Public Overrides Function InUse(subjectId As Integer) As Boolean
      Dim DBConnection As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim DBCommand As New SqlCommand("Subject_InUse", DBConnection)

      DBCommand.Parameters.Add("@SubjectId", SqlDbType.Int).Value = subjectId
      DBCommand.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
      DBCommand.CommandType = CommandType.StoredProcedure

      DBConnection.Open()
      Try
        DBCommand.ExecuteNonQuery()
      Finally
        DBConnection.Close()
      End Try

      Dim returnId As Boolean = CBool(DBCommand.Parameters("@ReturnId").Value)

      DBConnection.Dispose()
      Return returnId
    End Function

#End Region

#Region "  SubjectLoad DataReader  "
    ''' <summary>
    ''' Typed view over the reader. The integer fields hold column ordinals, not values, so each
    ''' property reads its column by position instead of looking up the name again.
    ''' </summary>
    Private Class SubjectLoad
      Inherits Database.Provider.StoredProcedureWrapperBase

      Private _SubjectId As Integer
      Private _Subject As Integer
      Private _Description As Integer
      Private _UserGroups As Integer

      Public Sub New(dataReader As SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' Every procedure read through this wrapper must return all four columns;
      ''' SqlDataReader.GetOrdinal throws IndexOutOfRangeException if a name is missing.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        _SubjectId = GartaNiaDB.SQLDataReader.GetOrdinal("SubjectId")
        _Subject = GartaNiaDB.SQLDataReader.GetOrdinal("Subject")
        _Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
        _UserGroups = GartaNiaDB.SQLDataReader.GetOrdinal("UserGroups")
      End Sub

      ReadOnly Property SubjectId() As Integer
        Get
          Return GartaNiaDB.GetInteger(_SubjectId)
        End Get
      End Property

      ReadOnly Property Subject() As String
        Get
          Return GartaNiaDB.GetString(_Subject)
        End Get
      End Property

      ReadOnly Property Description() As String
        Get
          Return GartaNiaDB.GetString(_Description)
        End Get
      End Property

      ''' <summary>
      ''' Returns the raw group text; FillProperties strips the markers and the trailing two
      ''' characters.
      ''' </summary>
      ReadOnly Property UserGroups() As String
        Get
          Return GartaNiaDB.GetString(_UserGroups)
        End Get
      End Property
    End Class

#End Region
  End Class
End Namespace
