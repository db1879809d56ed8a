' Reads and writes icon records in SQL Server through stored procedures, opening one short-lived
' SqlConnection per call from the provider's connection string. Each query that returns rows hands
' a SqlDataReader, opened with CommandBehavior.CloseConnection, to a private wrapper class. The
' wrapper resolves column positions by name and exposes typed properties. A FillProperties
' overload matching that wrapper type then copies each row into a new Model.Icon.Icon bound to the
' same provider. CheckName, InUse and Save read the procedure's RETURN value through a ReturnValue
' parameter after execution, and Save writes the id it gets back onto the icon it was given.
Imports GartaNia.Fundamentals.Model.Icon

Namespace Model.Providers.Database
    Public Class Icon

        Inherits Providers.Icon.Icon

        ''' <summary>
        ''' Accepts only a database provider, which the DatabaseProvider property later casts back
        ''' out of the inherited Provider.
        ''' </summary>
        Sub New(ByVal provider As Providers.Database.Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' Narrows the inherited Provider to the database provider so its ConnectionString is
        ''' reachable; CType throws InvalidCastException if Provider holds any other provider type.
        ''' </summary>
        Private ReadOnly Property DatabaseProvider() As Providers.Database.Provider
            Get
                Return CType(Provider, Providers.Database.Provider)
            End Get
        End Property

        ''' <summary>
        ''' Sends the icon id, name and parent id to Icon_CheckName and returns the procedure's
        ''' RETURN value as a Boolean, with any nonzero value giving True.
        ''' </summary>
        Public Overrides Function CheckName(ByVal iconId As Integer, ByVal name As String, ByVal parentId As Integer) As Boolean
            Dim cn As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim cm As New Microsoft.Data.SqlClient.SqlCommand("Icon_CheckName", cn)

            Try
                cm.Parameters.Add("@IconId", Data.SqlDbType.Int).Value = iconId
                cm.Parameters.Add("@Name", Data.SqlDbType.NVarChar, 50).Value = name
                cm.Parameters.Add("@ParentId", Data.SqlDbType.Int).Value = parentId
                ' A ReturnValue parameter receives the integer given to RETURN in the procedure
                ' rather than a result-set column, so ExecuteNonQuery is enough to obtain it.
                cm.Parameters.Add("@ReturnResult", Data.SqlDbType.Bit).Direction = Data.ParameterDirection.ReturnValue
                cm.CommandType = Data.CommandType.StoredProcedure

                cn.Open()
                cm.ExecuteNonQuery()

                ' The Return expression is evaluated before Finally runs, so the value is read
                ' while the command is still intact, and the connection is closed afterwards on
                ' both the normal and the exception path.
                Return CType(cm.Parameters("@ReturnResult").Value, Boolean)
            Finally
                cn.Close()
            End Try
        End Function

#Region " LoadAll "

        ''' <summary>
        ''' Builds one Icon per row returned by Icon_LoadAll; when the procedure returns no rows the
        ''' result is an empty list, not Nothing.
        ''' </summary>
        Public Overrides Function LoadAll() As GartaNiaObjectList(Of Model.Icon.Icon)
            Dim iconList As New GartaNiaObjectList(Of Model.Icon.Icon)
            ' Declared outside the Try so Finally can reach it; it stays Nothing if opening the
            ' reader throws, hence the IsNot Nothing check before Close.
            Dim dr As Icon_LoadAll = Nothing

            Try
                dr = New Icon_LoadAll(Icon_LoadAll_DR())
                Do While dr.Read

                    Dim icon As Model.Icon.Icon = New Model.Icon.Icon(Me.DatabaseProvider)
                    ' Overload resolution picks the FillProperties that takes Icon_LoadAll because
                    ' dr is declared as that wrapper type.
                    Me.FillProperties(icon, dr)
                    iconList.Add(icon)

                Loop
            Finally
                ' The connection was opened with CommandBehavior.CloseConnection and no other
                ' reference to it is kept, so it is freed only when the reader inside this wrapper
                ' is closed.
                If dr IsNot Nothing Then dr.Close()
            End Try

            Return iconList
        End Function

        Private Sub FillProperties(ByVal ObjectData As Model.Icon.Icon, ByVal dr As Icon_LoadAll)

            ObjectData.IconId = dr.IconId
            ObjectData.Name = dr.Name
            ObjectData.Icon16x16 = dr.Icon16x16
            ObjectData.Icon32x32 = dr.Icon32x32
            ObjectData.IconFolderId = dr.IconFolderId

        End Sub

        ''' <summary>
        ''' Opens a connection and returns a live reader over Icon_LoadAll; the caller owns the
        ''' reader, and closing it also closes the connection because of CloseConnection.
        ''' </summary>
        Private Function Icon_LoadAll_DR() As Microsoft.Data.SqlClient.SqlDataReader

            Dim cn As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim cm As New Microsoft.Data.SqlClient.SqlCommand("Icon_LoadAll", cn)

            cm.CommandType = System.Data.CommandType.StoredProcedure
            cn.Open()

            Return cm.ExecuteReader(System.Data.CommandBehavior.CloseConnection)

        End Function

        ''' <summary>
        ''' Typed view over the Icon_LoadAll result set; the Integer fields hold column ordinals,
        ''' not column values, which is why _Name is an Integer while Name returns a String.
        ''' </summary>
        Private Class Icon_LoadAll
            Inherits Providers.Database.Provider.StoredProcedureWrapperBase

            Private _IconId As Integer
            Private _Name As Integer
            Private _Icon16x16 As Integer
            Private _Icon32x32 As Integer
            Private _IconFolderId As Integer

            Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' Resolves each column's position by name once so the property getters can read by
            ''' index; SqlDataReader.GetOrdinal throws IndexOutOfRangeException if the result set
            ''' lacks any of these names.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _IconId = GartaNiaDB.SQLDataReader.GetOrdinal("IconId")
                _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
                _Icon16x16 = GartaNiaDB.SQLDataReader.GetOrdinal("Icon16x16")
                _Icon32x32 = GartaNiaDB.SQLDataReader.GetOrdinal("Icon32x32")
                _IconFolderId = GartaNiaDB.SQLDataReader.GetOrdinal("IconFolderId")
            End Sub

            Public ReadOnly Property IconId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_IconId)
                End Get
            End Property

            Public ReadOnly Property Name() As String
                Get
                    Return GartaNiaDB.GetString(_Name)
                End Get
            End Property

            ''' <summary>
            ''' Image bytes are read as a whole array from the column at the cached ordinal, for the
            ''' row the reader currently stands on.
            ''' </summary>
            Public ReadOnly Property Icon16x16() As Byte()
                Get
                    Return GartaNiaDB.GetByteArray(_Icon16x16)
                End Get
            End Property

            Public ReadOnly Property Icon32x32() As Byte()
                Get
                    Return GartaNiaDB.GetByteArray(_Icon32x32)
                End Get
            End Property

            Public ReadOnly Property IconFolderId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_IconFolderId)
                End Get
            End Property

        End Class

