' Stores and reads workflow form data records through SQL Server stored procedures, one procedure
' per operation: checking a name within a parent, deleting, loading by id, moving to a new parent,
' saving, and asking for the next form id. Each public method opens its own connection from the
' provider's connection string, runs one procedure, and reads the integer return value where one
' is declared. Loading goes through FormDataLoadById_DR, whose reader closes its connection when
' the reader is closed, wrapped in the private FormDataLoadById class; FillProperties then copies
' the row onto a FormData object. Save writes the record first and then saves its parts, so the
' parts can use the id just returned.
Imports GartaNia.Fundamentals.Model.Providers.Database
Imports Microsoft.Data.SqlClient


Namespace Model.Providers.Database
Public Class FormData
    Inherits Providers.FormData


    Public Sub New(provider As Provider)
        MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' Gives the inherited Provider back as this namespace's Provider type, so ConnectionString,
    ''' UserId and Part can be reached. The conversion is implicit, so it depends on the constructor
    ''' having been given a database Provider.
    ''' </summary>
    Private ReadOnly Property DatabaseProvider As Provider
        Get
            Return Provider
        End Get
    End Property

    ''' <summary>
    '''   Determines whether as formdata contained in a parent can be saved with an optional name.
    ''' </summary>
    ''' <returns>false = exist</returns>
    Public Overrides Function CheckName(formDataId As Integer, parentId As Integer, parentType As Enums.NodeType, name As String, copyPrompt As String, ByRef candidateName As String) As Boolean
        ' The procedure's integer return value is read as a Boolean once the connection has
        ' closed. By the summary above, False means the name already exists. Only the id, parent
        ' and name are sent to the procedure.
        Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
        Dim Command As New SqlCommand("FormData_CheckName", connection)
        Command.Parameters.Add("@formDataId", SqlDbType.Int).Value = formDataId
        Command.Parameters.Add("@parentId", SqlDbType.Int).Value = parentId
        ' The NodeType enum value is sent as its underlying integer.
        Command.Parameters.Add("@parentType", SqlDbType.Int).Value = parentType
        Command.Parameters.Add("@name", SqlDbType.NVarChar, 255).Value = name
        ' @ReturnId is bound to the procedure's RETURN value, which is filled only after execution
        ' completes, so it is read after ExecuteNonQuery and not before.
        Command.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
        Command.CommandType = CommandType.StoredProcedure
        connection.Open()
        Try
            Command.ExecuteNonQuery()
        Finally
            connection.Close()
        End Try
        ' A return of 0 converts to False and any non-zero value converts to True.
        Dim result As Boolean = Command.Parameters("@ReturnId").Value
        connection.Dispose()
        Return result
    End Function

    ''' <summary>
    ''' Runs FormData_DeleteById for the given id and returns nothing, so whether an unknown id
    ''' counts as an error is left to the procedure.
    ''' </summary>
    Public Overrides Sub Delete(formDataId As Integer)
        Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
        Dim Command As New SqlCommand("FormData_DeleteById", connection)
        Command.Parameters.Add("@formDataId", SqlDbType.Int).Value = formDataId
        Command.CommandType = CommandType.StoredProcedure
        connection.Open()
        Try
            Command.ExecuteNonQuery()
        Finally
            connection.Close()
        End Try
    End Sub


    ''' <summary>
    ''' Returns Nothing when the procedure yields no row, because result is assigned only inside the
    ''' dr.Read branch. When isLoadParts is True, the parts are loaded through the part provider for
    ''' the loaded FormDataId with TableId.FormData, so the row must be filled before that call.
    ''' </summary>
    Public Overrides Function LoadById(formDataId As Integer, isLoadParts As Boolean) As GartaNia.Fundamentals.Model.WFForm.FormData
        Dim result As GartaNia.Fundamentals.Model.WFForm.FormData
        Dim dr As FormDataLoadById
        Try
            ' If FormDataLoadById_DR throws, dr stays Nothing and the Finally block skips Close.
            ' Otherwise dr.Close is what releases the connection, because the reader was opened
            ' with CloseConnection.
            dr = New FormDataLoadById(FormDataLoadById_DR(formDataId))
            If dr.Read Then
                result = New GartaNia.Fundamentals.Model.WFForm.FormData(DatabaseProvider)
                FillProperties(result, dr)
                If isLoadParts Then
                    result.PartList = Provider.Part.LoadByParent(result.FormDataId, Enums.TableId.FormData, False, False)
                End If
            End If
        Finally
            If Not dr Is Nothing Then
                dr.Close()
            End If
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Copies one row onto the object. The display names are not read from the row: each one is
    ''' looked up through UserInformation.LoadById from the stored user id and login name, which
    ''' adds two more calls per loaded record.
    ''' </summary>
    Private Sub FillProperties(objectData As GartaNia.Fundamentals.Model.WFForm.FormData, dr As FormDataLoadById)
        objectData.FormDataId = dr.FormDataId
        objectData.FileId = dr.FileId
        objectData.Name = dr.Name
        objectData.Created = dr.Created
        objectData.CreatedBy = dr.CreatedBy
        objectData.CreatedBy_Name = dr.CreatedBy_Name
        objectData.CreatedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.CreatedBy, dr.CreatedBy_Name).DisplayName
        objectData.LastEdited = dr.LastEdited
        objectData.LastEditedBy = dr.LastEditedBy
        objectData.LastEditedBy_Name = dr.LastEditedBy_Name
        objectData.LastEditedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.LastEditedBy, dr.LastEditedBy_Name).DisplayName
        objectData.ParentId = dr.ParentId
        objectData.ParentType = dr.ParentType
        objectData.CustomData = dr.CustomData
        objectData.FormId = dr.FormId
    End Sub

    ''' <summary>
    ''' The caller owns the returned reader. CommandBehavior.CloseConnection ties the connection's
    ''' lifetime to the reader, so the connection is freed only when the reader is closed.
    ''' </summary>
    Private Function FormDataLoadById_DR(formDataId As Integer) As SqlDataReader
        Dim sqlConnection As New SqlConnection(DatabaseProvider.ConnectionString)
        Dim sqlCommand As New SqlCommand("FormData_LoadById", sqlConnection)
        With sqlCommand.Parameters
            .Add("@formDataId", SqlDbType.Int).Value = formDataId
        End With
        sqlCommand.CommandType = CommandType.StoredProcedure
        sqlConnection.Open()
        Return sqlCommand.ExecuteReader(CommandBehavior.CloseConnection)
    End Function

    Public Overrides Sub Move(moveToId As Integer, moveToNodeType As Enums.NodeType, formDataId As Integer)
        Dim sqlConnection As New SqlConnection(DatabaseProvider.ConnectionString)
        Dim sqlCommand As New SqlCommand("FormData_Move", sqlConnection)
        sqlCommand.Parameters.Add("@FormDataId", SqlDbType.Int).Value = formDataId
        sqlCommand.Parameters.Add("@NewParentId", SqlDbType.Int).Value = moveToId
        sqlCommand.Parameters.Add("@NewParentType", SqlDbType.Int).Value = CInt(moveToNodeType)
        sqlCommand.CommandType = CommandType.StoredProcedure
        sqlConnection.Open()
        Try
            sqlCommand.ExecuteNonQuery()
        Finally
            sqlConnection.Close()
        End Try
    End Sub

    ''' <summary>
    ''' FormDataId is sent as it stands, and the procedure's return value becomes the record's id.
    ''' The current UserId is sent as both CreatedBy and LastEditedBy, so whether an update keeps
    ''' the original creator is up to the procedure.
    ''' </summary>
    Public Overrides Function Save(formData As GartaNia.Fundamentals.Model.WFForm.FormData) As Integer
        Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
        Dim Command As New SqlCommand("FormData_Save", connection)
        With Command.Parameters
            .Add("@formDataId", SqlDbType.Int).Value = formData.FormDataId
            .Add("@Name", SqlDbType.NVarChar, 255).Value = formData.Name
            .Add("@ParentId", SqlDbType.Int).Value = formData.ParentId
            .Add("@ParentType", SqlDbType.Int).Value = formData.ParentType
            .Add("@CreatedBy", SqlDbType.Int).Value = DatabaseProvider.UserId
            .Add("@LastEditedBy", SqlDbType.Int).Value = DatabaseProvider.UserId
            ' Characters not allowed in XML are stripped before the text is typed as Xml, because
            ' SQL Server rejects malformed values for that type.
            .Add("@customData", SqlDbType.Xml).Value = Functions.String.RemoveIllegalXMLChars(formData.CustomData)
            .Add("@FormId", SqlDbType.Int).Value = formData.FormId
            .Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
        End With
        Command.CommandType = CommandType.StoredProcedure
        connection.Open()
        Try
            Command.ExecuteNonQuery()
        Finally
            connection.Close()
        End Try
        ' The id is written back before the parts are saved. SaveList receives this same formData
        ' object, so moving this line below the next one would save the parts against the old id.
        formData.FormDataId = Command.Parameters("@ReturnId").Value
        ' Part is cast to the database Part provider to reach SaveList, which is called with
        ' NoCopy.
        CType(DatabaseProvider.Part, Global.GartaNia.Fundamentals.Model.Providers.Database.Part).SaveList(formData, 0, 0, GartaNia.Fundamentals.Model.Part.Part.CopyPartsFromDocumentToParentFile.NoCopy, True, True, Integer.MinValue)
        Return formData.FormDataId
    End Function

    ''' <summary>
    ''' Asks FormData_GetNextFormId which form follows currentFormId for this record, given its form
    ''' and custom data, and passes the procedure's integer return value straight back.
    ''' </summary>
    Public Overrides Function GetNextFormId(formDataId As Integer, formId As Integer, currentFormId As Integer, customData As String) As Integer
        Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
        Dim Command As New SqlCommand("FormData_GetNextFormId", connection)
        With Command.Parameters
            .Add("@formDataId", SqlDbType.Int).Value = formDataId
            .Add("@formId", SqlDbType.Int).Value = formId
            .Add("@currentFormId", SqlDbType.Int).Value = currentFormId
            ' Unlike Save, the custom data here is sent as NVarChar, after illegal XML characters
            ' are removed by the StringHelperFunctions helper.
            .Add("@customData", SqlDbType.NVarChar).Value = GartaNia.StringHelperFunctions.String.RemoveIllegalXMLChars(customData)
            .Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
        End With
        Command.CommandType = CommandType.StoredProcedure
        connection.Open()
        Try
            Command.ExecuteNonQuery()
        Finally
            connection.Close()
        End Try
        Return Command.Parameters("@ReturnId").Value
    End Function


    ''' <summary>
    ''' Reader wrapper for FormData_LoadById. The GetOrdinal override stores each column's position
    ''' by name, and each property reads the current row at that stored position through
    ''' GartaNiaDB's typed getters.
    ''' </summary>
    Private Class FormDataLoadById
        Inherits Provider.StoredProcedureWrapperBase

        Public Sub New(dataReader As SqlDataReader)
            MyBase.New(dataReader)
        End Sub

        ''' <summary>
        ''' The fields hold column ordinals, not column values, which is why all of them are Int32,
        ''' even for Name, Created and CustomData.
        ''' </summary>
        Private _FormDataId As Int32
        Private _ParentId As Int32
        Private _ParentType As Int32
        Private _Name As Int32
        Private _Created As Int32
        Private _CreatedBy As Int32
        Private _CreatedBy_Name As Int32
        Private _LastEdited As Int32
        Private _LastEditedBy As Int32
        Private _LastEditedBy_Name As Int32
        Private _CustomData As Int32
        Private _FileId As Int32
        Private _FormId As Int32

        ''' <summary>
        ''' The names must match the procedure's result columns exactly, so renaming a column in the
        ''' procedure breaks this lookup.
        ''' </summary>
        Protected Overrides Sub GetOrdinal()
            _FormDataId = GartaNiaDB.SQLDataReader.GetOrdinal("FormDataId")
            _ParentId = GartaNiaDB.SQLDataReader.GetOrdinal("ParentId")
            _ParentType = GartaNiaDB.SQLDataReader.GetOrdinal("ParentType")
            _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
            _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
            _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
            _CreatedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy_Name")
            _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
            _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
            _LastEditedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy_Name")
            _CustomData = GartaNiaDB.SQLDataReader.GetOrdinal("CustomData")
            _FileId = GartaNiaDB.SQLDataReader.GetOrdinal("FileId")
            _FormId = GartaNiaDB.SQLDataReader.GetOrdinal("FormId")
        End Sub

        ''' <summary>
        ''' Each getter reads the current row, so these properties give meaningful values only after
        ''' Read has returned True.
        ''' </summary>
        ReadOnly Property FormDataId As Integer
            Get
                Return GartaNiaDB.GetInteger(_FormDataId)
            End Get
        End Property

        ReadOnly Property ParentId As Integer
            Get
                Return GartaNiaDB.GetInteger(_ParentId)
            End Get
        End Property

        ReadOnly Property ParentType As Integer
            Get
                Return GartaNiaDB.GetInteger(_ParentType)
            End Get
        End Property

        ReadOnly Property Name As String
            Get
                Return GartaNiaDB.GetString(_Name)
            End Get
        End Property

        ReadOnly Property Created As DateTime
            Get
                Return GartaNiaDB.GetDateTime(_Created)
            End Get
        End Property

        ReadOnly Property CreatedBy As Integer
            Get
                Return GartaNiaDB.GetInteger(_CreatedBy)
            End Get
        End Property

        ReadOnly Property CreatedBy_Name As String
            Get
                Return GartaNiaDB.GetString(_CreatedBy_Name)
            End Get
        End Property

        ReadOnly Property LastEdited As DateTime
            Get
                Return GartaNiaDB.GetDateTime(_LastEdited)
            End Get
        End Property

        ReadOnly Property LastEditedBy As Integer
            Get
                Return GartaNiaDB.GetInteger(_LastEditedBy)
            End Get
        End Property

        ReadOnly Property LastEditedBy_Name As String
            Get
                Return GartaNiaDB.GetString(_LastEditedBy_Name)
            End Get
        End Property

        ReadOnly Property CustomData As String
            Get
                Return GartaNiaDB.GetString(_CustomData)
            End Get
        End Property

        ReadOnly Property FileId As Integer
            Get
                Return GartaNiaDB.GetInteger(_FileId)
            End Get
        End Property

        ReadOnly Property FormId As Integer
            Get
                Return GartaNiaDB.GetInteger(_FormId)
            End Get
        End Property

    End Class

End Class
End Namespace
