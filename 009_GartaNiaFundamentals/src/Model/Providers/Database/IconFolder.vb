' Stores and loads icon folders in SQL Server through stored procedures, opening a new
' SqlConnection per call from the provider's connection string. LoadById and LoadByParentId each
' pair three parts: a helper that opens the reader, a private wrapper that resolves IconFolderId,
' Name and ParentId by ordinal, and a FillProperties overload. That overload copies a row into a
' Model.Icon.IconFolder bound to the same provider. Folders are linked to a parent through
' ParentId, which LoadByParentId uses to list a folder's children. CheckName, InUse and Save read
' the procedure's RETURN value, and Save writes the returned id back onto the folder passed in.
Imports GartaNia.Fundamentals.Model.Icon

Namespace Model.Providers.Database
    Public Class IconFolder

        Inherits Providers.Icon.IconFolder

        Public Sub New(ByVal provider As Providers.Database.Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' Narrows the inherited Provider to the database provider for its ConnectionString; CType
        ''' throws InvalidCastException if Provider holds another provider type.
        ''' </summary>
        Private ReadOnly Property DatabaseProvider() As Providers.Database.Provider
            Get
                Return CType(Provider, Providers.Database.Provider)
            End Get
        End Property

        ''' <summary>
        ''' Passes the folder id, name and parent id to IconFolder_CheckName and turns its RETURN
        ''' value into a Boolean, with nonzero meaning True; the value is read before Finally closes
        ''' the connection.
        ''' </summary>
        Public Overrides Function CheckName(ByVal iconFolderId As Integer, ByVal name As String, ByVal parentId As Integer) As Boolean
            Dim cn As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim cm As New Microsoft.Data.SqlClient.SqlCommand("IconFolder_CheckName", cn)

            Try
                cm.Parameters.Add("@IconFolderId", Data.SqlDbType.Int).Value = iconFolderId
                cm.Parameters.Add("@Name", Data.SqlDbType.NVarChar, 50).Value = name
                cm.Parameters.Add("@ParentId", Data.SqlDbType.Int).Value = parentId
                cm.Parameters.Add("@ReturnResult", Data.SqlDbType.Bit).Direction = Data.ParameterDirection.ReturnValue
                cm.CommandType = Data.CommandType.StoredProcedure

                cn.Open()
                cm.ExecuteNonQuery()

                Return CType(cm.Parameters("@ReturnResult").Value, Boolean)
            Finally
                cn.Close()
            End Try
        End Function

#Region " LoadById "

        ''' <summary>
        ''' Returns the folder with iconFolderId, or Nothing when no row comes back; only the first
        ''' row is used.
        ''' </summary>
        Public Overrides Function LoadById(ByVal iconFolderId As Integer) As Model.Icon.IconFolder
            Dim iconFolder As Model.Icon.IconFolder = Nothing
            Dim dr As IconFolder_LoadById = Nothing

            Try
                dr = New IconFolder_LoadById(IconFolder_LoadById_DR(iconFolderId))
                If dr.Read Then

                    iconFolder = New Model.Icon.IconFolder(Me.DatabaseProvider)
                    Me.FillProperties(iconFolder, dr)

                End If
            Finally
                If dr IsNot Nothing Then dr.Close()
            End Try

            Return iconFolder
        End Function

        Private Sub FillProperties(ByVal ObjectData As Model.Icon.IconFolder, ByVal dr As IconFolder_LoadById)

            ObjectData.IconFolderId = dr.IconFolderId
            ObjectData.Name = dr.Name
            ObjectData.ParentId = dr.ParentId

        End Sub

        Private Function IconFolder_LoadById_DR(ByVal iconFolderId As Integer) As Microsoft.Data.SqlClient.SqlDataReader

            Dim cn As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim cm As New Microsoft.Data.SqlClient.SqlCommand("IconFolder_LoadById", cn)

            cm.Parameters.Add("@IconFolderId", Data.SqlDbType.Int).Value = iconFolderId

            cm.CommandType = System.Data.CommandType.StoredProcedure
            cn.Open()

            ' If ExecuteReader throws, no reader exists to close the connection through
            ' CloseConnection, so the connection is closed here before the bare Throw rethrows the
            ' original exception.
            Try
                Return cm.ExecuteReader(System.Data.CommandBehavior.CloseConnection)
            Catch
                cn.Close()
                Throw
            End Try

        End Function

        ''' <summary>
        ''' The Integer fields are column ordinals resolved by name in GetOrdinal, and the getters
        ''' read the current row through them; a missing column name makes GetOrdinal throw
        ''' IndexOutOfRangeException.
        ''' </summary>
        Private Class IconFolder_LoadById
            Inherits Providers.Database.Provider.StoredProcedureWrapperBase

            Private _IconFolderId As Integer
            Private _Name As Integer
            Private _ParentId As Integer

            Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            Protected Overrides Sub GetOrdinal()
                _IconFolderId = GartaNiaDB.SQLDataReader.GetOrdinal("IconFolderId")
                _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
                _ParentId = GartaNiaDB.SQLDataReader.GetOrdinal("ParentId")
            End Sub

            Public ReadOnly Property IconFolderId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_IconFolderId)
                End Get
            End Property

            Public ReadOnly Property Name() As String
                Get
                    Return GartaNiaDB.GetString(_Name)
                End Get
            End Property

            Public ReadOnly Property ParentId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ParentId)
                End Get
            End Property

        End Class

#End Region