#End Region

#Region " LoadByIconFolderId "

        Public Overrides Function LoadByIconFolderId(ByVal iconFolderId As Integer) As GartaNiaObjectList(Of Model.Icon.Icon)
            Dim iconList As New GartaNiaObjectList(Of Model.Icon.Icon)
            Dim dr As Icon_LoadByIconFolderId = Nothing

            Try
                dr = New Icon_LoadByIconFolderId(Icon_LoadByIconFolderId_DR(iconFolderId))
                Do While dr.Read

                    Dim icon As Model.Icon.Icon = New Model.Icon.Icon(Me.DatabaseProvider)
                    Me.FillProperties(icon, dr)
                    iconList.Add(icon)

                Loop
            Finally
                If dr IsNot Nothing Then dr.Close()
            End Try

            Return iconList
        End Function

        ''' <summary>
        ''' Copies the same five columns as the LoadAll overload; LastEdited is not set here because
        ''' Icon_LoadByIconFolderId maps no such column.
        ''' </summary>
        Private Sub FillProperties(ByVal ObjectData As Model.Icon.Icon, ByVal dr As Icon_LoadByIconFolderId)

            ObjectData.IconId = dr.IconId
            ObjectData.Name = dr.Name
            ObjectData.Icon16x16 = dr.Icon16x16
            ObjectData.Icon32x32 = dr.Icon32x32
            ObjectData.IconFolderId = dr.IconFolderId

        End Sub

        Private Function Icon_LoadByIconFolderId_DR(ByVal iconFolderId As Integer) As Microsoft.Data.SqlClient.SqlDataReader

            Dim cn As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim cm As New Microsoft.Data.SqlClient.SqlCommand("Icon_LoadByIconFolderId", cn)

            cm.Parameters.Add("@IconFolderId", Data.SqlDbType.Int).Value = iconFolderId

            cm.CommandType = System.Data.CommandType.StoredProcedure
            cn.Open()

            Return cm.ExecuteReader(System.Data.CommandBehavior.CloseConnection)

        End Function

        ''' <summary>
        ''' Mirrors Icon_LoadAll column for column, so that this procedure has its own typed wrapper
        ''' and its own FillProperties overload.
        ''' </summary>
        Private Class Icon_LoadByIconFolderId
            Inherits Providers.Database.Provider.StoredProcedureWrapperBase

            Private _IconId As Integer
            Private _Name As Integer
            Private _Icon16x16 As Integer
            Private _Icon32x32 As Integer
            Private _IconFolderId As Integer

            Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            Protected Overrides Sub GetOrdinal()
                _IconId = GartaNiaDB.SQLDataReader.GetOrdinal("IconId")
                _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
                _Icon16x16 = GartaNiaDB.SQLDataReader.GetOrdinal("Icon16x16")
                _Icon32x32 = GartaNiaDB.SQLDataReader.GetOrdinal("Icon32x32")
                _IconFolderId = GartaNiaDB.SQLDataReader.GetOrdinal("IconFolderId")
            End Sub

            Public ReadOnly Property IconId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_IconId)
                End Get
            End Property

            Public ReadOnly Property Name() As String
                Get
                    Return GartaNiaDB.GetString(_Name)
                End Get
            End Property

            Public ReadOnly Property Icon16x16() As Byte()
                Get
                    Return GartaNiaDB.GetByteArray(_Icon16x16)
                End Get
            End Property

            Public ReadOnly Property Icon32x32() As Byte()
                Get
                    Return GartaNiaDB.GetByteArray(_Icon32x32)
                End Get
            End Property

            Public ReadOnly Property IconFolderId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_IconFolderId)
                End Get
            End Property

        End Class

