' Loads and saves one user's external-publish search settings through two stored procedures.
' LoadByUserId opens a reader with LoadByUserId_DR and wraps it in LoadByUserIdDR, whose
' GetOrdinal maps column names to positions; FillProperties then copies the first row onto a new
' SearchQuery. Save writes the settings back in one ExecuteNonQuery under the provider's current
' user. Each call opens and closes its own connection, and the reader path relies on
' CommandBehavior.CloseConnection so that closing the reader ends the connection.
Imports SqlClient = Microsoft.Data.SqlClient

Namespace Model.Providers.Database
    Public Class SearchQuery
        Inherits ExternalPublish.SearchQuery
        Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub
        Private ReadOnly Property DatabaseProvider As Provider
            Get
                Return Provider
            End Get
        End Property
        ''' <summary>
        ''' Returns Nothing when the procedure yields no row; otherwise only the first row is read
        ''' and any further rows are ignored.
        ''' </summary>
        Public Overrides Function LoadByUserId(ByVal userId As Integer) As GartaNia.Fundamentals.Model.ExternalPublish.SearchQuery
            Dim ObjectData As GartaNia.Fundamentals.Model.ExternalPublish.SearchQuery
            Dim dr As LoadByUserIdDR
            Dim reader As SqlClient.SqlDataReader = Nothing

            Try
                reader = LoadByUserId_DR(userId)
                dr = New LoadByUserIdDR(reader)
                If dr.Read() Then
                    ' The object is made with SearchQuery.Create, and only once a row exists, so
                    ' no object is built for a user with no saved settings.
                    ObjectData = GartaNia.Fundamentals.Model.ExternalPublish.SearchQuery.Create(DatabaseProvider)
                    FillProperties(ObjectData, dr)
                End If
            Finally
                ' Closes the wrapper when it was built, and otherwise the raw reader, so the
                ' connection is released even if the wrapper's constructor throws. Either close
                ' ends the connection through CloseConnection.
                If Not dr Is Nothing Then
                    dr.Close()
                ElseIf Not reader Is Nothing Then
                    reader.Close()
                End If
            End Try
            Return ObjectData
        End Function
        ''' <summary>
        ''' Copies the row onto the model; the reader's LastPublishedByList and LastEditedByList go
        ''' to the model's LastPublishedByString and LastEditedByString.
        ''' </summary>
        Private Sub FillProperties(ByRef objectData As GartaNia.Fundamentals.Model.ExternalPublish.SearchQuery, ByVal dr As LoadByUserIdDR)
            With objectData
                .UserId = dr.UserId
                .ExternalPublishSiteId = dr.ExternalPublishSiteId
                .LastPublishedStart = dr.LastPublishedStart
                .LastPublishedFinish = dr.LastPublishedFinish
                .LastEditedStart = dr.LastEditedStart
                .LastEditedFinish = dr.LastEditedFinish
                .LastPublishedByString = dr.LastPublishedByList
                .LastEditedByString = dr.LastEditedByList
                .ShowOnlyMismatchedVersions = dr.ShowOnlyMismatchedVersions
            End With
        End Sub
        ''' <summary>
        ''' Opens the connection before ExecuteReader. If ExecuteReader throws, no reader exists to
        ''' close the connection, so the Catch closes it and rethrows the original exception. On
        ''' success the caller owns the reader and, with it, the connection.
        ''' </summary>
        Private Function LoadByUserId_DR(ByVal userId As Integer) As SqlClient.SqlDataReader
            Dim dbConnection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim dbCommand As New SqlClient.SqlCommand("ExternalPublishSearchQuery_LoadByUserId", dbConnection)

            dbCommand.Parameters.Add("@UserId", SqlDbType.Int).Value = userId

            dbCommand.CommandType = CommandType.StoredProcedure
            dbConnection.Open()
            Try
                Return dbCommand.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                dbConnection.Close()
                Throw
            End Try
        End Function
        ''' <summary>
        ''' Each underscore field holds the column's ordinal from GetOrdinal, which is why the Date,
        ''' String and Boolean properties still keep Integer fields. The getters pass that ordinal
        ''' to GartaNiaDB's typed readers for the current row.
        ''' </summary>
        Private Class LoadByUserIdDR
            Inherits Provider.StoredProcedureWrapperBase
            Sub New(ByVal dataReader As SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub
            Protected Overrides Sub GetOrdinal()
                _SearchQueryId = GartaNiaDB.SQLDataReader.GetOrdinal("SearchQueryId")
                _UserId = GartaNiaDB.SQLDataReader.GetOrdinal("UserId")
                _ExternalPublishSiteId = GartaNiaDB.SQLDataReader.GetOrdinal("ExternalPublishSiteId")
                _LastPublishedStart = GartaNiaDB.SQLDataReader.GetOrdinal("LastPublishedStart")
                _LastPublishedFinish = GartaNiaDB.SQLDataReader.GetOrdinal("LastPublishedFinish")
                _LastEditedStart = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedStart")
                _LastEditedFinish = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedFinish")
                _LastEditedByList = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedByList")
                _ShowOnlyMismatchedVersions = GartaNiaDB.SQLDataReader.GetOrdinal("ShowOnlyMismatchedVersions")
                _LastPublishedByList = GartaNiaDB.SQLDataReader.GetOrdinal("LastPublishedByList")
            End Sub
            Private _SearchQueryId As Integer
            Public ReadOnly Property SearchQueryId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_SearchQueryId)
                End Get
            End Property
            Private _UserId As Integer
            Public ReadOnly Property UserId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_UserId)
                End Get
            End Property
            Private _ExternalPublishSiteId As Integer
            Public ReadOnly Property ExternalPublishSiteId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ExternalPublishSiteId)
                End Get
            End Property
            Private _LastPublishedStart As Integer
            Public ReadOnly Property LastPublishedStart() As Date
                Get
                    Return GartaNiaDB.GetDateTime(_LastPublishedStart)
                End Get
            End Property
            Private _LastPublishedFinish As Integer
            Public ReadOnly Property LastPublishedFinish() As Date
                Get
                    Return GartaNiaDB.GetDateTime(_LastPublishedFinish)
                End Get
            End Property
            Private _LastEditedStart As Integer
            Public ReadOnly Property LastEditedStart() As Date
                Get
                    Return GartaNiaDB.GetDateTime(_LastEditedStart)
                End Get
            End Property
            Private _LastEditedFinish As Integer
            Public ReadOnly Property LastEditedFinish() As Date
                Get
                    Return GartaNiaDB.GetDateTime(_LastEditedFinish)
                End Get
            End Property
            Private _LastEditedByList As Integer
            Public ReadOnly Property LastEditedByList() As String
                Get
                    Return GartaNiaDB.GetString(_LastEditedByList)
                End Get
            End Property
            Private _ShowOnlyMismatchedVersions As Integer
            Public ReadOnly Property ShowOnlyMismatchedVersions() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_ShowOnlyMismatchedVersions)
                End Get
            End Property
            Private _LastPublishedByList As Integer
            Public ReadOnly Property LastPublishedByList() As String
                Get
                    Return GartaNiaDB.GetString(_LastPublishedByList)
                End Get
            End Property
        End Class
        ''' <summary>
        ''' Saves under DatabaseProvider.UserId, not searchQuery.UserId, so settings loaded for one
        ''' user are written back for the provider's current user. The method returns 0 whatever the
        ''' procedure does, and the Finally closes and disposes the connection even when the call
        ''' fails.
        ''' </summary>
        Public Overrides Function Save(searchQuery As GartaNia.Fundamentals.Model.ExternalPublish.SearchQuery) As Integer
            Dim dbConnection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim dbCommand As New SqlClient.SqlCommand("ExternalPublishSearchQuery_Save", dbConnection)

            With dbCommand.Parameters
                .Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
                .Add("@ExternalPublishSiteId", SqlDbType.Int).Value = searchQuery.ExternalPublishSiteId
                .Add("@LastPublishedStart", SqlDbType.DateTime).Value = searchQuery.LastPublishedStart
                .Add("@LastPublishedFinish", SqlDbType.DateTime).Value = searchQuery.LastPublishedFinish
                .Add("@LastEditedStart", SqlDbType.DateTime).Value = searchQuery.LastEditedStart
                .Add("@LastEditedFinish", SqlDbType.DateTime).Value = searchQuery.LastEditedFinish
                ' Both name lists are declared as NVarChar of size 500, and SqlParameter cuts a
                ' longer string to that size when sending it.
                .Add("@LastEditedByList", SqlDbType.NVarChar, 500).Value = searchQuery.LastEditedByString
                ' Sent as a bit, which is what the GetBoolean read in LoadByUserIdDR expects when
                ' the row is loaded back.
                .Add("@ShowOnlyMismatchedVersions", SqlDbType.Bit).Value = searchQuery.ShowOnlyMismatchedVersions
                .Add("@LastPublishedByList", SqlDbType.NVarChar, 500).Value = searchQuery.LastPublishedByString
            End With
            dbCommand.CommandType = CommandType.StoredProcedure
            Try
                dbConnection.Open()
                dbCommand.ExecuteNonQuery()
            Finally
                dbConnection.Close()
                dbConnection.Dispose()
            End Try
            Return 0
        End Function
    End Class
End Namespace
