' Reads from SQL Server the last-modified value kept for each node type, either all rows at once
' or the row for one node type. Each public method gets an open reader from a private _DR helper
' that runs a stored procedure. It wraps that reader in a nested class that maps the NodeType and
' LastModified columns by name. It then copies rows into model ModificationLog objects bound to
' the same database provider, and closing the wrapper in a Finally ends each call.
Namespace Model.Providers.Database
    Public Class ModificationLog
        Inherits Model.Providers.Log.ModificationLog

#Region " Constructors "
        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub
#End Region

#Region " Variables and Properties "
        Private ReadOnly Property DatabaseProvider() As Provider
            Get
                Return CType(Provider, Provider)
            End Get
        End Property
#End Region

#Region " Methods "
#Region " Select "
        ''' <summary>
        ''' Returns every row of ModificationLog_LoadAll keyed by node type; an empty result gives
        ''' an empty dictionary.
        ''' </summary>
        Public Overrides Function LoadAll() As GartaNiaDictionary(Of Enums.NodeType, Model.Log.ModificationLog)
            Dim objectList As New GartaNiaDictionary(Of Enums.NodeType, Model.Log.ModificationLog)
            Dim loadAllReader As ModificationLog_LoadAll
            Try
                loadAllReader = New ModificationLog_LoadAll(ModificationLog_LoadAll_DR())
                While loadAllReader.Read
                    Dim objectData = New Model.Log.ModificationLog(DatabaseProvider)
                    ' The stored integer is cast to the NodeType enum without checking, so a value
                    ' with no matching member is kept as that raw number.
                    objectData.NodeType = CType(loadAllReader.NodeType, Enums.NodeType)
                    objectData.LastModified = loadAllReader.LastModified

                    objectList.Add(objectData.NodeType, objectData)
                End While
            Finally
                If loadAllReader IsNot Nothing Then loadAllReader.Close()
            End Try
            Return objectList
        End Function

        ''' <summary>
        ''' Follows the same pattern as the other _DR helpers: the reader owns the connection, and a
        ''' failure in ExecuteReader closes the connection before rethrowing.
        ''' </summary>
        Private Function ModificationLog_LoadAll_DR() As Microsoft.Data.SqlClient.SqlDataReader
            Dim oDB As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim oCmd As New Microsoft.Data.SqlClient.SqlCommand("ModificationLog_LoadAll", oDB)
            oCmd.CommandType = CommandType.StoredProcedure
            oDB.Open()
            Try
                Return oCmd.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                oDB.Close()
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Loads the entry for one node type. Only the first row is read, and when the procedure
        ''' returns no row the method returns Nothing, so callers must check for it.
        ''' </summary>
        Public Overrides Function LoadByNodeType(ByVal nodeType As Enums.NodeType) As Model.Log.ModificationLog
            Dim objectData As Model.Log.ModificationLog
            Dim loadByNodeTypeReader As ModificationLog_LoadByNodeType
            Try
                loadByNodeTypeReader = New ModificationLog_LoadByNodeType(ModificationLog_LoadByNodeType_DR(nodeType))

                If loadByNodeTypeReader.Read Then
                    objectData = New Model.Log.ModificationLog(DatabaseProvider)
                    objectData.NodeType = CType(loadByNodeTypeReader.NodeType, Enums.NodeType)
                    objectData.LastModified = loadByNodeTypeReader.LastModified
                End If
            Finally
                If loadByNodeTypeReader IsNot Nothing Then loadByNodeTypeReader.Close()
            End Try
            Return objectData
        End Function

        Private Function ModificationLog_LoadByNodeType_DR(ByVal nodeType As Enums.NodeType) As Microsoft.Data.SqlClient.SqlDataReader
            Dim oDB As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim oCmd As New Microsoft.Data.SqlClient.SqlCommand("ModificationLog_LoadByNodeType", oDB)
            ' The enum is sent as its underlying integer, the same form in which NodeType is read
            ' back.
            oCmd.Parameters.Add("@NodeType", SqlDbType.Int).Value = CInt(nodeType)
            oCmd.CommandType = CommandType.StoredProcedure
            oDB.Open()
            Try
                Return oCmd.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                oDB.Close()
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Column mapping for ModificationLog_LoadAll. It matches the LoadByNodeType wrapper column
        ''' for column, but each class stays tied to its own procedure.
        ''' </summary>
        Private Class ModificationLog_LoadAll
            Inherits Provider.StoredProcedureWrapperBase
            Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub
            ''' <summary>
            ''' Ordinals are looked up by name once per reader, so a missing column fails here with
            ''' IndexOutOfRangeException rather than in a getter.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _NodeType = SQLDataReader.GetOrdinal("NodeType")
                _LastModified = SQLDataReader.GetOrdinal("LastModified")
            End Sub
            Private _NodeType As Integer
            Private _LastModified As Integer

            Public ReadOnly Property NodeType() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_NodeType)
                End Get
            End Property
            ''' <summary>
            ''' LastModified is read as a Double rather than as a date, and the value is copied into
            ''' the model unchanged.
            ''' </summary>
            Public ReadOnly Property LastModified() As Double
                Get
                    Return GartaNiaDB.GetDouble(_LastModified)
                End Get
            End Property
        End Class

        Private Class ModificationLog_LoadByNodeType
            Inherits Provider.StoredProcedureWrapperBase
            Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub
            ''' <summary>
            ''' Resolves both columns by name for the single-row procedure; a missing column fails
            ''' here with IndexOutOfRangeException.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _NodeType = SQLDataReader.GetOrdinal("NodeType")
                _LastModified = SQLDataReader.GetOrdinal("LastModified")
            End Sub
            Private _NodeType As Integer
            Private _LastModified As Integer

            Public ReadOnly Property NodeType() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_NodeType)
                End Get
            End Property
            ''' <summary>
            ''' Read as a Double, the same as in the LoadAll wrapper, so both load paths produce
            ''' identical LastModified values.
            ''' </summary>
            Public ReadOnly Property LastModified() As Double
                Get
                    Return GartaNiaDB.GetDouble(_LastModified)
                End Get
            End Property
        End Class


#End Region

#End Region

    End Class
End Namespace
