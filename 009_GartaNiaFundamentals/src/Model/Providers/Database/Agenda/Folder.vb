' Persists and queries agenda folders through SQL Server stored procedures, as the database-backed
' subclass of the agenda folder provider. Each public method builds a command on a new connection,
' runs it, and closes the connection in a Finally block. Delete, the sort methods, UpdateName and
' CheckName let SQL exceptions through unchanged, while Save wraps them. LoadById reads rows
' through the private FolderLoadAll wrapper and copies them into a model object with
' FillProperties.
#Region " Imports "

Imports System
Imports Microsoft.Data.SqlClient
Imports System.Data
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Agenda
#End Region

Namespace Model.Providers.Database.Agenda

''' <summary>
''' Database implementation of the folder provider; the stored procedures themselves perform the
''' reordering, renaming, saving and name checks.
''' </summary>
Public Class Folder
    Inherits Model.Providers.Agenda.Folder

#Region " Constructor "

    Sub New(provider As Model.Provider)
        MyBase.New(provider)
    End Sub

#End Region

#Region " Properties "

    ''' <summary>
    ''' Casts the base provider to the database Provider to reach ConnectionString; CType throws
    ''' InvalidCastException for any other provider type.
    ''' </summary>
    Private ReadOnly Property DatabaseProvider() As Provider
        Get
            Return CType(Provider, Provider)
        End Get
    End Property

#End Region


#Region "Delete"

    ''' <summary>
    ''' Deletes by Id only; unlike Save, any exception reaches the caller unwrapped.
    ''' </summary>
    Public Overrides Sub Delete(id As Integer)
        Dim connection As New SqlConnection(DatabaseProvider.ConnectionString())
        Dim command As New SqlCommand("AgendaFolder_Delete", connection)
        Try
            command.Parameters.Add("@Id", SqlDbType.Int).Value = id
            command.CommandType = CommandType.StoredProcedure
            connection.Open()
            command.ExecuteNonQuery()
        Finally
            connection.Close()
        End Try
    End Sub

#End Region

#Region "Sorting"

#Region " SortAlphabetically "

    ''' <summary>
    ''' The node type is sent as its integer value together with the Id, and the procedure does the
    ''' alphabetical reordering; nothing is returned or reloaded here.
    ''' </summary>
    Public Overrides Sub SortAlphabetically(nodeType As NodeType, id As Integer)
        Dim connection As New SqlConnection(DatabaseProvider.ConnectionString())
        Dim command As New SqlCommand("AgendaFolder_SortAlphabetically", connection)
        Try
            command.Parameters.Add("@nodeType", SqlDbType.Int).Value = CInt(nodeType)
            command.Parameters.Add("@Id", SqlDbType.Int).Value = id
            command.CommandType = CommandType.StoredProcedure
            connection.Open()
            command.ExecuteNonQuery()
        Finally
            connection.Close()
        End Try
    End Sub

#End Region

#Region " SortMoveUp "

    ''' <summary>
    ''' Same call shape as SortAlphabetically, but runs the move-up procedure for the given node
    ''' type and Id.
    ''' </summary>
    Public Overrides Sub SortMoveUp(nodeType As NodeType, id As Integer)
        Dim connection As New SqlConnection(DatabaseProvider.ConnectionString())
        Dim command As New SqlCommand("AgendaFolder_SortMoveUp", connection)
        Try
            command.Parameters.Add("@nodeType", SqlDbType.Int).Value = CInt(nodeType)
            command.Parameters.Add("@Id", SqlDbType.Int).Value = id
            command.CommandType = CommandType.StoredProcedure
            connection.Open()
            command.ExecuteNonQuery()
        Finally
            connection.Close()
        End Try
    End Sub

#End Region

#Region " SortMoveDown "

    ''' <summary>
    ''' Same call shape as SortMoveUp, but runs the move-down procedure.
    ''' </summary>
    Public Overrides Sub SortMoveDown(nodeType As NodeType, id As Integer)
        Dim connection As New SqlConnection(DatabaseProvider.ConnectionString())
        Dim command As New SqlCommand("AgendaFolder_SortMoveDown", connection)
        Try
            command.Parameters.Add("@nodeType", SqlDbType.Int).Value = CInt(nodeType)
            command.Parameters.Add("@Id", SqlDbType.Int).Value = id
            command.CommandType = CommandType.StoredProcedure
            connection.Open()
            command.ExecuteNonQuery()
        Finally
            connection.Close()
        End Try
    End Sub


#End Region

#End Region

