' Reads and writes map overlay records in SQL Server through stored procedures and maps each
' result row onto a MapLocalization.MapOverlay. LoadAll and LoadById each get an open
' SqlDataReader from a private _DR helper. They wrap it in a nested class that finds column
' positions by name, then copy each row into a new object through the matching FillProperties
' overload. Save encrypts the password column before writing, and the FillProperties overloads
' decrypt it on read. Readers are opened with CommandBehavior.CloseConnection, so closing the
' wrapper in each Finally block also closes the connection the helper opened.
Imports GartaNia.Fundamentals.Functions
Imports GartaNia.Fundamentals.Model.MapLocalization
Imports GartaNia.Fundamentals.Model.Providers.MapOverlay
Imports Microsoft.Data.SqlClient

Namespace Model.Providers.Database

    ''' <summary>
    ''' Database implementation of the Providers.MapOverlay base. Every database call goes through
    ''' DatabaseProvider, so the provider given to the constructor must be a Database.Provider.
    ''' </summary>
    Public Class MapOverlay
        Inherits Providers.MapOverlay

#Region "Properties"

#Region "Private"
        Private ReadOnly Property DatabaseProvider() As Database.Provider
            Get
                ' CType throws InvalidCastException if the provider given to the constructor is
                ' not a Database.Provider. Each method that reaches the connection string or calls
                ' Create depends on this cast.
                Return CType(Provider, Database.Provider)
            End Get
        End Property
#End Region

#End Region

#Region "Constructor"
        Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

#End Region

