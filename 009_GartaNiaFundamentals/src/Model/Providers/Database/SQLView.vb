' Reads and writes SQL view records through SQL Server stored procedures, turning result rows into
' Model.SQLView objects. Each load method calls a private _DR function, which opens a connection
' and runs a procedure with CommandBehavior.CloseConnection. The load method wraps the returned
' reader in the matching nested wrapper class and copies each row into a new model object through
' the FillProperties overload for that wrapper type. Save, Delete and CheckName each open and
' close their own connection per call, and Save and CheckName read the procedure's RETURN value.
' SaveList combines LoadByParent, the model object's Delete and this class's Save so that the
' stored set for one parent matches a given list.
Imports GartaNia.Fundamentals.Model


Namespace Model.Providers.Database
''' <summary>
''' Implements the base SQLView provider against the database; the class has no fields of its own,
''' so every call builds its own connection from the provider's connection string.
''' </summary>
Public Class SQLView
    Inherits Model.Providers.SQLView


    Public Sub New(provider As Provider)
        MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' Casts the provider held by the base class to this namespace's Provider type so that
    ''' ConnectionString can be reached and new model objects can be given it; CType throws
    ''' InvalidCastException if the constructor received any other provider type.
    ''' </summary>
    Private ReadOnly Property DatabaseProvider() As Provider
        Get
            Return CType(Provider, Provider)
        End Get
    End Property


#Region " Load... "

    ''' <summary>
    ''' Returns every view stored for the given table and record, one new Model.SQLView per row;
    ''' when no rows match, the result is an empty list, not Nothing.
    ''' </summary>
    Public Overrides Overloads Function LoadByParent(tableId As Enums.TableId, recordId As Integer) As GartaNiaObjectList(Of Model.SQLView)
        Dim _SQLViewList As New GartaNiaObjectList(Of Model.SQLView)
        ' _dr starts as Nothing so that the Finally block can tell whether a reader was ever
        ' obtained; if SQLViewLoadByParent_DR throws, there is nothing to close.
        Dim _dr As SQLViewLoadByParent = Nothing

        Try
            _dr = New SQLViewLoadByParent(SQLViewLoadByParent_DR(tableId, recordId))

            Do While _dr.Read
                Dim _SQLView As New Model.SQLView(DatabaseProvider)
                FillProperties(_SQLView, _dr)
                _SQLViewList.Add(_SQLView)
            Loop

        Finally
            ' The reader was opened with CloseConnection, so the connection opened in the _DR
            ' function stays open until this Close, which runs even when FillProperties throws
            ' partway through the loop.
            If _dr IsNot Nothing Then _dr.Close()

        End Try

        Return _SQLViewList
    End Function

    ''' <summary>
    ''' Returns Nothing when no row matches SQLViewId; because If is used instead of a loop, only
    ''' the first row is read even if the procedure returns several.
    ''' </summary>
    Public Overrides Overloads Function LoadById(SQLViewId As Integer) As Model.SQLView
        Dim _SQLView As Model.SQLView = Nothing
        Dim _dr As SQLViewLoadById = Nothing

        Try
            _dr = New SQLViewLoadById(SQLViewLoadById_DR(SQLViewId))

            ' A False from Read leaves _SQLView as Nothing, and that value is what the caller
            ' receives.
            If _dr.Read Then
                _SQLView = New Model.SQLView(DatabaseProvider)

                FillProperties(_SQLView, _dr)
            End If
        Finally
            If _dr IsNot Nothing Then _dr.Close()

        End Try

        Return _SQLView
    End Function

    ''' <summary>
    ''' Same read-and-fill pattern as LoadByParent, without a filter; an empty table gives an empty
    ''' list.
    ''' </summary>
    Public Overrides Overloads Function LoadAll() As GartaNiaObjectList(Of Model.SQLView)
        Dim _SQLViewList As New GartaNiaObjectList(Of Model.SQLView)
        Dim _dr As SQLViewLoadAll = Nothing

        Try
            _dr = New SQLViewLoadAll(SQLViewLoadAll_DR())

            Do While _dr.Read
                Dim _SQLView As New Model.SQLView(DatabaseProvider)
                FillProperties(_SQLView, _dr)
                _SQLViewList.Add(_SQLView)
            Loop

        Finally
            If _dr IsNot Nothing Then _dr.Close()

        End Try

        Return _SQLViewList
    End Function


#End Region

    ''' <summary>
    ''' Sends every field of the object to SQLView_Save and returns the integer that the procedure
    ''' RETURNs. This method does not branch on SQLViewId, so whether the call inserts or updates is
    ''' left to the procedure.
    ''' </summary>
    Public Overrides Function Save(SQLView As Model.SQLView) As Integer
        Dim _Connection As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
        Dim _Command As New Microsoft.Data.SqlClient.SqlCommand("SQLView_Save", _Connection)
        With _Command.Parameters
            .Add("@SQLViewId", SqlDbType.Int).Value = SQLView.SQLViewId
            ' The parameter size comes from Model.SQLView.NameMaxLength, the model's own limit for
            ' Name.
            .Add("@Name", SqlDbType.NVarChar, Model.SQLView.NameMaxLength).Value = SQLView.Name
            ' Language is held as an enum; CInt sends its numeric value, the same number that
            ' FillProperties casts back from LanguageId.
            .Add("@LanguageId", SqlDbType.Int).Value = CInt(SQLView.Language)
            .Add("@RecordId", SqlDbType.Int).Value = SQLView.RecordId
            .Add("@TableId", SqlDbType.Int).Value = SQLView.TableId
            .Add("@TimeZone", SqlDbType.Int).Value = SQLView.TimeZone
            .Add("@IncludeShortcuts", SqlDbType.Bit).Value = SQLView.IncludeShortcuts
            .Add("@IsCreated", SqlDbType.Bit).Value = SQLView.IsCreated
            .Add("@baseContactDesignerId", SqlDbType.Int).Value = SQLView.BaseContactDesignerId
            .Add("@userFieldId", SqlDbType.Int).Value = SQLView.UserFieldId
            .Add("@IncludeAllRelations", SqlDbType.Bit).Value = SQLView.IncludeAllRelations
            ' ColumnName is sent as an Int because FillProperties rebuilds the model's
            ' ColumnNameType value from an integer column.
            .Add("@ColumnName", SqlDbType.Int).Value = SQLView.ColumnName

            ' A ReturnValue parameter captures the procedure's RETURN status, whatever name it is
            ' given here; the name only has to match the lookup after execution.
            .Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
        End With

        _Command.CommandType = CommandType.StoredProcedure

        Try
            _Connection.Open()
            _Command.ExecuteNonQuery()
        Finally
            _Connection.Close()
            _Connection.Dispose()
        End Try

        ' The value is read after the connection is closed; SqlClient fills return parameters once
        ' ExecuteNonQuery completes, so closing first loses nothing.
        Return CInt(_Command.Parameters("@ReturnId").Value)
    End Function

    ''' <summary>
    ''' Removes one record by id through SQLView_DeleteById; no result is read back, so an id that
    ''' matches nothing is left to the procedure.
    ''' </summary>
    Public Overrides Sub Delete(SQLViewId As Integer)
        Dim _Connection As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
        Dim _Command As New Microsoft.Data.SqlClient.SqlCommand("SQLView_DeleteById", _Connection)
        Try
            _Command.Parameters.Add("@SQLViewId", SqlDbType.Int).Value = SQLViewId

            _Command.CommandType = CommandType.StoredProcedure

            _Connection.Open()
            _Command.ExecuteNonQuery()
        Finally
            _Connection.Close()
        End Try
    End Sub