#Region "UpdateName "

    ''' <summary>
    ''' Renames a folder by Id; the name is bound as NVarChar with size 255.
    ''' </summary>
    Public Overrides Sub UpdateName(id As Integer, name As String)
        Dim connection As New SqlConnection(DatabaseProvider.ConnectionString())
        Dim command As New SqlCommand("AgendaFolder_UpdateName", connection)
        Try
            command.Parameters.Add("@Id", SqlDbType.Int).Value = id
            command.Parameters.Add("@Name", SqlDbType.NVarChar, 255).Value = name
            command.CommandType = CommandType.StoredProcedure
            connection.Open()
            command.ExecuteNonQuery()
        Finally
            connection.Close()
        End Try
    End Sub

#End Region

#Region "SAVE "

    Public Overrides Function Save(folder As Model.Agenda.Folder) As Integer
        Dim connection As New SqlConnection(DatabaseProvider.ConnectionString())
        Dim command As New SqlCommand("AgendaFolder_Save", connection)
        Try
            With command.Parameters
                .Add("@Id", SqlDbType.Int).Value = folder.Id
                .Add("@Name", SqlDbType.NVarChar, 255).Value = folder.Name
                .Add("@ParentType", SqlDbType.Int).Value = CInt(folder.ParentType)
                .Add("@ParentId", SqlDbType.Int).Value = folder.ParentId
                .Add("@ReturnId", SqlDbType.Int).Direction = Data.ParameterDirection.ReturnValue
            End With
            command.CommandType = CommandType.StoredProcedure
            connection.Open()
            command.ExecuteNonQuery()
            Return CType(command.Parameters("@ReturnId").Value, Integer)
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        Finally
            If connection IsNot Nothing Then
                connection.Close()
            End If
        End Try
    End Function

#End Region

#Region "Check Name"


    ''' <summary>
    ''' Returns the procedure's integer RETURN value converted to Boolean, so any nonzero value
    ''' gives True and 0 gives False.
    ''' </summary>
    Public Overrides Function CheckName(name As String, id As Integer, parentType As NodeType, parentId As Integer) As Boolean
        Dim connection As New SqlConnection(DatabaseProvider.ConnectionString())
        Dim command As New SqlCommand("AgendaFolder_CheckName", connection)

        command.Parameters.Add("@Name", SqlDbType.NVarChar, 255).Value = name
        command.Parameters.Add("@Id", SqlDbType.Int).Value = id
        ' The enum is passed as is and bound as Int because the parameter type is SqlDbType.Int.
        command.Parameters.Add("@ParentType", SqlDbType.Int).Value = parentType
        command.Parameters.Add("@ParentId", SqlDbType.Int).Value = parentId
        command.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue

        command.CommandType = CommandType.StoredProcedure
        Try
            connection.Open()
            command.ExecuteNonQuery()
        Finally
            connection.Close()
        End Try

        ' The return value is read after the connection is closed; by then it is already stored on
        ' the parameter object.
        Dim result As Boolean = CType(command.Parameters("@ReturnId").Value, Boolean)
        connection.Dispose()
        Return result
    End Function


#End Region

#Region " LoadById "

    ''' <summary>
    ''' Returns Nothing when the procedure yields no row; only the first row is read if there are
    ''' several.
    ''' </summary>
    Public Overrides Function LoadById(id As Integer) As Model.Agenda.Folder
        Dim folder As Model.Agenda.Folder = Nothing
        Dim dr As FolderLoadAll = Nothing
        Try
            dr = New FolderLoadAll(FolderLoadById_dr(id))
            If dr.Read Then
                folder = New Model.Agenda.Folder(DatabaseProvider)
                FillProperties(folder, dr)
            End If
        Finally
            If dr IsNot Nothing Then
                dr.Close()
            End If
        End Try
        Return folder
    End Function


    Private Function FolderLoadById_dr(automaticDiscardingCodeId As Integer) As SqlDataReader
        Dim connection As New SqlConnection(DatabaseProvider.ConnectionString())
        Dim command As New SqlCommand("AgendaFolder_LoadById", connection)
        command.Parameters.Add("@Id", SqlDbType.Int).Value = automaticDiscardingCodeId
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
    ''' Copies one row into the model, including HasChildren, which comes from the result set and
    ''' not from the folder's own fields.
    ''' </summary>
    Private Sub FillProperties(objectData As Model.Agenda.Folder, dr As FolderLoadAll)
        objectData.Id = dr.Id
        objectData.Name = dr.Name
        objectData.ParentType = dr.ParentType
        objectData.ParentId = dr.ParentId
        objectData.Sorting = dr.Sorting
        objectData.HasChildren = dr.HasChildren
    End Sub

    ''' <summary>
    ''' Typed view over the folder result set; each field holds a column ordinal resolved once in
    ''' GetOrdinal.
    ''' </summary>
    Private Class FolderLoadAll : Inherits Provider.StoredProcedureWrapperBase
#Region " Constructor "

        Public Sub New(dataReader As SqlDataReader)
            MyBase.New(dataReader)
        End Sub

#End Region

#Region " GetOrdinal "

        Private _Id As Integer
        Private _Name As Integer
        Private _ParentType As Integer
        Private _ParentId As Integer
        Private _Sorting As Integer
        Private _HasChildren As Integer

        ''' <summary>
        ''' A missing column makes SqlDataReader.GetOrdinal throw IndexOutOfRangeException.
        ''' </summary>
        Protected Overrides Sub GetOrdinal()
            _Id = SQLDataReader.GetOrdinal("Id")
            _Name = SQLDataReader.GetOrdinal("Name")
            _ParentType = SQLDataReader.GetOrdinal("ParentType")
            _ParentId = SQLDataReader.GetOrdinal("ParentId")
            _Sorting = SQLDataReader.GetOrdinal("Sorting")
            _HasChildren = SQLDataReader.GetOrdinal("HasChildren")
        End Sub

#End Region

#Region " Properties "

        Public ReadOnly Property Id As Integer
            Get
                Return GetInteger(_Id)
            End Get
        End Property
        Public ReadOnly Property Name As String
            Get
                Return GetString(_Name)
            End Get
        End Property
        ''' <summary>
        ''' Casts the stored integer straight to NodeType without checking that the value is
        ''' defined.
        ''' </summary>
        Public ReadOnly Property ParentType As Fundamentals.Enums.NodeType
            Get
                Return CType(GetInteger(_ParentType), Fundamentals.Enums.NodeType)
            End Get
        End Property
        Public ReadOnly Property ParentId As Integer
            Get
                Return CType(GetInteger(_ParentId), Integer)
            End Get
        End Property
        Public ReadOnly Property Sorting As Integer
            Get
                Return GetInteger(_Sorting)
            End Get
        End Property
        Public ReadOnly Property HasChildren As Boolean
            Get
                Return GetBoolean(_HasChildren)
            End Get
        End Property
#End Region

    End Class

#End Region

End Class

End Namespace