#Region "Private Classes"
        ''' <summary>
        ''' Internal class that encapsulates the MapOverlay_LoadAll
        '''stored procedure the data returned from this stored procedure.
        ''' </summary>
        ''' <remarks>This is a simple wrapper over the data reader
        ''' in order to simplify reading data across multiple 
        ''' stored procedures.</remarks>
        Private Class MapOverlay_LoadAll
            Inherits Provider.StoredProcedureWrapperBase

            ''' <summary>
            ''' These fields hold column ordinals, not values. GetOrdinal fills them from the
            ''' reader's column names, and each property below reads the current row at its ordinal.
            ''' </summary>
            Private _MapOverlayId As Integer
            Private _MapName As Integer
            Private _MapUrl As Integer
            Private _ServiceType As Integer
            Private _LayerName As Integer
            Private _UserName As Integer
            Private _Password As Integer
            Private _Style As Integer
            Private _CopyrightText As Integer
            Private _IsOverlay As Integer
            Private _IsDefault As Integer

            Public Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' Each column is found by name. SqlDataReader.GetOrdinal throws
            ''' IndexOutOfRangeException for a name the result set lacks, so these names must match
            ''' what MapOverlay_LoadAll returns.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _MapOverlayId = GartaNiaDB.SQLDataReader.GetOrdinal("MapOverlayId")
                _MapName = GartaNiaDB.SQLDataReader.GetOrdinal("MapName")
                _MapUrl = GartaNiaDB.SQLDataReader.GetOrdinal("MapUrl")
                _ServiceType = GartaNiaDB.SQLDataReader.GetOrdinal("ServiceType")
                _LayerName = GartaNiaDB.SQLDataReader.GetOrdinal("LayerName")
                _UserName = GartaNiaDB.SQLDataReader.GetOrdinal("UserName")
                _Password = GartaNiaDB.SQLDataReader.GetOrdinal("Password")
                _Style = GartaNiaDB.SQLDataReader.GetOrdinal("Style")
                _CopyrightText = GartaNiaDB.SQLDataReader.GetOrdinal("CopyrightText")
                _IsOverlay = GartaNiaDB.SQLDataReader.GetOrdinal("IsOverlay")
                _IsDefault = GartaNiaDB.SQLDataReader.GetOrdinal("IsDefault")
            End Sub

            Public ReadOnly Property MapOverlayId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_MapOverlayId)
                End Get
            End Property
            Public ReadOnly Property MapName() As String
                Get
                    Return GartaNiaDB.GetString(_MapName)
                End Get
            End Property
            Public ReadOnly Property MapUrl() As String
                Get
                    Return GartaNiaDB.GetString(_MapUrl)
                End Get
            End Property
            Public ReadOnly Property ServiceType As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ServiceType)
                End Get
            End Property
            Public ReadOnly Property LayerName() As String
                Get
                    Return GartaNiaDB.GetString(_LayerName)
                End Get
            End Property
            Public ReadOnly Property UserName() As String
                Get
                    Return GartaNiaDB.GetString(_UserName)
                End Get
            End Property
            Public ReadOnly Property Password() As String
                Get
                    Return GartaNiaDB.GetString(_Password)
                End Get
            End Property
            Public ReadOnly Property Style() As String
                Get
                    Return GartaNiaDB.GetString(_Style)
                End Get
            End Property
            Public ReadOnly Property CopyrightText() As String
                Get
                    Return GartaNiaDB.GetString(_CopyrightText)
                End Get
            End Property
            Public ReadOnly Property IsOverlay() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_IsOverlay)
                End Get
            End Property

            Public ReadOnly Property IsDefault() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_IsDefault)
                End Get
            End Property
        End Class

        ''' <summary>
        ''' Internal class that encapsulates the MapOverlay_LoadById
        '''stored procedure the data returned from this stored procedure.
        ''' </summary>
        ''' <remarks>This is a simple wrapper over the data reader
        ''' in order to simplify reading data across multiple 
        ''' stored procedures.</remarks>
        Private Class MapOverlay_LoadById
            Inherits Provider.StoredProcedureWrapperBase

            ''' <summary>
            ''' This wrapper has the same columns and ordinal caching as MapOverlay_LoadAll but is a
            ''' separate type. FillProperties is overloaded on it, and a column change in this
            ''' procedure only touches this wrapper.
            ''' </summary>
            Private _MapOverlayId As Integer
            Private _MapName As Integer
            Private _MapUrl As Integer
            Private _ServiceType As Integer
            Private _LayerName As Integer
            Private _UserName As Integer
            Private _Password As Integer
            Private _Style As Integer
            Private _CopyrightText As Integer
            Private _IsOverlay As Integer
            Private _IsDefault As Integer
            Public Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub
            ''' <summary>
            ''' These names must match the MapOverlay_LoadById result set, or GetOrdinal throws
            ''' IndexOutOfRangeException.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _MapOverlayId = GartaNiaDB.SQLDataReader.GetOrdinal("MapOverlayId")
                _MapName = GartaNiaDB.SQLDataReader.GetOrdinal("MapName")
                _MapUrl = GartaNiaDB.SQLDataReader.GetOrdinal("MapUrl")
                _ServiceType = GartaNiaDB.SQLDataReader.GetOrdinal("ServiceType")
                _LayerName = GartaNiaDB.SQLDataReader.GetOrdinal("LayerName")
                _UserName = GartaNiaDB.SQLDataReader.GetOrdinal("UserName")
                _Password = GartaNiaDB.SQLDataReader.GetOrdinal("Password")
                _Style = GartaNiaDB.SQLDataReader.GetOrdinal("Style")
                _CopyrightText = GartaNiaDB.SQLDataReader.GetOrdinal("CopyrightText")
                _IsOverlay = GartaNiaDB.SQLDataReader.GetOrdinal("IsOverlay")
                _IsDefault = GartaNiaDB.SQLDataReader.GetOrdinal("IsDefault")
            End Sub

            Public ReadOnly Property MapOverlayId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_MapOverlayId)
                End Get
            End Property
            Public ReadOnly Property MapName() As String
                Get
                    Return GartaNiaDB.GetString(_MapName)
                End Get
            End Property
            Public ReadOnly Property MapUrl() As String
                Get
                    Return GartaNiaDB.GetString(_MapUrl)
                End Get
            End Property
            Public ReadOnly Property ServiceType As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ServiceType)
                End Get
            End Property
            Public ReadOnly Property LayerName() As String
                Get
                    Return GartaNiaDB.GetString(_LayerName)
                End Get
            End Property
            Public ReadOnly Property UserName() As String
                Get
                    Return GartaNiaDB.GetString(_UserName)
                End Get
            End Property
            Public ReadOnly Property Password() As String
                Get
                    Return GartaNiaDB.GetString(_Password)
                End Get
            End Property
            Public ReadOnly Property Style() As String
                Get
                    Return GartaNiaDB.GetString(_Style)
                End Get
            End Property
            Public ReadOnly Property CopyrightText() As String
                Get
                    Return GartaNiaDB.GetString(_CopyrightText)
                End Get
            End Property
            Public ReadOnly Property IsOverlay() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_IsOverlay)
                End Get
            End Property
            Public ReadOnly Property IsDefault() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_IsDefault)
                End Get
            End Property
        End Class


