' Loads, saves, deletes and checks document format records in SQL Server, calling one stored
' procedure per operation. Reads go through a private helper that opens a connection and returns a
' reader bound to that connection with CommandBehavior.CloseConnection. The nested
' DocumentFormatLoadAll class wraps that reader, and LoadAll and LoadById copy each row into a
' model object, then close the wrapper in Finally. Writes and checks open their own connection per
' call and read the procedure's RETURN value. Delete looks the format up first and refuses to
' remove one whose display name InUse reports as used.
Imports GartaNia.Fundamentals.Model.Providers

Namespace Model.Providers.Database
Public Class DocumentFormat
    Inherits Providers.DocumentFormat

    Public Sub New(ByVal provider As Database.Provider)
        MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' Returns the inherited Provider typed as Database.Provider, the only type the constructor
    ''' accepts, so ConnectionString and the sibling providers can be reached.
    ''' </summary>
    Private ReadOnly Property DatabaseProvider As Database.Provider
        Get
            Return Provider
        End Get
    End Property


    ''' <summary>
    ''' Builds one model object per row of DocumentFormat_LoadAll, in the order the procedure
    ''' returns them; no rows gives an empty list, not Nothing. With loadExtensions True each row
    ''' adds a LoadByFormat query on a second connection, while the outer reader still holds its own
    ''' connection open.
    ''' </summary>
    Public Overrides Function LoadAll(ByVal loadExtensions As Boolean) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.DocumentFormat)
        Dim list As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.DocumentFormat)

        ' Declared outside the Try so Finally can close it; if the _DR helper throws, dr stays
        ' Nothing and the helper has already closed its connection.
        Dim dr As DocumentFormatLoadAll = Nothing
        Try
            dr = New DocumentFormatLoadAll(DocumentFormatLoadAll_DR())

            Do While dr.Read
                Dim ObjectData As New GartaNia.Fundamentals.Model.DocumentFormat(Me.DatabaseProvider)
                FillProperties(ObjectData, dr)

                If loadExtensions Then
                    ' The cast is needed to reach the database LoadByFormat; CType throws
                    ' InvalidCastException if the provider's extension component is of another
                    ' type.
                    ObjectData.Extensions = CType(Provider.DocumentFormatExtension, Database.DocumentFormatExtension).LoadByFormat(ObjectData)
                    ObjectData.FillExtensionList()
                End If

                list.Add(ObjectData)
            Loop
        Finally
            If dr IsNot Nothing Then
                ' On the success path this is the only close; the helper's connection is tied to
                ' the reader by CommandBehavior.CloseConnection.
                dr.Close()
            End If
        End Try

        Return list
    End Function



    ''' <summary>
    ''' Maps the IconId column to DocumentFormatIconId and SearchResultTemplate to
    ''' ExplorerViewToUseInSearch; Save writes them back under the same parameter names. LoadById
    ''' repeats this mapping inline, so a new column must be added in both places.
    ''' </summary>
    Private Sub FillProperties(ByVal ObjectData As GartaNia.Fundamentals.Model.DocumentFormat, ByVal dr As DocumentFormatLoadAll)
        ObjectData.DocumentFormatId = dr.ID
        ObjectData.DisplayName = dr.DisplayName
        ObjectData.ShowInSearchFilter = dr.ShowInSearchFilter
        ObjectData.SearchTemplate = dr.SearchTemplate
        ObjectData.DocumentFormatIconId = dr.IconId
        ObjectData.ExplorerViewToUseInSearch = dr.SearchResultTemplate
        ObjectData.ShowOnMRU = dr.ShowOnMRU
    End Sub
    ''' <summary>
    ''' Hands ownership of the open connection to the returned reader. If Open throws, nothing is
    ''' open yet; if ExecuteReader throws, no reader exists to close the connection, so the Catch
    ''' closes it and rethrows.
    ''' </summary>
    Private Function DocumentFormatLoadAll_DR() As Microsoft.Data.SqlClient.SqlDataReader

        Dim cn As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
        Dim cmd As New Microsoft.Data.SqlClient.SqlCommand("DocumentFormat_LoadAll", cn)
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
    ''' Typed row accessor: the Integer fields hold column ordinals, not values, so each property
    ''' reads by position. LoadById reuses this class, so DocumentFormat_LoadById must return the
    ''' same column names.
    ''' </summary>
    Private Class DocumentFormatLoadAll
        Inherits Database.Provider.StoredProcedureWrapperBase

        Private _ID As Integer
        Private _DisplayName As Integer
        Private _ShowInSearchFilter As Integer
        Private _SearchTemplate As Integer
        Private _IconId As Integer
        Private _SearchResultTemplate As Integer
        Private _ShowOnMRU As Integer

        Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
            MyBase.New(dataReader)
        End Sub

        ''' <summary>
        ''' SqlDataReader.GetOrdinal throws IndexOutOfRangeException if a procedure stops returning
        ''' one of these columns.
        ''' </summary>
        Protected Overrides Sub GetOrdinal()
            _ID = GartaNiaDB.SQLDataReader.GetOrdinal("ID")
            _DisplayName = GartaNiaDB.SQLDataReader.GetOrdinal("DisplayName")
            _ShowInSearchFilter = GartaNiaDB.SQLDataReader.GetOrdinal("ShowInSearchFilter")
            _SearchTemplate = GartaNiaDB.SQLDataReader.GetOrdinal("SearchTemplate")
            _IconId = GartaNiaDB.SQLDataReader.GetOrdinal("IconId")
            _SearchResultTemplate = GartaNiaDB.SQLDataReader.GetOrdinal("SearchResultTemplate")
            _ShowOnMRU = GartaNiaDB.SQLDataReader.GetOrdinal("ShowOnMRU")
        End Sub

        Public ReadOnly Property ID As Integer
            Get
                Return GartaNiaDB.GetInteger(_ID)
            End Get
        End Property

        Public ReadOnly Property DisplayName As String
            Get
                Return GartaNiaDB.GetString(_DisplayName)
            End Get
        End Property

        Public ReadOnly Property ShowInSearchFilter As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_ShowInSearchFilter)
            End Get
        End Property

        Public ReadOnly Property SearchTemplate As Integer
            Get
                Return GartaNiaDB.GetInteger(_SearchTemplate)
            End Get
        End Property

        Public ReadOnly Property IconId As Integer
            Get
                Return GartaNiaDB.GetInteger(_IconId)
            End Get
        End Property

        Public ReadOnly Property SearchResultTemplate As Integer
            Get
                Return GartaNiaDB.GetInteger(_SearchResultTemplate)
            End Get
        End Property

        Public ReadOnly Property ShowOnMRU As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_ShowOnMRU)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Reads only the first row and returns Nothing when the id matches none; Delete relies on that
    ''' Nothing to skip unknown ids.
    ''' </summary>
    Public Overrides Function LoadById(ByVal documentFormatId As Integer) As GartaNia.Fundamentals.Model.DocumentFormat
        Dim ObjectData As GartaNia.Fundamentals.Model.DocumentFormat = Nothing

        Dim dr As DocumentFormatLoadAll = Nothing
        Try
            dr = New DocumentFormatLoadAll(DocumentFormatLoadById_DR(documentFormatId))

            If dr.Read Then
                ObjectData = New GartaNia.Fundamentals.Model.DocumentFormat(Me.DatabaseProvider)

                ObjectData.DocumentFormatId = dr.ID
                ObjectData.DisplayName = dr.DisplayName
                ObjectData.ShowInSearchFilter = dr.ShowInSearchFilter
                ObjectData.SearchTemplate = dr.SearchTemplate
                ObjectData.DocumentFormatIconId = dr.IconId
                ObjectData.ExplorerViewToUseInSearch = dr.SearchResultTemplate
                ObjectData.ShowOnMRU = dr.ShowOnMRU
            End If
        Finally
            If dr IsNot Nothing Then
                dr.Close()
            End If
        End Try

        Return ObjectData
    End Function
    Private Function DocumentFormatLoadById_DR(ByVal documentFormatId As Integer) As Microsoft.Data.SqlClient.SqlDataReader

        Dim cn As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
        Dim cmd As New Microsoft.Data.SqlClient.SqlCommand("DocumentFormat_LoadById", cn)

        cmd.CommandType = CommandType.StoredProcedure
        cmd.Parameters.Add("@DocumentFormatId", SqlDbType.Int).Value = documentFormatId

        cn.Open()
        Try
            Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
        Catch
            cn.Close()
            Throw
        End Try
    End Function

    ''' <summary>
    ''' An unknown id is a silent no-op. The in-use check goes by display name, so the record is
    ''' loaded first; ObjectIsUsed is thrown before the connection opens, and Finally's Close on an
    ''' unopened SqlConnection does nothing.
    ''' </summary>
    Public Overrides Sub Delete(ByVal documentFormatId As Integer)
        Dim cn As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
        Dim cmd As New Microsoft.Data.SqlClient.SqlCommand("DocumentFormat_Delete", cn)

        Try
            Dim df = LoadById(documentFormatId)

            If df IsNot Nothing Then
                If InUse(df.DisplayName) Then Throw New GartaNia.Fundamentals.Exceptions.ObjectIsUsed

                cmd.Parameters.Add("@DocumentFormatId", SqlDbType.Int).Value = documentFormatId
                cmd.CommandType = CommandType.StoredProcedure

                cn.Open()
                cmd.ExecuteNonQuery()
            End If
        Finally
            cn.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Returns the procedure's RETURN value, which is only populated after ExecuteNonQuery
    ''' completes. DisplayName is sent as NVarChar(50).
    ''' </summary>
    Public Overrides Function Save(ByVal documentFormat As GartaNia.Fundamentals.Model.DocumentFormat) As Integer
        Dim cn As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
        Dim cmd As New Microsoft.Data.SqlClient.SqlCommand("DocumentFormat_Save", cn)
        Try
            cmd.Parameters.Add("@DocumentFormatId", SqlDbType.Int).Value = documentFormat.DocumentFormatId
            cmd.Parameters.Add("@DisplayName", SqlDbType.NVarChar, 50).Value = documentFormat.DisplayName
            cmd.Parameters.Add("@ShowInSearchFilter", SqlDbType.Bit).Value = documentFormat.ShowInSearchFilter
            cmd.Parameters.Add("@SearchTemplate", SqlDbType.Int).Value = documentFormat.SearchTemplate
            cmd.Parameters.Add("@IconId", SqlDbType.Int).Value = documentFormat.DocumentFormatIconId
            cmd.Parameters.Add("@SearchResultTemplate", SqlDbType.Int).Value = documentFormat.ExplorerViewToUseInSearch
            cmd.Parameters.Add("@ShowOnMRU", SqlDbType.Bit).Value = documentFormat.ShowOnMRU

            ' SQL Server RETURN values are integers; the name @ReturnId only labels the parameter
            ' on this side.
            cmd.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue

            cmd.CommandType = CommandType.StoredProcedure

            cn.Open()
            cmd.ExecuteNonQuery()

            Return CType(cmd.Parameters("@ReturnId").Value, Integer)
        Finally
            cn.Close()
        End Try
    End Function

    ''' <summary>
    ''' The RETURN value is declared Bit and cast to Boolean, so any nonzero return reads as True.
    ''' </summary>
    Public Overrides Function ChekName(ByVal documentFormatId As Integer, ByVal displayName As String) As Boolean
        Dim cn As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
        Dim cmd As New Microsoft.Data.SqlClient.SqlCommand("DocumentFormat_CheckName", cn)
        Try
            cmd.Parameters.Add("@DocumentFormatId", SqlDbType.Int).Value = documentFormatId
            cmd.Parameters.Add("@DisplayName", SqlDbType.NVarChar, 50).Value = displayName

            cmd.Parameters.Add("@ReturnResult", SqlDbType.Bit).Direction = ParameterDirection.ReturnValue

            cmd.CommandType = CommandType.StoredProcedure

            cn.Open()
            cmd.ExecuteNonQuery()

            Return CType(cmd.Parameters("@ReturnResult").Value, Boolean)
        Finally
            cn.Close()
        End Try
    End Function

    ''' <summary>
    ''' The RETURN value is read after Finally has closed the connection; parameter values stay on
    ''' the command object after the close. The Object value is converted to Boolean on return, so 3
    ''' gives True and 0 gives False.
    ''' </summary>
    Public Overrides Function InUse(ByVal displayName As String) As Boolean
        Dim cn As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
        Dim cmd As New Microsoft.Data.SqlClient.SqlCommand("DocumentFormat_InUse", cn)

        Try
            cmd.Parameters.Add("@DisplayName", SqlDbType.NVarChar, 50).Value = displayName

            cmd.Parameters.Add("@ReturnResult", SqlDbType.Int).Direction = ParameterDirection.ReturnValue

            cmd.CommandType = CommandType.StoredProcedure

            cn.Open()
            cmd.ExecuteNonQuery()
        Finally
            cn.Close()
        End Try

        Return cmd.Parameters("@ReturnResult").Value
    End Function

End Class
End Namespace
