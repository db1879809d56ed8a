' Persists form skins in SQL Server through stored procedures, each run on a connection opened for
' that call. Saving turns the skin's TabControl into an XML string, and loading turns it back with
' TabControl.FromXmlString, skipping that step when the stored text is empty. Both load methods
' follow one path: a private _DR helper opens a reader, a nested wrapper looks up column
' positions, and a FillProperties overload copies each row into a new skin. Save, IsUsed, Delete,
' CheckName and LoadDefault read a single value from the procedure's return value. Each method
' with a Catch block rethrows failures as a plain Exception that keeps the message and holds the
' original as InnerException.
Imports GartaNiaDB
Imports Microsoft.Data.SqlClient

Namespace Model.Providers.Database
    ''' <summary>
    ''' DatabaseProvider returns the inherited Provider typed as the database provider, so its
    ''' ConnectionString is available to every call here.
    ''' </summary>
    Public Class MetaFormSkin
        Inherits Model.Providers.MetaFormSkin

        Public Sub New(provider As Model.Providers.Database.Provider)
            MyBase.New(provider)
        End Sub

        Private ReadOnly Property DatabaseProvider() As Model.Providers.Database.Provider
            Get
                Return Me.Provider
            End Get
        End Property

        ''' <summary>
        ''' Returns the integer the save procedure returns. metaFormSkin.TabControl must not be
        ''' Nothing, because ToXmlString is called on it without a check.
        ''' </summary>
        Public Overrides Function Save(metaFormSkin As Model.MetaFormSkin) As Integer
            Dim metaFormSkinId As Integer
            Dim cn As New SqlConnection(Me.DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("MetaFormSkin_Save", cn)
            Try
                With cmd.Parameters
                    .Add("@MetaFormSkinId", SqlDbType.Int).Value = metaFormSkin.Id
                    .Add("@Name", SqlDbType.NVarChar, 255).Value = metaFormSkin.Name
                    ' The XML text goes in an Xml-typed parameter, so SQL Server parses it and
                    ' rejects text that is not well-formed XML.
                    .Add("@TabControl", SqlDbType.Xml).Value = metaFormSkin.TabControl.ToXmlString()
                    .Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
                End With
                cmd.CommandType = CommandType.StoredProcedure
                cn.Open()
                cmd.ExecuteNonQuery()
                metaFormSkinId = CInt(cmd.Parameters("@ReturnId").Value)
            Catch ex As Exception
                ' Rewrapping changes the exception type to System.Exception, so callers that catch
                ' SqlException by type will not match. The original error is still in
                ' InnerException.
                Throw New Exception(ex.Message, ex)
            Finally
                If (Not cn Is Nothing) Then cn.Close()
            End Try
            Return metaFormSkinId
        End Function

        ''' <summary>
        ''' CBool maps the procedure's integer return value to True for any nonzero value and to
        ''' False for 0. For example, 3 gives True.
        ''' </summary>
        Public Overrides Function IsUsed(metaFormSkinId As Integer) As Boolean
            Dim used As Boolean
            Dim cn As New SqlConnection(Me.DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("MetaFormSkin_IsUsed", cn)
            Try
                With cmd.Parameters
                    .Add("@MetaFormSkinId", SqlDbType.Int).Value = metaFormSkinId
                    .Add("@Return", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
                End With
                cmd.CommandType = CommandType.StoredProcedure
                cn.Open()
                cmd.ExecuteNonQuery()
                used = CBool(cmd.Parameters("@Return").Value)
            Catch ex As Exception
                Throw New Exception(ex.Message, ex)
            Finally
                If (Not cn Is Nothing) Then cn.Close()
            End Try
            Return used
        End Function

        Public Overrides Sub ApplyToMetaForms(metaFormIdList As String, metaFormSkinId As Integer)

            Dim cn As New SqlConnection(Me.DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("MetaFormSkin_ApplyToMetaForms", cn)
            Try
                With cmd.Parameters
                    ' Size -1 makes SqlClient send nvarchar(max), so a long id list is not cut at
                    ' a fixed length. The whole list travels as one string and is interpreted by
                    ' the procedure.
                    .Add("@MetaFormIdList", SqlDbType.NVarChar, -1).Value = metaFormIdList
                    .Add("@MetaFormSkinId", SqlDbType.Int).Value = metaFormSkinId
                End With
                cmd.CommandType = CommandType.StoredProcedure
                cn.Open()
                cmd.ExecuteNonQuery()
            Catch ex As Exception
                Throw New Exception(ex.Message, ex)
            Finally
                If (Not cn Is Nothing) Then cn.Close()
            End Try

        End Sub

        ''' <summary>
        ''' Returns the integer the delete procedure returns, read from the ReturnValue parameter
        ''' after ExecuteNonQuery. Failures are rewrapped like the other methods.
        ''' </summary>
        Public Overrides Function Delete(metaFormSkinId As Integer) As Integer
            Dim reportId As Integer
            Dim cn As New SqlConnection(Me.DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("MetaFormSkin_Delete", cn)
            Try
                With cmd.Parameters
                    .Add("@MetaFormSkinId", SqlDbType.Int).Value = metaFormSkinId
                    .Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
                End With
                cmd.CommandType = CommandType.StoredProcedure
                cn.Open()
                cmd.ExecuteNonQuery()
                reportId = CInt(cmd.Parameters("@ReturnId").Value)
            Catch ex As Exception
                Throw New Exception(ex.Message, ex)
            Finally
                If (Not cn Is Nothing) Then cn.Close()
            End Try
            Return reportId
        End Function

        ''' <summary>
        ''' Returns the procedure's return value as a Boolean. There is no Catch block here, so errors
        ''' reach the caller unwrapped, unlike the other methods of this class. The return value is
        ''' still readable after Close, because it is filled in once ExecuteNonQuery completes.
        ''' </summary>
        Public Overrides Function CheckName(id As Integer, name As String) As Boolean
            Dim result As Boolean
            Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("MetaFormSkin_CheckName", cn)
            With cmd.Parameters
                .Add("@MetaFormSkinId", SqlDbType.Int).Value = id
                .Add("@Name", SqlDbType.NVarChar, 255).Value = name
                .Add("@ReturnResult", SqlDbType.Bit).Direction = ParameterDirection.ReturnValue
            End With
            cmd.CommandType = CommandType.StoredProcedure
            Try
                cn.Open()
                cmd.ExecuteNonQuery()
                cn.Close()
                result = CBool(cmd.Parameters("@ReturnResult").Value)
            Finally
                ' Dispose runs even when Open or ExecuteNonQuery throws, so the connection is
                ' released on every path. After the explicit Close on success, it has nothing
                ' further to close.
                cn.Dispose()
            End Try
            Return result
        End Function

        ''' <summary>
        ''' Returns an empty list when the procedure yields no rows. One new skin is built per row,
        ''' in the order the procedure returns them.
        ''' </summary>
        Public Overrides Function LoadAll() As GartaNiaObjectList(Of Model.MetaFormSkin)
            Dim metaFormSkins As New GartaNiaObjectList(Of Model.MetaFormSkin)
            Dim dr As MetaFormSkinLoadAll = Nothing
            Try
                dr = New MetaFormSkinLoadAll(MetaFormSkinLoadAll_DR())
                Dim result As Model.MetaFormSkin
                'read from datareader
                While dr.Read
                    result = New Model.MetaFormSkin(DatabaseProvider)
                    FillProperties(result, dr)
                    metaFormSkins.Add(result)
                End While
            Finally
                If (Not dr Is Nothing) Then dr.Close()
            End Try
            Return metaFormSkins
        End Function

        ''' <summary>
        ''' Returns Nothing when no skin has the given id. Only the first row is read.
        ''' </summary>
        Public Overrides Function LoadById(metaFormSkinId As Integer) As Model.MetaFormSkin
            Dim metaFormSkin As Model.MetaFormSkin = Nothing
            Dim dr As MetaFormSkinLoadById = Nothing
            Try
                dr = New MetaFormSkinLoadById(MetaFormSkinLoadById_DR(metaFormSkinId))
                'read from datareader
                If (dr.Read()) Then
                    metaFormSkin = New Model.MetaFormSkin(DatabaseProvider)
                    FillProperties(metaFormSkin, dr)
                End If
            Finally
                ' dr stays Nothing if the _DR call throws. The check keeps the Finally block from
                ' raising a second error over the first.
                If (Not dr Is Nothing) Then dr.Close()
            End Try
            Return metaFormSkin
        End Function

        ''' <summary>
        ''' The two overloads differ only by wrapper type, because each wrapper declares its own
        ''' typed properties. Both must be changed together when a column is added.
        ''' </summary>
        Private Overloads Sub FillProperties(objectData As Model.MetaFormSkin, dr As MetaFormSkinLoadAll)

            With objectData
                .Id = dr.MetaFormSkinId
                .Name = dr.Name
                ' When the column text is Nothing or empty, TabControl keeps whatever the
                ' MetaFormSkin constructor gave it, instead of being parsed from an empty string.
                If Not String.IsNullOrEmpty(dr.TabControl) Then
                    .TabControl = Model.Designer.TabControl.FromXmlString(Me.Provider, dr.TabControl)
                End If
                .IsPredefined = dr.IsPredefined
                .IsDefault = dr.IsDefault
            End With

        End Sub

        Private Overloads Sub FillProperties(objectData As Model.MetaFormSkin, dr As MetaFormSkinLoadById)

            With objectData
                .Id = dr.MetaFormSkinId
                .Name = dr.Name
                If Not String.IsNullOrEmpty(dr.TabControl) Then
                    .TabControl = Model.Designer.TabControl.FromXmlString(Me.Provider, dr.TabControl)
                End If
                .IsPredefined = dr.IsPredefined
                .IsDefault = dr.IsDefault
            End With

        End Sub

        ''' <summary>
        ''' Sends only the id to the procedure. Skins already loaded in memory keep their old
        ''' IsDefault flags until they are loaded again.
        ''' </summary>
        Public Overrides Sub SetAsDefault(metaFormSkinId As Integer)
            Dim cn As New SqlConnection(Me.DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("MetaFormSkin_SetAsDefault", cn)
            Try
                cmd.Parameters.Add("@MetaFormSkinId", SqlDbType.Int).Value = metaFormSkinId
                cmd.CommandType = CommandType.StoredProcedure
                cn.Open()
                cmd.ExecuteNonQuery()
            Catch ex As Exception
                Throw New Exception(ex.Message, ex)
            Finally
                If (Not cn Is Nothing) Then cn.Close()
            End Try

        End Sub

        ''' <summary>
        ''' Returns the id the procedure gives as its return value, not a loaded skin. Pass that id
        ''' to LoadById to get the object.
        ''' </summary>
        Public Overrides Function LoadDefault() As Integer
            Dim defaultId As Integer
            Dim cn As New SqlConnection(Me.DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("MetaFormSkin_LoadDefault", cn)
            Try
                cmd.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
                cmd.CommandType = CommandType.StoredProcedure
                cn.Open()
                cmd.ExecuteNonQuery()
                defaultId = CInt(cmd.Parameters("@ReturnId").Value)
            Catch ex As Exception
                Throw New Exception(ex.Message, ex)
            Finally
                If (Not cn Is Nothing) Then cn.Close()
            End Try
            Return defaultId
        End Function

        ''' <summary>
        ''' Open sits before Try, so a failed Open leaves nothing to close. If ExecuteReader throws,
        ''' the connection is closed and the error rethrown. On success,
        ''' CommandBehavior.CloseConnection ties the connection to the reader, which closes it when
        ''' the reader is closed.
        ''' </summary>
        Private Function MetaFormSkinLoadAll_DR() As SqlDataReader
            Dim cn As New SqlConnection(Me.DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("MetaFormSkin_LoadAll", cn)
            cmd.CommandType = CommandType.StoredProcedure
            cn.Open()
            Try
                Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                cn.Close()
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Follows the same ownership rule as MetaFormSkinLoadAll_DR, with the skin id as the only
        ''' parameter.
        ''' </summary>
        Private Function MetaFormSkinLoadById_DR(metaFormSkinId As Integer) As SqlDataReader
            Dim cn As New SqlConnection(Me.DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("MetaFormSkin_LoadById", cn)
            cmd.Parameters.Add("@metaFormSkinId", SqlDbType.Int).Value = metaFormSkinId
            cmd.CommandType = CommandType.StoredProcedure
            cn.Open()
            Try
                Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                cn.Close()
                Throw
            End Try
        End Function

        ''' <summary>
        ''' The Integer fields are column positions looked up by name in GetOrdinal, which lets the
        ''' getters read the current row by position.
        ''' </summary>
        Private Class MetaFormSkinLoadAll
            Inherits Model.Providers.Database.Provider.StoredProcedureWrapperBase

            'Column ordinals
            Private _MetaFormSkinId As Integer
            Private _Name As Integer
            Private _TabControl As Integer
            Private _IsPredefined As Integer
            Private _IsDefault As Integer

            'Initializes a new instance of the MetaFormSkinLoadAll class.
            Public Sub New(dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ' Gets column numbers from the datareader for the columns of the stored procedure.
            Protected Overrides Sub GetOrdinal()
                ' SqlDataReader.GetOrdinal throws IndexOutOfRangeException when a named column is
                ' absent from the procedure's result, so these names must match the result set.
                _MetaFormSkinId = SQLDataReader.GetOrdinal("MetaFormSkinId")
                _Name = SQLDataReader.GetOrdinal("Name")
                _TabControl = SQLDataReader.GetOrdinal("TabControl")
                _IsPredefined = SQLDataReader.GetOrdinal("IsPredefined")
                _IsDefault = SQLDataReader.GetOrdinal("IsDefault")
            End Sub

            'Gets the MetaFormSkinId column.
            'Key
            'DataType:System.Int32
            Public ReadOnly Property MetaFormSkinId() As Integer
                Get
                    Return GetInteger(_MetaFormSkinId)
                End Get
            End Property

            'Gets the Name column.
            'DataType:System.String
            Public ReadOnly Property Name() As String
                Get
                    Return GetString(_Name)
                End Get
            End Property

            'Gets the TabControl column.
            'DataType:System.String
            Public ReadOnly Property TabControl() As String
                Get
                    ' Returns the stored XML as plain text. FillProperties decides whether to
                    ' parse it, based on whether it is empty.
                    Return GetString(_TabControl)
                End Get
            End Property

            'Gets the IsPredefined column.
            'DataType:System.Boolean
            Public ReadOnly Property IsPredefined() As Boolean
                Get
                    Return GetBoolean(_IsPredefined)
                End Get
            End Property

            'Gets the IsDefault column.
            'DataType:System.Boolean
            Public ReadOnly Property IsDefault() As Boolean
                Get
                    Return GetBoolean(_IsDefault)
                End Get
            End Property

        End Class

        ''' <summary>
        ''' Has the same five columns as MetaFormSkinLoadAll. It is a separate class so that
        ''' FillProperties can overload on it.
        ''' </summary>
        Private Class MetaFormSkinLoadById
            Inherits Model.Providers.Database.Provider.StoredProcedureWrapperBase

            'Column ordinals
            Private _MetaFormSkinId As Integer
            Private _Name As Integer
            Private _TabControl As Integer
            Private _IsPredefined As Integer
            Private _IsDefault As Integer

            'Initializes a new instance of the MetaFormSkinLoadById class.
            Public Sub New(dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ' Gets column numbers from the datareader for the columns of the stored procedure.
            Protected Overrides Sub GetOrdinal()
                _MetaFormSkinId = SQLDataReader.GetOrdinal("MetaFormSkinId")
                _Name = SQLDataReader.GetOrdinal("Name")
                _TabControl = SQLDataReader.GetOrdinal("TabControl")
                _IsPredefined = SQLDataReader.GetOrdinal("IsPredefined")
                _IsDefault = SQLDataReader.GetOrdinal("IsDefault")
            End Sub

            'Gets the MetaFormSkinId column.
            'Key
            'DataType:System.Int32
            Public ReadOnly Property MetaFormSkinId() As Integer
                Get
                    Return GetInteger(_MetaFormSkinId)
                End Get
            End Property

            'Gets the Name column.
            'DataType:System.String
            Public ReadOnly Property Name() As String
                Get
                    Return GetString(_Name)
                End Get
            End Property

            'Gets the TabControl column.
            'DataType:System.String
            Public ReadOnly Property TabControl() As String
                Get
                    Return GetString(_TabControl)
                End Get
            End Property

            'Gets the IsPredefined column.
            'DataType:System.Boolean
            Public ReadOnly Property IsPredefined() As Boolean
                Get
                    Return GetBoolean(_IsPredefined)
                End Get
            End Property

            'Gets the IsDefault column.
            'DataType:System.Boolean
            Public ReadOnly Property IsDefault() As Boolean
                Get
                    Return GetBoolean(_IsDefault)
                End Get
            End Property

        End Class

    End Class

End Namespace