#End Region

#Region " LoadById "

        ''' <summary>
        ''' Returns the icon with iconId, or Nothing when the procedure returns no row; only the
        ''' first row is read even if more come back.
        ''' </summary>
        Public Overrides Function LoadById(ByVal iconId As Integer, ByVal loadData As Boolean) As Model.Icon.Icon
            Dim icon As Model.Icon.Icon = Nothing
            Dim dr As Icon_LoadById = Nothing

            Try
                ' The wrapper is created around a reader opened for this single id; if opening
                ' throws, dr stays Nothing and Finally skips the Close.
                dr = New Icon_LoadById(Icon_LoadById_DR(iconId, loadData))
                If dr.Read Then

                    icon = New Model.Icon.Icon(Me.DatabaseProvider)
                    Me.FillProperties(icon, dr)

                End If
            Finally
                If dr IsNot Nothing Then dr.Close()
            End Try

            Return icon
        End Function

        Private Sub FillProperties(ByVal ObjectData As Model.Icon.Icon, ByVal dr As Icon_LoadById)

            ObjectData.IconId = dr.IconId
            ObjectData.Name = dr.Name
            ObjectData.Icon16x16 = dr.Icon16x16
            ObjectData.Icon32x32 = dr.Icon32x32
            ObjectData.IconFolderId = dr.IconFolderId
            ' Only this overload sets LastEdited, because Icon_LoadById is the only wrapper here
            ' that maps a LastEdited column. Icons from the list loaders keep whatever LastEdited
            ' the Model.Icon.Icon constructor leaves.
            ObjectData.LastEdited = dr.LastEdited

        End Sub

        Private Function Icon_LoadById_DR(ByVal iconId As Integer, ByVal loadData As Boolean) As Microsoft.Data.SqlClient.SqlDataReader

            Dim cn As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim cm As New Microsoft.Data.SqlClient.SqlCommand("Icon_LoadById", cn)

            cm.Parameters.Add("@IconId", Data.SqlDbType.Int).Value = iconId
            ' @LoadData is a bit handed straight to the procedure; this class maps the same six
            ' columns whichever value is sent.
            cm.Parameters.Add("@LoadData", Data.SqlDbType.Bit).Value = loadData

            cm.CommandType = System.Data.CommandType.StoredProcedure
            cn.Open()

            Return cm.ExecuteReader(System.Data.CommandBehavior.CloseConnection)

        End Function

        Private Class Icon_LoadById
            Inherits Providers.Database.Provider.StoredProcedureWrapperBase

            Private _IconId As Integer
            Private _Name As Integer
            Private _Icon16x16 As Integer
            Private _Icon32x32 As Integer
            Private _IconFolderId As Integer
            Private _LastEdited As Integer

            Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            Protected Overrides Sub GetOrdinal()
                _IconId = GartaNiaDB.SQLDataReader.GetOrdinal("IconId")
                _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
                _Icon16x16 = GartaNiaDB.SQLDataReader.GetOrdinal("Icon16x16")
                _Icon32x32 = GartaNiaDB.SQLDataReader.GetOrdinal("Icon32x32")
                _IconFolderId = GartaNiaDB.SQLDataReader.GetOrdinal("IconFolderId")
                _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
            End Sub

            Public ReadOnly Property IconId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_IconId)
                End Get
            End Property

            Public ReadOnly Property Name() As String
                Get
                    Return GartaNiaDB.GetString(_Name)
                End Get
            End Property

            Public ReadOnly Property Icon16x16() As Byte()
                Get
                    Return GartaNiaDB.GetByteArray(_Icon16x16)
                End Get
            End Property

            Public ReadOnly Property Icon32x32() As Byte()
                Get
                    Return GartaNiaDB.GetByteArray(_Icon32x32)
                End Get
            End Property

            Public ReadOnly Property IconFolderId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_IconFolderId)
                End Get
            End Property

            Public ReadOnly Property LastEdited() As Date
                Get
                    Return GartaNiaDB.GetDateTime(_LastEdited)
                End Get
            End Property

        End Class

