' Runs the database side of unused-index tracking through stored procedures. An analyzer procedure
' streams rows that are mapped into a list of unused-index model objects. Two further procedures
' flag named indexes as sent or save an index name against an installation id. RunAnalyzer opens a
' reader, wraps it in a nested typed reader that resolves column positions by name, copies each
' row into a new model object, and closes the wrapper in a Finally block. Each write opens its own
' connection from the provider's connection string and closes it when done.
Imports GartaNia.Fundamentals.Database
Imports SqlClient = Microsoft.Data.SqlClient
Namespace Model.Providers.Database.Indexing
    Public Class UnusedIndexes
        Inherits Model.Providers.Indexing.UnusedIndexes

        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' Returns the inherited Provider; its ConnectionString is read by each of the three
        ''' database helpers below.
        ''' </summary>
        Private ReadOnly Property DatabaseProvider As Provider
            Get
                Return Provider
            End Get
        End Property

        Public Overrides Function RunAnalyzer(Optional selectOnly As Boolean =
                                              False) _
                                                  As _
                                                  GartaNiaObjectList(Of _
                                                  Model.Indexing.UnusedIndexes)
            Dim unusedIndexings As GartaNiaObjectList(Of Model.Indexing.UnusedIndexes) = New _
                                                                                         GartaNiaObjectList(Of _
                                                                                             Model.Indexing.UnusedIndexes)
            ' Declared outside the Try so the Finally can reach it; it stays Nothing if the reader
            ' cannot be obtained, which the Nothing check guards against.
            Dim indexings As DocumentsToUnusedIndex

            Try
                Dim dr As SqlClient.SqlDataReader = IndexUsageAnalyzer_DR(selectOnly)
                indexings = New DocumentsToUnusedIndex(dr)
                While indexings.Read()
                    ' A fresh model object is built per row with the same provider, so list
                    ' entries never share state.
                    Dim unusedIndexing As Model.Indexing.UnusedIndexes = New Model.Indexing.UnusedIndexes _
                                                                             (Provider)
                    FillProperties(unusedIndexing, indexings)
                    unusedIndexings.Add(unusedIndexing)
                End While
            Finally
                If indexings IsNot Nothing Then
                    indexings.Close()
                End If
            End Try


            Return unusedIndexings
        End Function

        Public Overrides Sub SetUnusedSent(indexesJSON As String, Optional sent As Boolean = True)
            'created this one to suppress the warning because the ByVal field is not listed in this method so we needed to add a new method with a different parameter to handle it properly
        End Sub

        ''' <summary>
        ''' Makes one IndexUsage_SetSent call per name, each on its own connection, so an error part
        ''' way leaves earlier names updated and later ones untouched; an empty array makes no
        ''' calls.
        ''' </summary>
        Public Overloads Sub SetUnusedSent(indexes As String(), Optional sent As Boolean = True)
            For Each indexName As String In indexes
                IndexUsageSetSent_DR(indexName, sent)
            Next
        End Sub

        ''' <summary>
        ''' Copies the current row only, so it must follow a successful Read, because the getters
        ''' read the live reader by stored column position.
        ''' </summary>
        Private Sub FillProperties(documentUnusedIndexing As Model.Indexing.UnusedIndexes,
                                   dr As DocumentsToUnusedIndex)
            documentUnusedIndexing.IsSent = dr.IsSent
            documentUnusedIndexing.IsUsed = dr.IsUsed
            documentUnusedIndexing.ReportCount = dr.ReportCount
            documentUnusedIndexing.IndexName = dr.IndexName
        End Sub


#Region "Database Access"
        Public Overrides Sub SaveUsedIndexes(indexName As String, installationId As Integer)
            SaveUsedIndexes_DR(indexName, installationId)
        End Sub

        ''' <summary>
        ''' The connection is opened here but handed off: CommandBehavior.CloseConnection makes
        ''' closing the returned reader close the connection, so the caller owns cleanup. The Catch
        ''' closes it only when ExecuteReader fails, since no reader then exists to do so.
        ''' </summary>
        Private Function IndexUsageAnalyzer_DR(Optional selectOnly As Boolean = False) As SqlClient.SqlDataReader
            Dim cn As SqlClient.SqlConnection = New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim cm As SqlClient.SqlCommand = New SqlClient.SqlCommand("IndexUsage_Analyzer", cn)
            cm.Parameters.Add("@SelectOnly", SqlDbType.Bit).Value = selectOnly
            cm.CommandType = CommandType.StoredProcedure
            cn.Open()
            Try
                Return cm.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                cn.Close()
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Sets the sent flag for one index name; the Finally closes the connection even when the
        ''' procedure raises an error.
        ''' </summary>
        Private Sub IndexUsageSetSent_DR(indexName As String,
                                         Optional sent As Boolean = True)
            Dim cn As SqlClient.SqlConnection = New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Try
                Dim cm As SqlClient.SqlCommand = New SqlClient.SqlCommand("IndexUsage_SetSent", cn)
                cm.Parameters.Add("@IndexName", SqlDbType.NVarChar).Value = indexName
                cm.Parameters.Add("@Sent", SqlDbType.Bit).Value = sent
                cm.CommandType = CommandType.StoredProcedure
                cn.Open()
                cm.ExecuteReader()
            Finally
                cn.Close()
            End Try
        End Sub

        ''' <summary>
        ''' Records one index name against an installation id; SaveUsedIndexes forwards here
        ''' unchanged.
        ''' </summary>
        Private Sub SaveUsedIndexes_DR(indexName As String, installationId As Integer)
            Dim cn As SqlClient.SqlConnection = New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Try
                Dim cm As SqlClient.SqlCommand = New SqlClient.SqlCommand("UnusedIndex_Save", cn)
                cm.Parameters.Add("@InstallationId", SqlDbType.Int).Value = installationId
                cm.Parameters.Add("@IndexName", SqlDbType.NVarChar).Value = indexName
                cm.CommandType = CommandType.StoredProcedure
                cn.Open()
                cm.ExecuteNonQuery()
            Finally
                cn.Close()
            End Try
        End Sub


        ''' <summary>
        ''' Typed view over the analyzer's result set. GetOrdinal looks up each column position once
        ''' by name, and each property then reads the current row at that position, so the column
        ''' order in the output can change without breaking the mapping.
        ''' </summary>
        Private Class DocumentsToUnusedIndex
            Inherits GartaNia.Fundamentals.Database.StoredProcedureWrapperBase


            Public Sub New(dataReader As SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub

#Region "Geting ordinals"
            ''' <summary>
            ''' These hold column positions, not row values, and mean nothing until GetOrdinal has
            ''' run.
            ''' </summary>
            Private _ReportCount As Integer
            Private _IsSent As Integer
            Private _IsUsed As Integer
            Private _IndexName As Integer

            'this call overrides the call in StoredProcedureWrapperBase that calls the SQLDatareader.GetOrdinal method
            Protected Overrides Sub GetOrdinal()
                _ReportCount = GartaNiaDB.SQLDataReader.GetOrdinal("ReportCount")
                _IsSent = GartaNiaDB.SQLDataReader.GetOrdinal("IsSent")
                _IsUsed = GartaNiaDB.SQLDataReader.GetOrdinal("IsUsed")
                _IndexName = GartaNiaDB.SQLDataReader.GetOrdinal("IndexName")
            End Sub
#End Region

            Public ReadOnly Property IndexName As String
                Get
                    Return GartaNiaDB.GetString(_IndexName)
                End Get
            End Property

            Public ReadOnly Property ReportCount As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ReportCount)
                End Get
            End Property

            Public ReadOnly Property IsSent As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_IsSent)
                End Get
            End Property

            Public ReadOnly Property IsUsed As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_IsUsed)
                End Get
            End Property

        End Class

#End Region

    End Class
End Namespace
