' Records which user visited which record of which table, and which version they last read,
' through SQL Server stored procedures. Save and Visit send the provider's current UserId rather
' than a value supplied by the caller, and Save writes the id returned by the procedure back onto
' the object. LoadById and LoadAll get a reader that closes its connection when it is closed, wrap
' it in a private class that resolves column ordinals, and copy each row onto a WebVisit through
' an overloaded FillProperties. The two wrapper classes read the same seven columns, so a column
' change has to be made in both.
Imports GartaNia.Fundamentals.Model.Providers.Database
Imports Microsoft.Data.SqlClient
Imports Newtonsoft.Json.Linq

Namespace Model.Providers.Database.Web
Public Class WebVisit
    Inherits Model.Providers.Web.WebVisit

    Public Sub New(provider As Provider)
        MyBase.New(provider)
    End Sub
    ''' <summary>
    ''' Gives the inherited Provider back as the database Provider type so ConnectionString and
    ''' UserId can be reached. The conversion is implicit, so it depends on the constructor having
    ''' been given a database Provider.
    ''' </summary>
    Private ReadOnly Property DatabaseProvider As Provider
        Get
            Return Provider
        End Get
    End Property

    ''' <summary>
    ''' WebVisitId is sent as it stands, and the procedure's return value becomes the object's id
    ''' and is returned. The Using block disposes the connection even when ExecuteNonQuery throws,
    ''' while the explicit Close and Dispose calls run only on success.
    ''' </summary>
    Public Overrides Function Save(webVisit As GartaNia.Fundamentals.Model.Web.WebVisit) As Integer
        Using sqlConnection As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim sqlCommand As New SqlCommand("WebVisit_Save", sqlConnection)
            With sqlCommand.Parameters
                .Add("@WebVisitId", SqlDbType.Int).Value = webVisit.WebVisitId
                .Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
                .Add("@RecordId", SqlDbType.Int).Value = webVisit.RecordId
                .Add("@TableId", SqlDbType.Int).Value = webVisit.TableId
                .Add("@LastReadVersionId", SqlDbType.Int).Value = webVisit.LastReadVersionId
                .Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
            End With
            sqlCommand.CommandType = CommandType.StoredProcedure
            sqlConnection.Open()
            sqlCommand.ExecuteNonQuery()
            sqlConnection.Close()
            ' The RETURN value is available only after the command has run, so this read must
            ' follow ExecuteNonQuery.
            webVisit.WebVisitId = sqlCommand.Parameters("@ReturnId").Value
            sqlConnection.Dispose()
            Return webVisit.WebVisitId
        End Using
    End Function

    ''' <summary>
    ''' Records a visit by user, table and record instead of by visit id, so the caller needs no
    ''' WebVisit object first. updateLastReadVersionId is passed as a bit, and the procedure decides
    ''' what it changes.
    ''' </summary>
    Public Overrides Sub Visit(tableId As Enums.TableId, recordId As Integer, updateLastReadVersionId As Boolean)
        Using sqlConnection As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim sqlCommand As New SqlCommand("WebVisit_Visit", sqlConnection)
            With sqlCommand.Parameters
                .Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
                .Add("@RecordId", SqlDbType.Int).Value = recordId
                ' The TableId enum is sent as its underlying integer.
                .Add("@TableId", SqlDbType.Int).Value = tableId
                .Add("@UpdateLastReadVersionId", SqlDbType.Bit).Value = updateLastReadVersionId
            End With
            sqlCommand.CommandType = CommandType.StoredProcedure
            sqlConnection.Open()
            sqlCommand.ExecuteNonQuery()
            sqlConnection.Close()
            sqlConnection.Dispose()
        End Using
    End Sub

    ''' <summary>
    ''' Returns Nothing when no row matches, because result is set only inside the Read branch. The
    ''' object is built with New here, whereas LoadAll uses WebVisit.Create.
    ''' </summary>
    Public Overrides Function LoadById(webVisitId As Integer) As GartaNia.Fundamentals.Model.Web.WebVisit
        Dim result As GartaNia.Fundamentals.Model.Web.WebVisit
        Dim dr As WebVisitLoadById
        Try
            dr = New WebVisitLoadById(WebVisitLoadById_DR(webVisitId))
            If dr.Read Then
                result = New GartaNia.Fundamentals.Model.Web.WebVisit(DatabaseProvider)
                FillProperties(result, dr)
            End If
        Finally
            ' The check covers the case where opening the reader threw before dr was assigned.
            ' Closing the wrapper also closes the connection.
            If Not dr Is Nothing Then
                dr.Close()
            End If
        End Try
        Return result
    End Function
 
    ''' <summary>
    ''' Overload resolution picks this version by the wrapper type. The body matches the LoadAll
    ''' overload, so a new column must be added to both.
    ''' </summary>
    Private Sub FillProperties(ObjectData As GartaNia.Fundamentals.Model.Web.WebVisit, dr As WebVisitLoadById)
        ObjectData.WebVisitId = dr.WebVisitId
        ObjectData.UserId = dr.UserId
        ObjectData.RecordId = dr.RecordId
        ObjectData.TableId = dr.TableId
        ObjectData.Created = dr.Created
        ObjectData.LastVisited = dr.LastVisited
        ObjectData.LastReadVersionId = dr.LastReadVersionId
    End Sub

    ''' <summary>
    ''' The caller owns the returned reader, and CloseConnection frees the connection only when that
    ''' reader is closed.
    ''' </summary>
    Private Function WebVisitLoadById_DR(webVisitId As Integer) As SqlDataReader
        Dim sqlConnection As New SqlConnection(DatabaseProvider.ConnectionString)
        Dim sqlCommand As New SqlCommand("WebVisit_LoadById", sqlConnection) With {
            .CommandType = CommandType.StoredProcedure
        }
        With sqlCommand.Parameters
            .Add("@WebVisitId", SqlDbType.Int).Value = webVisitId
        End With
        sqlConnection.Open()
        Return sqlCommand.ExecuteReader(CommandBehavior.CloseConnection)
    End Function

    ''' <summary>
    ''' Returns an empty list, not Nothing, when the procedure yields no rows. Each row becomes a
    ''' fresh WebVisit, so the list holds one object per row in the order the procedure returns
    ''' them.
    ''' </summary>
    Public Overrides Function LoadAll() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebVisit)
        Dim objectList As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebVisit) ' to contain the list of items
        Dim dr As WebVisitLoadAll
        Try
            dr = New WebVisitLoadAll(WebVisitLoadAll_DR())
            While dr.Read
                Dim objectData As GartaNia.Fundamentals.Model.Web.WebVisit = GartaNia.Fundamentals.Model.Web.WebVisit.Create(DatabaseProvider)
                FillProperties(objectData, dr)
                objectList.Add(objectData)
            End While
        Finally
            If Not dr Is Nothing Then dr.Close()
        End Try
        Return objectList
    End Function

    ''' <summary>
    ''' Same mapping as the LoadById overload, selected here by the WebVisitLoadAll wrapper type.
    ''' </summary>
    Private Sub FillProperties(objectData As GartaNia.Fundamentals.Model.Web.WebVisit, dr As WebVisitLoadAll)
        objectData.WebVisitId = dr.WebVisitId
        objectData.UserId = dr.UserId
        objectData.RecordId = dr.RecordId
        objectData.TableId = dr.TableId
        objectData.Created = dr.Created
        objectData.LastVisited = dr.LastVisited
        objectData.LastReadVersionId = dr.LastReadVersionId
    End Sub

    ''' <summary>
    ''' Sends no parameters, so every row the procedure returns is loaded into memory by LoadAll.
    ''' </summary>
    Private Function WebVisitLoadAll_DR() As SqlDataReader
        Dim sqlConnection As New SqlConnection(DatabaseProvider.ConnectionString)
        Dim sqlCommand As New SqlCommand("WebVisit_LoadAll", sqlConnection)
        sqlCommand.CommandType = CommandType.StoredProcedure
        sqlConnection.Open()
        Return sqlCommand.ExecuteReader(CommandBehavior.CloseConnection)
    End Function

    ''' <summary>
    ''' Runs WebVisit_Delete for the given id and reports nothing back, so deleting an unknown id is
    ''' not detected here.
    ''' </summary>
    Public Overrides Sub Delete(webVisitId As Integer)
        Using sqlConnection As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim sqlCommand As New SqlCommand("WebVisit_Delete", sqlConnection)
            With sqlCommand.Parameters
                .Add("@WebVisitId", SqlDbType.Int).Value = webVisitId
            End With
            sqlCommand.CommandType = CommandType.StoredProcedure
            sqlConnection.Open()
            sqlCommand.ExecuteNonQuery()
            sqlConnection.Close()
        End Using
    End Sub
     
    ''' <summary>
    ''' Reader wrapper for WebVisit_LoadById. GetOrdinal stores column positions by name, and the
    ''' properties read the current row at those positions through GartaNiaDB's getters.
    ''' </summary>
    Private class WebVisitLoadById
        Inherits Provider.StoredProcedureWrapperBase
    
        Public Sub New(dataReader as SqlDataReader)
            MyBase.New(dataReader)
        End Sub
        
        ''' <summary>
        ''' These fields hold column ordinals rather than values, so every one of them is Int32.
        ''' </summary>
        Private _WebVisitId As Int32
        Private _UserId As Int32
        Private _RecordId As Int32
        Private _TableId As Int32
        Private _Created As Int32
        Private _LastVisited As Int32
        Private _LastReadVersionId As Int32
        
        Protected Overrides Sub GetOrdinal()
            _WebVisitId = GartaNiaDB.SQLDataReader.GetOrdinal("WebVisitId")
            _UserId = GartaNiaDB.SQLDataReader.GetOrdinal("UserId")
            _RecordId = GartaNiaDB.SQLDataReader.GetOrdinal("RecordId")
            _TableId = GartaNiaDB.SQLDataReader.GetOrdinal("TableId")
            _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
            _LastVisited = GartaNiaDB.SQLDataReader.GetOrdinal("LastVisited")
            _LastReadVersionId = GartaNiaDB.SQLDataReader.GetOrdinal("LastReadVersionId")
        End Sub

        ReadOnly Property WebVisitId as Integer
            Get
                Return GartaNiaDB.GetInteger(_WebVisitId)
            End Get
        End Property

        ReadOnly Property UserId as Integer
            Get
                Return GartaNiaDB.GetInteger(_UserId)
            End Get
        End Property

        ReadOnly Property RecordId as Integer
            Get
                Return GartaNiaDB.GetInteger(_RecordId)
            End Get
        End Property

        ''' <summary>
        ''' The stored integer is converted with CType, which does not check that the value names a
        ''' TableId member, so an unknown number still converts without error.
        ''' </summary>
        ReadOnly Property TableId As Enums.TableId
            Get
               Return CType(GartaNiaDB.GetInteger(_TableId), Enums.TableId)
            End Get
        End Property

        ReadOnly Property Created as Date
            Get
                Return GartaNiaDB.GetDateTime(_Created)
            End Get
        End Property

        ReadOnly Property LastVisited As Date
            Get
                Return GartaNiaDB.GetDateTime(_LastVisited)
            End Get
        End Property

        ReadOnly Property LastReadVersionId as Integer
            Get
                Return GartaNiaDB.GetInteger(_LastReadVersionId)
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Reader wrapper for WebVisit_LoadAll, with the same column names and ordinal handling as
    ''' WebVisitLoadById. It is moved forward row by row by the While loop in LoadAll.
    ''' </summary>
    Private Class WebVisitLoadAll
        Inherits Provider.StoredProcedureWrapperBase
    
        Public Sub New(dataReader as SqlDataReader)
            MyBase.New(dataReader)
        End Sub
        
        Private _WebVisitId As Int32
        Private _UserId As Int32
        Private _RecordId As Int32
        Private _TableId As Int32
        Private _Created As Int32
        Private _LastVisited As Int32
        Private _LastReadVersionId As Int32
        
        ''' <summary>
        ''' The column names must match the LoadAll procedure's result set. If one is missing, the
        ''' ordinal lookup fails before any row is read.
        ''' </summary>
        Protected Overrides Sub GetOrdinal()
            _WebVisitId = GartaNiaDB.SQLDataReader.GetOrdinal("WebVisitId")
            _UserId = GartaNiaDB.SQLDataReader.GetOrdinal("UserId")
            _RecordId = GartaNiaDB.SQLDataReader.GetOrdinal("RecordId")
            _TableId = GartaNiaDB.SQLDataReader.GetOrdinal("TableId")
            _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
            _LastVisited = GartaNiaDB.SQLDataReader.GetOrdinal("LastVisited")
            _LastReadVersionId = GartaNiaDB.SQLDataReader.GetOrdinal("LastReadVersionId")
        End Sub

        ReadOnly Property WebVisitId as Integer
            Get
                Return GartaNiaDB.GetInteger(_WebVisitId)
            End Get
        End Property

        ReadOnly Property UserId as Integer
            Get
                Return GartaNiaDB.GetInteger(_UserId)
            End Get
        End Property

        ReadOnly Property RecordId as Integer
            Get
                Return GartaNiaDB.GetInteger(_RecordId)
            End Get
        End Property

        ''' <summary>
        ''' As in the LoadById wrapper, the integer is cast to TableId without checking that the
        ''' value exists in the enum.
        ''' </summary>
        ReadOnly Property TableId As Enums.TableId
            Get
               Return CType(GartaNiaDB.GetInteger(_TableId), Enums.TableId)
            End Get
        End Property

        ReadOnly Property Created as Date
            Get
                Return GartaNiaDB.GetDateTime(_Created)
            End Get
        End Property

        ReadOnly Property LastVisited As Date
            Get
                Return GartaNiaDB.GetDateTime(_LastVisited)
            End Get
        End Property

        ReadOnly Property LastReadVersionId as Integer
            Get
                Return GartaNiaDB.GetInteger(_LastReadVersionId)
            End Get
        End Property

    End Class

End Class
End Namespace