#End Region

#Region " Save "

        ''' <summary>
        ''' Inserts or updates through Icon_Save and returns the icon's id afterwards, changing the
        ''' passed icon in place when the procedure returns a different id. For example, an unsaved
        ''' icon with IconId 0 for which the procedure returns 17 leaves with IconId 17, and 17 is
        ''' returned.
        ''' </summary>
        Public Overrides Function Save(ByVal icon As Model.Icon.Icon) As Integer
            Dim cn As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim cm As New Microsoft.Data.SqlClient.SqlCommand("Icon_Save", cn)
            Dim returnId As Integer

            With cm.Parameters
                .Add("@IconId", Data.SqlDbType.Int).Value = icon.IconId
                .Add("@Name", Data.SqlDbType.NVarChar, 50).Value = icon.Name

                ' When an image is missing, an empty byte array is sent instead of Nothing, so
                ' @Icon16x16 and @Icon32x32 always carry a value.
                If icon.Icon16x16 IsNot Nothing Then
                    .Add("@Icon16x16", Data.SqlDbType.Image).Value = icon.Icon16x16
                Else
                    .Add("@Icon16x16", Data.SqlDbType.Image).Value = New Byte(-1) {}
                End If

                If icon.Icon32x32 IsNot Nothing Then
                    .Add("@Icon32x32", Data.SqlDbType.Image).Value = icon.Icon32x32
                Else
                    .Add("@Icon32x32", Data.SqlDbType.Image).Value = New Byte(-1) {}
                End If

                .Add("@IconFolderId", Data.SqlDbType.Int).Value = icon.IconFolderId
                ' The date is chosen by IconId. With IconId 0 the icon's own LastEdited is sent
                ' after GetSqlDateOrDBNull converts it; for any other id, say 12, the current UTC
                ' time is sent. CObj makes the second branch an Object so both branches share a
                ' type.
                .Add("@LastEdited", Data.SqlDbType.DateTime).Value = If(icon.IconId = 0, GartaNia.Fundamentals.Functions.DateTime.GetSqlDateOrDBNull(icon.LastEdited), CObj(DateTime.UtcNow))
                ' Receives the procedure's RETURN value, which the lines below treat as the icon's
                ' id.
                .Add("@ReturnId", Data.SqlDbType.Int).Direction = Data.ParameterDirection.ReturnValue
            End With

            cm.CommandType = Data.CommandType.StoredProcedure

            Try
                cn.Open()
                cm.ExecuteNonQuery()
            Finally
                cn.Close()
            End Try

            ' Parameter values stay populated after ExecuteNonQuery even once the connection is
            ' closed, so reading the return value here, after Finally, is valid.
            returnId = CInt(cm.Parameters("@ReturnId").Value)
            ' The id is written only when it differs, so an existing icon whose procedure returns
            ' its own id is left untouched.
            If icon.IconId <> returnId Then icon.IconId = returnId

            ' Releases the connection object after the explicit Close; if ExecuteNonQuery throws,
            ' this line is not reached, but Finally has already closed the connection.
            cn.Dispose()

            Return icon.IconId
        End Function

#End Region