#Region " Helper functions for load... "

    ''' <summary>
    ''' Copies the current row of a LoadById reader into ObjectData. IncludeShortcuts is not
    ''' assigned because this wrapper reads no such column, so the object keeps whatever value a new
    ''' Model.SQLView starts with, and Save later sends that value.
    ''' </summary>
    Private Sub FillProperties(ObjectData As Model.SQLView, dr As SQLViewLoadById)
        ' CType from an Integer to an Enum type does not check the value, so a LanguageId with no
        ' matching member is kept as its raw number.
        ObjectData.Language = CType(dr.LanguageId, Enums.Languages)
        ObjectData.SQLViewId = dr.SQLViewId
        ObjectData.Name = dr.Name
        ObjectData.RecordId = dr.RecordId
        ObjectData.TableId = CType(dr.TableId, Enums.TableId)
        ObjectData.TimeZone = dr.TimeZone
        ObjectData.IsCreated = dr.IsCreated
        ObjectData.UserFieldId = dr.UserFieldId
        ObjectData.BaseContactDesignerId = dr.BaseContactDesignerId
        ObjectData.IncludeAllRelations = dr.IncludeAllRelations
        ObjectData.ColumnName = CType(dr.ColumnName, Model.SQLView.ColumnNameType)
    End Sub

    ''' <summary>
    ''' This is the only overload that assigns IncludeShortcuts, matching the only wrapper that
    ''' reads that column.
    ''' </summary>
    Private Sub FillProperties(ObjectData As Model.SQLView, dr As SQLViewLoadByParent)
        ObjectData.Language = CType(dr.LanguageId, Enums.Languages)
        ObjectData.SQLViewId = dr.SQLViewId
        ObjectData.Name = dr.Name
        ObjectData.RecordId = dr.RecordId
        ObjectData.TableId = CType(dr.TableId, Enums.TableId)
        ObjectData.TimeZone = dr.TimeZone
        ObjectData.IncludeShortcuts = dr.IncludeShortcuts
        ObjectData.IsCreated = dr.IsCreated
        ObjectData.UserFieldId = dr.UserFieldId
        ObjectData.BaseContactDesignerId = dr.BaseContactDesignerId
        ObjectData.IncludeAllRelations = dr.IncludeAllRelations
        ObjectData.ColumnName = CType(dr.ColumnName, Model.SQLView.ColumnNameType)
    End Sub
    ''' <summary>
    ''' Like the LoadById overload, this overload leaves IncludeShortcuts untouched because
    ''' SQLViewLoadAll has no such column.
    ''' </summary>
    Private Sub FillProperties(ObjectData As Model.SQLView, dr As SQLViewLoadAll)
        ObjectData.Language = CType(dr.LanguageId, Enums.Languages)
        ObjectData.SQLViewId = dr.SQLViewId
        ObjectData.Name = dr.Name
        ObjectData.RecordId = dr.RecordId
        ObjectData.TableId = CType(dr.TableId, Enums.TableId)
        ObjectData.TimeZone = dr.TimeZone
        ObjectData.IsCreated = dr.IsCreated
        ObjectData.UserFieldId = dr.UserFieldId
        ObjectData.BaseContactDesignerId = dr.BaseContactDesignerId
        ObjectData.IncludeAllRelations = dr.IncludeAllRelations
        ObjectData.ColumnName = CType(dr.ColumnName, Model.SQLView.ColumnNameType)
    End Sub

#End Region

#Region " SQL... "


    ''' <summary>
    ''' Typed view over the SQLView_SelectById reader: GetOrdinal resolves each column's position
    ''' once, and the properties read the current row through those positions.
    ''' </summary>
    Private Class SQLViewLoadById
        Inherits Provider.StoredProcedureWrapperBase


        Public Sub New(dataReader As Microsoft.Data.SqlClient.SqlDataReader)
            MyBase.New(dataReader)
        End Sub

        ''' <summary>
        ''' Overrides the base hook that maps column names to ordinals. SqlDataReader.GetOrdinal
        ''' throws IndexOutOfRangeException for a name that is not in the result set, so these names
        ''' must match the columns that the procedure returns.
        ''' </summary>
        Protected Overrides Sub GetOrdinal()
            _SQLViewId = GartaNiaDB.SQLDataReader.GetOrdinal("SQLViewId")
            _RecordId = GartaNiaDB.SQLDataReader.GetOrdinal("RecordId")
            _TableId = GartaNiaDB.SQLDataReader.GetOrdinal("TableId")
            _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
            _LanguageId = GartaNiaDB.SQLDataReader.GetOrdinal("LanguageId")
            _TimeZone = GartaNiaDB.SQLDataReader.GetOrdinal("TimeZone")
            _IsCreated = GartaNiaDB.SQLDataReader.GetOrdinal("IsCreated")
            _UserFieldId = GartaNiaDB.SQLDataReader.GetOrdinal("UserFieldId")
            _BaseContactDesignerId = GartaNiaDB.SQLDataReader.GetOrdinal("BaseContactDesignerId")
            _IncludeAllRelations = GartaNiaDB.SQLDataReader.GetOrdinal("IncludeAllRelations")
            _ColumnName = GartaNiaDB.SQLDataReader.GetOrdinal("ColumnName")
        End Sub

        ''' <summary>
        ''' Each private Integer field holds a column ordinal, not a column value; the matching
        ''' public property uses it to read the current row.
        ''' </summary>
        Private _SQLViewId As Integer

        Private _RecordId As Integer

        Private _TableId As Integer

        Private _Name As Integer

        Private _LanguageId As Integer

        Private _TimeZone As Integer

        Private _IsCreated As Integer

        Private _UserFieldId As Integer

        Private _BaseContactDesignerId As Integer

        Private _IncludeAllRelations As Integer

        Private _ColumnName As Integer

        ''' <summary>
        ''' Values come from whichever row the reader is on, so these properties are meaningful only
        ''' after Read has returned True.
        ''' </summary>
        Public ReadOnly Property SQLViewId() As Integer
            Get
                Return GartaNiaDB.GetInteger(_SQLViewId)
            End Get
        End Property

        Public ReadOnly Property RecordId() As Integer
            Get
                Return GartaNiaDB.GetInteger(_RecordId)
            End Get
        End Property

        Public ReadOnly Property TableId() As Integer
            Get
                Return GartaNiaDB.GetInteger(_TableId)
            End Get
        End Property

        Public ReadOnly Property Name() As String
            Get
                Return GartaNiaDB.GetString(_Name)
            End Get
        End Property

        Public ReadOnly Property LanguageId() As Integer
            Get
                Return GartaNiaDB.GetInteger(_LanguageId)
            End Get
        End Property

        Public ReadOnly Property TimeZone() As Integer
            Get
                Return GartaNiaDB.GetInteger(_TimeZone)
            End Get
        End Property

        Public ReadOnly Property IsCreated() As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_IsCreated)
            End Get
        End Property

        Public ReadOnly Property UserFieldId() As Integer
            Get
                Return GartaNiaDB.GetInteger(_UserFieldId)
            End Get
        End Property

        Public ReadOnly Property BaseContactDesignerId() As Integer
            Get
                Return GartaNiaDB.GetInteger(_BaseContactDesignerId)
            End Get
        End Property

        Public ReadOnly Property IncludeAllRelations() As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_IncludeAllRelations)
            End Get
        End Property

        Public ReadOnly Property ColumnName() As Integer
            Get
                Return GartaNiaDB.GetInteger(_ColumnName)
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Same columns as SQLViewLoadById, read from SQLView_SelectAll; FillProperties chooses its
    ''' overload by this type.
    ''' </summary>
    Private Class SQLViewLoadAll
        Inherits Provider.StoredProcedureWrapperBase


        Public Sub New(dataReader As Microsoft.Data.SqlClient.SqlDataReader)
            MyBase.New(dataReader)
        End Sub

        ''' <summary>
        ''' Names must match the SQLView_SelectAll result set, or GetOrdinal throws before any row
        ''' is read.
        ''' </summary>
        Protected Overrides Sub GetOrdinal()
            _SQLViewId = GartaNiaDB.SQLDataReader.GetOrdinal("SQLViewId")
            _RecordId = GartaNiaDB.SQLDataReader.GetOrdinal("RecordId")
            _TableId = GartaNiaDB.SQLDataReader.GetOrdinal("TableId")
            _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
            _LanguageId = GartaNiaDB.SQLDataReader.GetOrdinal("LanguageId")
            _TimeZone = GartaNiaDB.SQLDataReader.GetOrdinal("TimeZone")
            _IsCreated = GartaNiaDB.SQLDataReader.GetOrdinal("IsCreated")
            _UserFieldId = GartaNiaDB.SQLDataReader.GetOrdinal("UserFieldId")
            _BaseContactDesignerId = GartaNiaDB.SQLDataReader.GetOrdinal("BaseContactDesignerId")
            _IncludeAllRelations = GartaNiaDB.SQLDataReader.GetOrdinal("IncludeAllRelations")
            _ColumnName = GartaNiaDB.SQLDataReader.GetOrdinal("ColumnName")
        End Sub

        Private _SQLViewId As Integer

        Private _RecordId As Integer

        Private _TableId As Integer

        Private _Name As Integer

        Private _LanguageId As Integer

        Private _TimeZone As Integer

        Private _IsCreated As Integer

        Private _UserFieldId As Integer

        Private _BaseContactDesignerId As Integer

        Private _IncludeAllRelations As Integer

        Private _ColumnName As Integer

        Public ReadOnly Property SQLViewId() As Integer
            Get
                Return GartaNiaDB.GetInteger(_SQLViewId)
            End Get
        End Property

        Public ReadOnly Property RecordId() As Integer
            Get
                Return GartaNiaDB.GetInteger(_RecordId)
            End Get
        End Property

        Public ReadOnly Property TableId() As Integer
            Get
                Return GartaNiaDB.GetInteger(_TableId)
            End Get
        End Property

        Public ReadOnly Property Name() As String
            Get
                Return GartaNiaDB.GetString(_Name)
            End Get
        End Property

        Public ReadOnly Property LanguageId() As Integer
            Get
                Return GartaNiaDB.GetInteger(_LanguageId)
            End Get
        End Property

        Public ReadOnly Property TimeZone() As Integer
            Get
                Return GartaNiaDB.GetInteger(_TimeZone)
            End Get
        End Property

        Public ReadOnly Property IsCreated() As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_IsCreated)
            End Get
        End Property

        Public ReadOnly Property UserFieldId() As Integer
            Get
                Return GartaNiaDB.GetInteger(_UserFieldId)
            End Get
        End Property

        Public ReadOnly Property BaseContactDesignerId() As Integer
            Get
                Return GartaNiaDB.GetInteger(_BaseContactDesignerId)
            End Get
        End Property

        Public ReadOnly Property IncludeAllRelations() As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_IncludeAllRelations)
            End Get
        End Property

        Public ReadOnly Property ColumnName() As Integer
            Get
                Return GartaNiaDB.GetInteger(_ColumnName)
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Adds IncludeShortcuts to the column set of the other two wrappers, so SQLView_LoadByParent
    ''' must return that column or GetOrdinal fails.
    ''' </summary>
    Private Class SQLViewLoadByParent
        Inherits Provider.StoredProcedureWrapperBase


        Public Sub New(dataReader As Microsoft.Data.SqlClient.SqlDataReader)
            MyBase.New(dataReader)
        End Sub

        Protected Overrides Sub GetOrdinal()
            _SQLViewId = GartaNiaDB.SQLDataReader.GetOrdinal("SQLViewId")
            _RecordId = GartaNiaDB.SQLDataReader.GetOrdinal("RecordId")
            _TableId = GartaNiaDB.SQLDataReader.GetOrdinal("TableId")
            _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
            _LanguageId = GartaNiaDB.SQLDataReader.GetOrdinal("LanguageId")
            _TimeZone = GartaNiaDB.SQLDataReader.GetOrdinal("TimeZone")
            _IncludeShortcuts = GartaNiaDB.SQLDataReader.GetOrdinal("IncludeShortcuts")
            _IsCreated = GartaNiaDB.SQLDataReader.GetOrdinal("IsCreated")
            _UserFieldId = GartaNiaDB.SQLDataReader.GetOrdinal("UserFieldId")
            _BaseContactDesignerId = GartaNiaDB.SQLDataReader.GetOrdinal("BaseContactDesignerId")
            _IncludeAllRelations = GartaNiaDB.SQLDataReader.GetOrdinal("IncludeAllRelations")
            _ColumnName = GartaNiaDB.SQLDataReader.GetOrdinal("ColumnName")
        End Sub

        Private _SQLViewId As Integer

        Private _RecordId As Integer

        Private _TableId As Integer

        Private _Name As Integer

        Private _LanguageId As Integer

        Private _TimeZone As Integer

        Private _IncludeShortcuts As Integer

        Private _IsCreated As Integer

        Private _UserFieldId As Integer

        Private _BaseContactDesignerId As Integer

        Private _IncludeAllRelations As Integer

        Private _ColumnName As Integer

        Public ReadOnly Property SQLViewId() As Integer
            Get
                Return GartaNiaDB.GetInteger(_SQLViewId)
            End Get
        End Property

        Public ReadOnly Property RecordId() As Integer
            Get
                Return GartaNiaDB.GetInteger(_RecordId)
            End Get
        End Property

        Public ReadOnly Property TableId() As Integer
            Get
                Return GartaNiaDB.GetInteger(_TableId)
            End Get
        End Property

        Public ReadOnly Property Name() As String
            Get
                Return GartaNiaDB.GetString(_Name)
            End Get
        End Property

        Public ReadOnly Property LanguageId() As Integer
            Get
                Return GartaNiaDB.GetInteger(_LanguageId)
            End Get
        End Property

        Public ReadOnly Property TimeZone() As Integer
            Get
                Return GartaNiaDB.GetInteger(_TimeZone)
            End Get
        End Property

        Public ReadOnly Property IncludeShortcuts() As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_IncludeShortcuts)
            End Get
        End Property

        Public ReadOnly Property IsCreated() As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_IsCreated)
            End Get
        End Property

        Public ReadOnly Property UserFieldId() As Integer
            Get
                Return GartaNiaDB.GetInteger(_UserFieldId)
            End Get
        End Property

        Public ReadOnly Property BaseContactDesignerId() As Integer
            Get
                Return GartaNiaDB.GetInteger(_BaseContactDesignerId)
            End Get
        End Property

        Public ReadOnly Property IncludeAllRelations() As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_IncludeAllRelations)
            End Get
        End Property

        Public ReadOnly Property ColumnName() As Integer
            Get
                Return GartaNiaDB.GetInteger(_ColumnName)
            End Get
        End Property

    End Class


    ''' <summary>
    ''' Opens a connection and returns an open reader for SQLView_SelectById. CloseConnection hands
    ''' the connection to the reader, so the caller must close the reader. If Open or ExecuteReader
    ''' throws, the Catch disposes the connection before rethrowing, because no reader exists yet to
    ''' close it.
    ''' </summary>
    Private Function SQLViewLoadById_DR(SQLViewId As Integer) As Microsoft.Data.SqlClient.SqlDataReader
        Dim _Connection As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
        Dim _Command As New Microsoft.Data.SqlClient.SqlCommand("SQLView_SelectById", _Connection)

        _Command.Parameters.Add("@SQLViewId", SqlDbType.Int).Value = SQLViewId

        _Command.CommandType = CommandType.StoredProcedure

        Try
            _Connection.Open()
            Return _Command.ExecuteReader(CommandBehavior.CloseConnection)
        Catch
            _Connection.Dispose()
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Runs SQLView_SelectAll with no parameters; as with the other _DR functions, the returned
    ''' reader owns the connection through CloseConnection.
    ''' </summary>
    Private Function SQLViewLoadAll_DR() As Microsoft.Data.SqlClient.SqlDataReader
        Dim _Connection As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
        Dim _Command As New Microsoft.Data.SqlClient.SqlCommand("SQLView_SelectAll", _Connection)

        _Command.CommandType = CommandType.StoredProcedure

        _Connection.Open()
        Return _Command.ExecuteReader(CommandBehavior.CloseConnection)
    End Function


    ''' <summary>
    ''' Selects views by the table and record pair; tableId is the enum value itself, placed into an
    ''' Int parameter.
    ''' </summary>
    Private Function SQLViewLoadByParent_DR(tableId As Enums.TableId, recordId As Integer) As Microsoft.Data.SqlClient.SqlDataReader
        Dim _Connection As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
        Dim _Command As New Microsoft.Data.SqlClient.SqlCommand("SQLView_LoadByParent", _Connection)

        _Command.Parameters.Add("@TableId", SqlDbType.Int).Value = tableId
        _Command.Parameters.Add("@RecordId", SqlDbType.Int).Value = recordId

        _Command.CommandType = CommandType.StoredProcedure

        _Connection.Open()
        Return _Command.ExecuteReader(CommandBehavior.CloseConnection)
    End Function

    ''' <summary>
    ''' Sends Name and sqlViewId to SQLView_CheckName and turns the procedure's RETURN value into a
    ''' Boolean. CBool gives False for 0 and True for any other integer, for example 1 or -1.
    ''' </summary>
    Public Overrides Function CheckName(sqlViewId As Integer, Name As String) As Boolean

        Dim connection As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
        Dim command As New Microsoft.Data.SqlClient.SqlCommand("SQLView_CheckName", connection)

        command.Parameters.Add("@SQLViewId", SqlDbType.Int).Value = sqlViewId
        command.Parameters.Add("@Name", SqlDbType.NVarChar, 255).Value = Name
        command.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue

        command.CommandType = CommandType.StoredProcedure

        Try
            connection.Open()
            command.ExecuteNonQuery()
        Finally
            connection.Close()
            connection.Dispose()
        End Try
        ' As in Save, the return parameter is read after the connection has been closed and
        ' disposed.
        Dim returnValue As Boolean = CBool(command.Parameters("@ReturnId").Value)

        Return returnValue
    End Function

    ''' <summary>
    ''' Makes the stored views for one parent equal to sqlViewList: stored rows whose SQLViewId is
    ''' absent from the list are deleted, then every list item is saved. Example: stored ids are 3
    ''' and 5, and the list holds ids 5 and 0; 3 is deleted, then 5 and the item with id 0 are
    ''' saved. Passing Nothing deletes every stored view for the parent and saves none.
    ''' </summary>
    Public Overrides Sub SaveList(sqlViewList As GartaNiaObjectList(Of Model.SQLView), tableId As Enums.TableId, recordId As Integer)
        ' The old set is loaded before any list item is changed, so the comparison sees the
        ' database as it was at the start of the call.
        Dim oldList As GartaNiaObjectList(Of Model.SQLView) = LoadByParent(tableId, recordId)

        If sqlViewList IsNot Nothing Then
            ' Every item is stamped with this parent's tableId and recordId, so Save writes it
            ' under this parent whatever values it held before.
            For Each sqlView As Model.SQLView In sqlViewList
                sqlView.TableId = tableId
                sqlView.RecordId = recordId
            Next
        End If

        If oldList IsNot Nothing AndAlso oldList.Count > 0 Then
            For Each oldsqlView As Model.SQLView In oldList
                ' Deletion runs before any Save and goes through the model object's own Delete,
                ' not this provider's Delete method; matching is by SQLViewId alone.
                If Not IsSQLViewInList(sqlViewList, oldsqlView) Then oldsqlView.Delete()
            Next
        End If

        If sqlViewList IsNot Nothing Then
            For Each sqlView As Model.SQLView In sqlViewList
                ' Save's return value is discarded, so SaveList does not write the returned
                ' integer back into the items.
                Save(sqlView)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Linear scan by SQLViewId. A Nothing or empty list returns False, which makes SaveList treat
    ''' every old view as removed.
    ''' </summary>
    Private Function IsSQLViewInList(sqlViewList As GartaNiaObjectList(Of Model.SQLView), sqlView As Model.SQLView) As Boolean
        If sqlViewList Is Nothing OrElse sqlViewList.Count = 0 Then
            Return False
        End If

        For Each sqlVW As Model.SQLView In sqlViewList
            If sqlVW.SQLViewId = sqlView.SQLViewId Then Return True
        Next

        Return False
    End Function

#End Region

End Class
End Namespace