#Region " LoadByParentId "

        ''' <summary>
        ''' Lists the folders whose ParentId equals parentId; a folder with no children, or an
        ''' unknown id, yields an empty list rather than Nothing.
        ''' </summary>
        Public Overrides Function LoadByParentId(ByVal parentId As Integer) As GartaNiaObjectList(Of Model.Icon.IconFolder)
            Dim iconFolderList As New GartaNiaObjectList(Of Model.Icon.IconFolder)
            Dim dr As IconFolder_LoadByParentId = Nothing

            Try
                ' dr remains Nothing if the helper throws, which is why Finally checks it before
                ' closing.
                dr = New IconFolder_LoadByParentId(IconFolder_LoadByParentId_DR(parentId))
                Do While dr.Read

                    Dim iconFolder As Model.Icon.IconFolder = New Model.Icon.IconFolder(Me.DatabaseProvider)
                    Me.FillProperties(iconFolder, dr)
                    iconFolderList.Add(iconFolder)

                Loop
            Finally
                If dr IsNot Nothing Then dr.Close()
            End Try

            Return iconFolderList
        End Function

        Private Sub FillProperties(ByVal ObjectData As Model.Icon.IconFolder, ByVal dr As IconFolder_LoadByParentId)

            ObjectData.IconFolderId = dr.IconFolderId
            ObjectData.Name = dr.Name
            ObjectData.ParentId = dr.ParentId

        End Sub

        Private Function IconFolder_LoadByParentId_DR(ByVal parentId As Integer) As Microsoft.Data.SqlClient.SqlDataReader

            Dim cn As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim cm As New Microsoft.Data.SqlClient.SqlCommand("IconFolder_LoadByParentId", cn)

            cm.Parameters.Add("@ParentId", Data.SqlDbType.Int).Value = parentId

            cm.CommandType = System.Data.CommandType.StoredProcedure
            cn.Open()

            Try
                Return cm.ExecuteReader(System.Data.CommandBehavior.CloseConnection)
            Catch
                cn.Close()
                Throw
            End Try

        End Function

        Private Class IconFolder_LoadByParentId
            Inherits Providers.Database.Provider.StoredProcedureWrapperBase

            Private _IconFolderId As Integer
            Private _Name As Integer
            Private _ParentId As Integer

            Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            Protected Overrides Sub GetOrdinal()
                _IconFolderId = GartaNiaDB.SQLDataReader.GetOrdinal("IconFolderId")
                _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
                _ParentId = GartaNiaDB.SQLDataReader.GetOrdinal("ParentId")
            End Sub

            Public ReadOnly Property IconFolderId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_IconFolderId)
                End Get
            End Property

            Public ReadOnly Property Name() As String
                Get
                    Return GartaNiaDB.GetString(_Name)
                End Get
            End Property

            Public ReadOnly Property ParentId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ParentId)
                End Get
            End Property

        End Class

#End Region

#Region " Save "

        ''' <summary>
        ''' Creates or updates a folder through IconFolder_Save and returns its id. For example, a
        ''' new folder with IconFolderId 0 for which the procedure returns 8 is given IconFolderId
        ''' 8, and 8 is returned; a folder already holding 8 that gets 8 back is left as it is.
        ''' </summary>
        Public Overrides Function Save(ByVal iconFolder As Model.Icon.IconFolder) As Integer

            Dim cn As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim cm As New Microsoft.Data.SqlClient.SqlCommand("IconFolder_Save", cn)
            Dim returnId As Integer

            With cm.Parameters
                .Add("@IconFolderId", Data.SqlDbType.Int).Value = iconFolder.IconFolderId
                .Add("@Name", Data.SqlDbType.NVarChar, 50).Value = iconFolder.Name
                .Add("@ParentId", Data.SqlDbType.Int).Value = iconFolder.ParentId
                .Add("@ReturnId", Data.SqlDbType.Int).Direction = Data.ParameterDirection.ReturnValue
            End With

            cm.CommandType = System.Data.CommandType.StoredProcedure

            cn.Open()
            Try
                cm.ExecuteNonQuery()
            Finally
                cn.Close()
            End Try

            ' The ReturnValue parameter still holds the procedure's result after the connection is
            ' closed, so it is read here outside the Try.
            returnId = CInt(cm.Parameters("@ReturnId").Value)
            If iconFolder.IconFolderId <> returnId Then iconFolder.IconFolderId = returnId

            cn.Dispose()

            Return iconFolder.IconFolderId
        End Function

#End Region

#Region " InUse "

        ''' <summary>
        ''' Converts IconFolder_InUse's integer RETURN value to Boolean, so 0 gives False and any
        ''' other value gives True; it is read after Finally has closed the connection.
        ''' </summary>
        Public Overrides Function InUse(ByVal iconFolderId As Integer) As Boolean
            Dim cn As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim cm As New Microsoft.Data.SqlClient.SqlCommand("IconFolder_InUse", cn)

            Try
                cm.Parameters.Add("@IconFolderId", Data.SqlDbType.Int).Value = iconFolderId
                cm.Parameters.Add("@ReturnResult", Data.SqlDbType.Int).Direction = Data.ParameterDirection.ReturnValue
                cm.CommandType = Data.CommandType.StoredProcedure

                cn.Open()
                cm.ExecuteNonQuery()

            Finally
                cn.Close()
            End Try

            Return CType(cm.Parameters("@ReturnResult").Value, Boolean)
        End Function

#End Region

#Region " Delete "

        Public Overrides Sub Delete(ByVal iconFolderId As Integer)
            Dim cn As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim cm As New Microsoft.Data.SqlClient.SqlCommand("IconFolder_DeleteById", cn)

            cm.Parameters.Add("@Id", Data.SqlDbType.Int).Value = iconFolderId
            cm.CommandType = Data.CommandType.StoredProcedure

            cn.Open()
            Try
                cm.ExecuteNonQuery()
            Finally
                cn.Close()
            End Try
        End Sub

#End Region

    End Class

End Namespace