#Region " Search "

        Public Overrides Function Search(ByVal partOfName As String) As GartaNiaObjectList(Of Model.Icon.Icon)
            Dim iconList As New GartaNiaObjectList(Of Model.Icon.Icon)
            Dim dr As Icon_Search = Nothing

            Try
                dr = New Icon_Search(Icon_Search_DR(partOfName))
                Do While dr.Read

                    Dim icon As Model.Icon.Icon = New Model.Icon.Icon(Me.DatabaseProvider)
                    Me.FillProperties(icon, dr)
                    iconList.Add(icon)

                Loop
            Finally
                If dr IsNot Nothing Then dr.Close()
            End Try

            Return iconList
        End Function

        Private Sub FillProperties(ByVal ObjectData As Model.Icon.Icon, ByVal dr As Icon_Search)

            ObjectData.IconId = dr.IconId
            ObjectData.Name = dr.Name
            ObjectData.Icon16x16 = dr.Icon16x16
            ObjectData.Icon32x32 = dr.Icon32x32
            ObjectData.IconFolderId = dr.IconFolderId

        End Sub

        Private Function Icon_Search_DR(ByVal partOfName As String) As Microsoft.Data.SqlClient.SqlDataReader

            Dim cn As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim cm As New Microsoft.Data.SqlClient.SqlCommand("Icon_Search", cn)

            cm.Parameters.Add("@query", Data.SqlDbType.NVarChar, 50).Value = partOfName

            cm.CommandType = System.Data.CommandType.StoredProcedure
            cn.Open()

            Return cm.ExecuteReader(System.Data.CommandBehavior.CloseConnection)

        End Function

        Private Class Icon_Search
            Inherits Providers.Database.Provider.StoredProcedureWrapperBase

            Private _IconId As Integer
            Private _Name As Integer
            Private _Icon16x16 As Integer
            Private _Icon32x32 As Integer
            Private _IconFolderId As Integer

            Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            Protected Overrides Sub GetOrdinal()
                _IconId = GartaNiaDB.SQLDataReader.GetOrdinal("IconId")
                _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
                _Icon16x16 = GartaNiaDB.SQLDataReader.GetOrdinal("Icon16x16")
                _Icon32x32 = GartaNiaDB.SQLDataReader.GetOrdinal("Icon32x32")
                _IconFolderId = GartaNiaDB.SQLDataReader.GetOrdinal("IconFolderId")
            End Sub

            Public ReadOnly Property IconId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_IconId)
                End Get
            End Property

            Public ReadOnly Property Name() As String
                Get
                    Return GartaNiaDB.GetString(_Name)
                End Get
            End Property

            Public ReadOnly Property Icon16x16() As Byte()
                Get
                    Return GartaNiaDB.GetByteArray(_Icon16x16)
                End Get
            End Property

            Public ReadOnly Property Icon32x32() As Byte()
                Get
                    Return GartaNiaDB.GetByteArray(_Icon32x32)
                End Get
            End Property

            Public ReadOnly Property IconFolderId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_IconFolderId)
                End Get
            End Property

        End Class

#End Region

#Region " Delete "

        Public Overrides Sub Delete(ByVal iconId As Integer)
            Dim cn As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim cm As New Microsoft.Data.SqlClient.SqlCommand("Icon_DeleteById", cn)

            cm.Parameters.Add("@Id", Data.SqlDbType.Int).Value = iconId
            cm.CommandType = Data.CommandType.StoredProcedure

            Try
                cn.Open()
                cm.ExecuteNonQuery()
            Finally
                cn.Close()
            End Try
        End Sub

#End Region

#Region " Move "

        Public Overrides Sub Move(ByVal moveIconId As Integer, ByVal moveToId As Integer)
            Dim cn As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim cm As New Microsoft.Data.SqlClient.SqlCommand("Icon_Move", cn)

            cm.Parameters.Add("@IconId", Data.SqlDbType.Int).Value = moveIconId
            cm.Parameters.Add("@NewParentId", Data.SqlDbType.Int).Value = moveToId
            cm.CommandType = Data.CommandType.StoredProcedure

            Try
                cn.Open()
                cm.ExecuteNonQuery()
            Finally
                cn.Close()
            End Try
        End Sub

#End Region

#Region " InUse "

        ''' <summary>
        ''' Converts Icon_InUse's integer RETURN value to Boolean, so 0 gives False and any other
        ''' value gives True. The value is read after Finally, which works because parameter values
        ''' outlive the closed connection.
        ''' </summary>
        Public Overrides Function InUse(ByVal iconId As Integer) As Boolean
            Dim cn As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim cm As New Microsoft.Data.SqlClient.SqlCommand("Icon_InUse", cn)

            Try
                cm.Parameters.Add("@IconId", Data.SqlDbType.Int).Value = iconId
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

        Public Overrides Function GetLastEditedDate() As Double
            Throw New NotImplementedException
        End Function

        Public Overrides Sub UpdateOffline(ByVal iconList As GartaNiaObjectList(Of Model.Icon.Icon), ByVal updateDate As Double)
            Throw New NotImplementedException
        End Sub

    End Class
End Namespace
