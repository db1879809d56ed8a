' Reads a user's offline modification times from SQL Server and records a sync for that user, each
' through a stored procedure. LoadByUserId gets an open reader from a helper, wraps it in a nested
' class that maps column names to positions, copies the first row into a
' Model.Log.OfflineModificationLog, and closes the reader. UpdateLastSync opens its own connection
' for each call and closes it when done. Both methods build connections from DatabaseProvider's
' connection string, and no connection is kept between calls.
Namespace Model.Providers.Database
    Public Class OfflineModificationLog
        Inherits Model.Providers.Log.OfflineModificationLog

#Region " Constructors "
        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub
#End Region

#Region " Variables and Properties "
        Private ReadOnly Property DatabaseProvider() As Provider
            Get
                ' Casts the base class's Provider back to this namespace's Provider so that its
                ' ConnectionString can be read.
                Return CType(Provider, Provider)
            End Get
        End Property
#End Region

#Region " Methods "
#Region " Select "
        ''' <summary>
        ''' Returns Nothing when the user has no row. Only the first row is read.
        ''' </summary>
        Public Overrides Function LoadByUserId(ByVal userId As Integer) As Model.Log.OfflineModificationLog
            Dim objectData As Model.Log.OfflineModificationLog
            Dim loadByUserIdReader As OfflineModificationLog_LoadByUserId
            Try
                loadByUserIdReader = New OfflineModificationLog_LoadByUserId(OfflineModificationLog_LoadByUserId_DR(userId))

                ' Read moves to the first row and returns False when the result set is empty,
                ' which leaves objectData unassigned.
                If loadByUserIdReader.Read Then
                    objectData = New Model.Log.OfflineModificationLog(DatabaseProvider)
                    ' UserId is taken from the argument. The wrapper maps a UserId column, but
                    ' that column is not used here.
                    objectData.UserId = userId
                    objectData.LastModified = loadByUserIdReader.LastModified
                    ' Both times stay Doubles exactly as read, with no conversion.
                    objectData.LastSync = loadByUserIdReader.LastSync
                End If
            Finally
                ' Closing the reader also closes its connection, because the reader was opened
                ' with CloseConnection.
                If loadByUserIdReader IsNot Nothing Then loadByUserIdReader.Close()
            End Try
            Return objectData
        End Function

        ''' <summary>
        ''' Returns the reader still bound to its open connection, so the caller owns both and must
        ''' close the reader.
        ''' </summary>
        Private Function OfflineModificationLog_LoadByUserId_DR(ByVal userId As Integer) As Microsoft.Data.SqlClient.SqlDataReader
            Dim oDB As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim oCmd As New Microsoft.Data.SqlClient.SqlCommand("OfflineModificationLog_LoadByUserId", oDB)
            oCmd.Parameters.Add("@UserId", SqlDbType.Int).Value = userId
            oCmd.CommandType = CommandType.StoredProcedure
            oDB.Open()
            ' CloseConnection is what lets LoadByUserId release the connection through the reader
            ' alone.
            Return oCmd.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

        ''' <summary>
        ''' Wraps the reader so each column is looked up by name once and then read by position.
        ''' </summary>
        Private Class OfflineModificationLog_LoadByUserId
            Inherits Provider.StoredProcedureWrapperBase
            Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub
            ''' <summary>
            ''' SqlDataReader.GetOrdinal throws IndexOutOfRangeException if the procedure's result
            ''' has no column with the given name.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _UserId = SQLDataReader.GetOrdinal("UserId")
                _LastModified = SQLDataReader.GetOrdinal("LastModified")
                _LastSync = SQLDataReader.GetOrdinal("LastSync")
            End Sub
            ''' <summary>
            ''' These fields hold column positions, not values.
            ''' </summary>
            Private _UserId As Integer
            Private _LastModified As Integer
            Private _LastSync As Integer

            Public ReadOnly Property UserId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_UserId)
                End Get
            End Property
            Public ReadOnly Property LastModified() As Double
                Get
                    Return GartaNiaDB.GetDouble(_LastModified)
                End Get
            End Property
            Public ReadOnly Property LastSync() As Double
                Get
                    Return GartaNiaDB.GetDouble(_LastSync)
                End Get
            End Property
        End Class
#End Region

#Region " Update "
        ''' <summary>
        ''' Runs OfflineModificationLog_UpdateLastSync for the given user and returns nothing. Any
        ''' server error surfaces as a SqlException.
        ''' </summary>
        Public Overrides Sub UpdateLastSync(ByVal userId As Integer)
            Dim oDB As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim oCmd As New Microsoft.Data.SqlClient.SqlCommand("OfflineModificationLog_UpdateLastSync", oDB)
            oCmd.Parameters.Add("@UserId", SqlDbType.Int).Value = userId
            oCmd.CommandType = CommandType.StoredProcedure
            ' Open is called before Try, so if Open fails there is nothing to close.
            oDB.Open()
            Try
                oCmd.ExecuteNonQuery()
            Finally
                ' Runs even when ExecuteNonQuery throws, so the connection is not left open after
                ' a server error.
                oDB.Close()
            End Try
        End Sub
#End Region

#End Region

    End Class
End Namespace