#End Region



#Region "Methods"

        ''' <summary>
        ''' Builds one MapOverlay per row, in the order the procedure returns them. An empty result
        ''' set gives an empty list, not Nothing. Any exception is rethrown as a plain Exception
        ''' with the same message and the original as InnerException.
        ''' </summary>
        Public Overrides Function LoadAll() As GartaNiaObjectList(Of MapLocalization.MapOverlay)
            Dim myList As New GartaNiaObjectList(Of MapLocalization.MapOverlay)
            Dim dr As MapOverlay_LoadAll = Nothing
            Try
                ' The helper returns a reader whose connection is already open. From here on,
                ' closing dr in Finally is what releases that connection.
                dr = New MapOverlay_LoadAll(MapOverlay_LoadAll_DR)
                Dim objectData As MapLocalization.MapOverlay
                While dr.Read
                    ' Each row gets a fresh object from Create, bound to the database provider,
                    ' before its fields are copied.
                    objectData = MapLocalization.MapOverlay.Create(DatabaseProvider)
                    FillProperties(objectData, dr)
                    myList.Add(objectData)
                End While
            Catch ex As Exception
                Throw New Exception(ex.Message, ex)
            Finally
                ' dr is still Nothing if the helper threw. The check keeps Finally from raising a
                ' NullReferenceException that would replace the original error.
                If dr IsNot Nothing Then dr.Close()
            End Try
            Return myList
        End Function

        ''' <summary>
        ''' Copies the current row of the LoadAll reader onto the object, so it must only be called
        ''' after Read returned True.
        ''' </summary>
        Private Overloads Sub FillProperties(objectData As MapLocalization.MapOverlay, dr As MapOverlay_LoadAll)
            objectData.MapOverlayId = dr.MapOverlayId
            objectData.MapName = dr.MapName
            objectData.MapUrl = dr.MapUrl
            ' CType to an enum does no range check. A stored integer with no matching
            ' TypeOfService member becomes an undefined enum value rather than failing.
            objectData.ServiceType = CType(dr.ServiceType, MapLocalization.MapOverlay.TypeOfService)
            objectData.LayerName = dr.LayerName
            objectData.UserName = dr.UserName
            ' A null or empty stored password maps to String.Empty without calling DecryptData.
            ' This matches Save, which sends String.Empty for an empty password instead of
            ' encrypting it.
            objectData.Password = If(Not String.IsNullOrEmpty(dr.Password), Password.DecryptData(dr.Password), String.Empty)
            objectData.Style = dr.Style
            objectData.CopyrightText = dr.CopyrightText
            objectData.IsOverlay = dr.IsOverlay
            objectData.IsDefault = dr.IsDefault
        End Sub

        ''' <summary>
        ''' Opens the connection and returns an open reader that the caller then owns. If
        ''' ExecuteReader fails, no reader exists to close the connection, so it is disposed here
        ''' and the error rethrown.
        ''' </summary>
        Private Function MapOverlay_LoadAll_DR() As SqlDataReader
            Dim myCommand As SqlCommand
            Dim con As New SqlConnection(DatabaseProvider.ConnectionString)
            myCommand = New SqlCommand("MapOverlay_LoadAll", con)
            myCommand.CommandType = CommandType.StoredProcedure
            con.Open()
            Try
                Return myCommand.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                con.Dispose()
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Runs MapOverlay_CheckName with the id and the name, and turns the procedure's integer
        ''' return status into a Boolean.
        ''' </summary>
        Public Overrides Function CheckName(ByVal mapOverlayId As Integer, ByVal mapName As String) As Boolean
            Dim mycommand As SqlCommand
            Dim result As Boolean
            Dim myConnection As New SqlConnection(DatabaseProvider.ConnectionString)
            mycommand = New SqlCommand("MapOverlay_CheckName", myConnection)
            mycommand.Parameters.Add("@MapOverlayId", SqlDbType.Int).Value = mapOverlayId
            mycommand.Parameters.Add("@MapName", SqlDbType.NVarChar, 255).Value = mapName
            ' The ReturnValue direction captures the procedure's RETURN status, not a result set
            ' or an OUTPUT parameter.
            mycommand.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
            mycommand.CommandType = CommandType.StoredProcedure
            Try
                myConnection.Open()
                mycommand.ExecuteNonQuery()
                myConnection.Close()
                ' The return value is copied into the parameter when ExecuteNonQuery completes, so
                ' reading it after Close works. The Integer is then converted into the Boolean
                ' result: 0 becomes False and any nonzero value, such as 1 or -1, becomes True.
                result = CType(mycommand.Parameters.Item("@ReturnId").Value, Integer)
            Finally
                myConnection.Dispose()
            End Try
            Return result
        End Function

        Public Overrides Function Save(ByVal mapOverlay As MapLocalization.MapOverlay) As Integer
            Dim myCommand As SqlCommand
            Dim myConnection As New SqlConnection(DatabaseProvider.ConnectionString)
            myCommand = New SqlCommand("MapOverlay_Save", myConnection)
            Dim returnValue As Integer = 0
            Try
                With mapOverlay
                    ' The password is encrypted before it leaves the object. A null or empty
                    ' password is sent as String.Empty, which FillProperties reads back as
                    ' String.Empty without decrypting.
                    Dim encryptedPassword = If(Not String.IsNullOrEmpty(.Password), Password.EncryptData(.Password), String.Empty)
                    myCommand.Parameters.Add("@MapOverlayId", SqlDbType.Int).Value = .MapOverlayId
                    myCommand.Parameters.Add("@MapName", SqlDbType.NVarChar, 255).Value = .MapName
                    myCommand.Parameters.Add("@MapUrl", SqlDbType.NVarChar, 1000).Value = .MapUrl
                    ' The enum goes in as its underlying integer, the inverse of the CType in
                    ' FillProperties.
                    myCommand.Parameters.Add("@ServiceType", SqlDbType.Int).Value = CInt(.ServiceType)
                    myCommand.Parameters.Add("@LayerName", SqlDbType.NVarChar, 255).Value = .LayerName
                    myCommand.Parameters.Add("@UserName", SqlDbType.NVarChar, 255).Value = .UserName
                    myCommand.Parameters.Add("@Password", SqlDbType.NVarChar, 255).Value = encryptedPassword
                    myCommand.Parameters.Add("@Style", SqlDbType.NVarChar, 255).Value = .Style
                    myCommand.Parameters.Add("@CopyrightText", SqlDbType.NVarChar, 255).Value = .CopyrightText
                    myCommand.Parameters.Add("@IsOverlay", SqlDbType.Bit).Value = .IsOverlay
                    myCommand.Parameters.Add("@IsDefault", SqlDbType.Bit).Value = .IsDefault
                    myCommand.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
                End With
                myCommand.CommandType = CommandType.StoredProcedure
                myConnection.Open()
                myCommand.ExecuteNonQuery()
                ' Convert.ToInt32 unboxes the RETURN status. A SQL Server procedure with no
                ' explicit RETURN yields 0, the same value used for failure here.
                returnValue = System.Convert.ToInt32(myCommand.Parameters("@ReturnId").Value)
            Catch ex As Exception
                ' Returning inside Catch still runs Finally, so the connection is closed before 0
                ' is handed back.
                Return 0
            Finally
                ' Close does nothing on a connection that never opened, so this also covers
                ' exceptions thrown before Open.
                myConnection.Close()
            End Try
            Return returnValue
        End Function

        ''' <summary>
        ''' Returns the overlay built from the first row of MapOverlay_LoadById. It returns Nothing
        ''' when no row matches, because objectData is only assigned inside the If. Unlike LoadAll,
        ''' exceptions propagate unwrapped.
        ''' </summary>
        Public Overrides Function LoadById(ByVal mapOverlayId As Integer) As MapLocalization.MapOverlay
            Dim objectData As MapLocalization.MapOverlay
            Dim dr As MapOverlay_LoadById
            Try
                dr = New MapOverlay_LoadById(MapOverlay_LoadById_DR(mapOverlayId))
                ' Only the first row is read, and any further rows are discarded when dr closes.
                If dr.Read Then
                    objectData = MapLocalization.MapOverlay.Create(DatabaseProvider)
                    FillProperties(objectData, dr)
                End If
            Finally
                If dr IsNot Nothing Then dr.Close()
            End Try
            Return objectData
        End Function

        ''' <summary>
        ''' Uses the same mapping as the LoadAll overload, including the enum cast and the
        ''' decryption of non-empty passwords. A new column has to be added to both overloads and
        ''' both wrappers.
        ''' </summary>
        Private Overloads Sub FillProperties(objectData As MapLocalization.MapOverlay, dr As MapOverlay_LoadById)
            objectData.MapOverlayId = dr.MapOverlayId
            objectData.MapName = dr.MapName
            objectData.MapUrl = dr.MapUrl
            objectData.ServiceType = CType(dr.ServiceType, MapLocalization.MapOverlay.TypeOfService)
            objectData.LayerName = dr.LayerName
            objectData.UserName = dr.UserName
            objectData.Password = If(Not String.IsNullOrEmpty(dr.Password), Password.DecryptData(dr.Password), String.Empty)
            objectData.Style = dr.Style
            objectData.CopyrightText = dr.CopyrightText
            objectData.IsOverlay = dr.IsOverlay
            objectData.IsDefault = dr.IsDefault
        End Sub

        ''' <summary>
        ''' Same ownership rule as MapOverlay_LoadAll_DR: the returned reader closes the connection
        ''' when it is closed, and a failing ExecuteReader disposes it here.
        ''' </summary>
        Private Function MapOverlay_LoadById_DR(mapOverlayId As Integer) As SqlDataReader
            Dim myCommand As SqlCommand
            Dim myCon As New SqlConnection(DatabaseProvider.ConnectionString)
            myCommand = New SqlCommand("MapOverlay_LoadById", myCon)
            myCommand.Parameters.Add("@MapOverlayId", SqlDbType.Int).Value = mapOverlayId
            myCommand.CommandType = CommandType.StoredProcedure
            myCon.Open()
            Try
                Return myCommand.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                myCon.Dispose()
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Runs MapOverlay_Delete for the id. Any exception is caught and the Sub simply returns,
        ''' so no error reaches the caller. Finally still closes the connection.
        ''' </summary>
        Public Overrides Sub Delete(ByVal mapOverlayId As Integer)
            Dim myCommand As SqlCommand
            Dim myConnection As New SqlConnection(DatabaseProvider.ConnectionString)
            myCommand = New SqlCommand("MapOverlay_Delete", myConnection)
            Try
                myCommand.Parameters.Add("@MapOverlayId", SqlDbType.Int).Value = mapOverlayId
                myCommand.CommandType = CommandType.StoredProcedure
                myConnection.Open()
                myCommand.ExecuteNonQuery()
            Catch ex As Exception
                Return
            Finally
                myConnection.Close()
            End Try
        End Sub

#End Region

    End Class
End Namespace
