' Persists the links between a record of some table and taxonomy entries through SQL Server stored
' procedures, as the database-backed form of the taxonomy type provider. LoadByParent opens a
' reader for one table/record pair, wraps it in a typed column accessor and builds one
' TaxonomyType per row, with a Topic or Folder attached according to the Allowed column. SaveList
' brings the stored links in line with a caller's list, deleting stored links absent from the list
' and saving new ones, and IsTaxonomyTypeInList decides membership. Each call opens its own
' connection from the provider's connection string; the load reader's connection closes with the
' reader.
Imports Microsoft.Data
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Log
Imports GartaNia.Fundamentals.Model.HierachyItems

Namespace Model.Providers.Database.Taxonomy
    Public Class TaxonomyType
        Inherits Providers.Taxonomy.TaxonomyType


        Public Sub New(provider As Provider)
            MyBase.New(provider)

        End Sub
        ''' <summary>
        ''' Returns the inherited Provider unchanged; every method takes its connection string from
        ''' here.
        ''' </summary>
        Private ReadOnly Property DatabaseProvider As Provider
            Get
                Return Provider
            End Get
        End Property
        ''' <summary>
        ''' Removes one taxonomy type row by id through TaxonomyType_Delete; the Finally closes the
        ''' connection whether or not the procedure throws, and any exception still reaches the
        ''' caller.
        ''' </summary>
        Public Overrides Sub Delete(ByVal taxonomyTypeId As Integer)
            Dim sqlConnection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim sqlCommand As SqlClient.SqlCommand

            ' Create command
            sqlCommand = New SqlClient.SqlCommand("TaxonomyType_Delete", sqlConnection)
            ' add the parameters for the command object
            sqlCommand.Parameters.Add("@TaxonomyTypeId", SqlDbType.Int).Value = taxonomyTypeId

            ' define the command as stored procedure
            sqlCommand.CommandType = CommandType.StoredProcedure

            ' open connection and execute the store procedure
            sqlConnection.Open()
            Try
                sqlCommand.ExecuteNonQuery()
            Finally
                ' close the connection
                sqlConnection.Close()
            End Try

        End Sub
        ''' <summary>
        ''' Builds a fresh list on each call; when the procedure returns no rows the result is an
        ''' empty list, never Nothing.
        ''' </summary>
        Public Overrides Function LoadByParent(tableId As TableId, recordId As Integer) As GartaNiaObjectList(Of HierachyItems.Taxonomy.TaxonomyType)
            Dim taxonomyTypeList As New GartaNiaObjectList(Of HierachyItems.Taxonomy.TaxonomyType)
            Dim taxonomyType As HierachyItems.Taxonomy.TaxonomyType

            ' Each Read moves to the next row, and the wrapper's properties then return that row's
            ' columns.
            Using dataReader As TaxonomyTypeLoadByParent_Wrapper = New TaxonomyTypeLoadByParent_Wrapper(TaxonomyTypeLoadByParent(tableId, recordId))
                While dataReader.Read
                    ' Each row gets a new object constructed with this provider.
                    taxonomyType = New HierachyItems.Taxonomy.TaxonomyType(DatabaseProvider)
                    ' fill the properties of the node object
                    FillProperties(taxonomyType, dataReader)

                    ' now add node to collection
                    taxonomyTypeList.Add(taxonomyType)

                End While
            End Using

            Return taxonomyTypeList
        End Function
        ''' <summary>
        ''' Copies the four key columns onto the taxonomy type and builds its Taxonomy child from
        ''' the same row; the row's TaxonomyId becomes both the link's TaxonomyId and the child's
        ''' Id, so the two agree after a load.
        ''' </summary>
        Private Sub FillProperties(ByRef objectData As HierachyItems.Taxonomy.TaxonomyType, dr As TaxonomyTypeLoadByParent_Wrapper)

            With objectData
                .TaxonomyTypeId = dr.TaxonomyTypeId
                .RecordId = dr.RecordId
                .TableId = dr.TableId
                .TaxonomyId = dr.TaxonomyId

                ' Allowed picks the concrete child type: a row with Allowed true becomes a Topic,
                ' false becomes a Folder.
                If dr.Allowed Then
                    .Taxonomy = New HierachyItems.Taxonomy.Topic(DatabaseProvider)
                Else
                    .Taxonomy = New HierachyItems.Taxonomy.Folder(DatabaseProvider)
                End If

                With .Taxonomy
                    .Alias = dr.Alias
                    .DisplayName = dr.Name
                    .ParentId = dr.ParentId
                    .Description = dr.Description
                    .Id = dr.TaxonomyId
                End With

            End With

        End Sub
        ''' <summary>
        ''' Typed view over the LoadByParent result set: GetOrdinal records each column's position
        ''' by name, and each property reads the current row at that position through GartaNiaDB, so
        ''' the column order in the procedure's output does not matter but every named column must
        ''' be present.
        ''' </summary>
        Private Class TaxonomyTypeLoadByParent_Wrapper
            Inherits Provider.StoredProcedureWrapperBase

            ''' <summary>
            ''' All nine fields hold column ordinals, hence Integer even for the text and flag
            ''' columns; VB names are case-insensitive, so _TaxonomyId in GetOrdinal refers to
            ''' _taxonomyId here.
            ''' </summary>
            Private _TaxonomyTypeId, _TableId, _RecordId, _taxonomyId, _ParentId,
                _Alias, _Name, _Description, _Allowed As Integer

            Public Sub New(ByVal dataReader As SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub
            Protected Overrides Sub GetOrdinal()
                _TaxonomyTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("TaxonomyTypeId")
                _TableId = GartaNiaDB.SQLDataReader.GetOrdinal("TableId")
                _RecordId = GartaNiaDB.SQLDataReader.GetOrdinal("RecordId")
                _TaxonomyId = GartaNiaDB.SQLDataReader.GetOrdinal("TaxonomyId")
                _ParentId = GartaNiaDB.SQLDataReader.GetOrdinal("ParentId")
                _Alias = GartaNiaDB.SQLDataReader.GetOrdinal("Alias")
                _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
                _Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
                _Allowed = GartaNiaDB.SQLDataReader.GetOrdinal("Allowed")

            End Sub

            Public ReadOnly Property TaxonomyTypeId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_TaxonomyTypeId)
                End Get
            End Property
            Public ReadOnly Property TableId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_TableId)
                End Get
            End Property
            Public ReadOnly Property RecordId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_RecordId)
                End Get
            End Property
            Public ReadOnly Property TaxonomyId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_TaxonomyId)
                End Get
            End Property
            Public ReadOnly Property ParentId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ParentId)
                End Get
            End Property
            Public ReadOnly Property [Alias] As String
                Get
                    Return GartaNiaDB.GetString(_Alias)
                End Get
            End Property
            Public ReadOnly Property Name As String
                Get
                    Return GartaNiaDB.GetString(_Name)
                End Get
            End Property
            Public ReadOnly Property Description As String
                Get
                    Return GartaNiaDB.GetString(_Description)
                End Get
            End Property
            Public ReadOnly Property Allowed As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_Allowed)
                End Get
            End Property
        End Class
        ''' <summary>
        ''' Writes one link through TaxonomyType_Save using only TableId, RecordId and TaxonomyId;
        ''' TaxonomyTypeId is not passed to the procedure.
        ''' </summary>
        Public Overrides Sub Save(ByVal taxonomyType As HierachyItems.Taxonomy.TaxonomyType)

            Dim sqlConnection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Try
                Dim sqlCommand As SqlClient.SqlCommand = New SqlClient.SqlCommand("TaxonomyType_Save", sqlConnection)

                If sqlCommand IsNot Nothing Then

                    With taxonomyType

                        sqlCommand.Parameters.Add("@TableId", System.Data.SqlDbType.Int).Value = .TableId
                        sqlCommand.Parameters.Add("@RecordId", System.Data.SqlDbType.Int).Value = .RecordId
                        sqlCommand.Parameters.Add("@TaxonomyId", System.Data.SqlDbType.Int).Value = .TaxonomyId

                    End With

                    sqlCommand.Parameters.Add("@ReturnId", System.Data.SqlDbType.Int).Direction = System.Data.ParameterDirection.ReturnValue
                    sqlCommand.CommandType = System.Data.CommandType.StoredProcedure

                    sqlConnection.Open()

                    sqlCommand.ExecuteNonQuery()

                End If

            Finally
                sqlConnection.Close()
            End Try

        End Sub
        ''' <summary>
        ''' Makes the stored links for one table/record match the given list. Example: stored rows
        ''' for table 3, record 10 link taxonomies 7 and 8; the given list links 8 and 9 for the
        ''' same table and record, with ids matching no stored row: 7 is deleted, 8 matches by the
        ''' triple and is kept, 9 is saved.
        ''' </summary>
        Public Overrides Sub SaveList(ByVal taxonomyTypeList As GartaNiaObjectList(Of HierachyItems.Taxonomy.TaxonomyType), tableId As TableId, recordId As Integer, logEntryId As Integer, logEntryDataId As Integer, logActionType As GartaNia.Fundamentals.Model.Log.LogEntry.ActionType)
            Dim taxonomyTypes As GartaNiaObjectList(Of HierachyItems.Taxonomy.TaxonomyType)

            ' load all with table type and record id
            taxonomyTypes = LoadByParent(tableId, recordId)

            ' Both passes use the list loaded at the start; deletes run first, and the save pass
            ' still compares against that original snapshot rather than the database after the
            ' deletes.
            If taxonomyTypes IsNot Nothing AndAlso taxonomyTypes.Count > 0 Then

                ' run throught all objects of the loaded list
                For Each taxonomyType As HierachyItems.Taxonomy.TaxonomyType In taxonomyTypes
                    ' if the taxonomy type is not part of the given list, the taxonomy type is removed
                    If Not IsTaxonomyTypeInList(taxonomyTypeList, taxonomyType) Then
                        ' remove the taxonomy type
                        taxonomyType.Delete()

                    End If

                Next

                ' A Nothing list makes IsTaxonomyTypeInList return False for every stored row, so
                ' the first pass deletes all of them and this pass is skipped.
                If taxonomyTypeList IsNot Nothing Then
                    ' run throught all objects of the given list
                    For Each taxonomyType As HierachyItems.Taxonomy.TaxonomyType In taxonomyTypeList
                        ' if the taxonomy type is not part of the previous loaded list
                        If Not IsTaxonomyTypeInList(taxonomyTypes, taxonomyType) Then
                            ' save the taxonomy type
                            taxonomyType.Save()

                        End If

                    Next

                End If

            Else
                ' Nothing is stored yet, so every given item is written through this provider's
                ' own Save rather than the item's Save, with no membership check; duplicates
                ' within the given list are each saved.
                If taxonomyTypeList IsNot Nothing Then
                    ' run throught all taxonomy types of the given list
                    For Each taxonomyType As HierachyItems.Taxonomy.TaxonomyType In taxonomyTypeList
                        Save(taxonomyType)
                    Next

                End If

            End If

        End Sub
        ''' <summary>
        ''' Treats two links as the same when their TaxonomyTypeId values are equal, or when
        ''' RecordId, TableId and TaxonomyId all match; the triple test lets an item whose id
        ''' matches no stored row still be recognised as that row. An empty or Nothing list yields
        ''' False.
        ''' </summary>
        Private Function IsTaxonomyTypeInList(taxonomyTypeList As GartaNiaObjectList(Of HierachyItems.Taxonomy.TaxonomyType), taxonomyType As HierachyItems.Taxonomy.TaxonomyType) As Boolean

            If taxonomyTypeList Is Nothing OrElse taxonomyTypeList.Count = 0 Then
                Return False
            End If

            For Each taxonomyTypeToCheck As HierachyItems.Taxonomy.TaxonomyType In taxonomyTypeList
                ' check if the corresponding record exists
                If taxonomyTypeToCheck.TaxonomyTypeId = taxonomyType.TaxonomyTypeId Then
                    Return True

                ElseIf taxonomyTypeToCheck.RecordId = taxonomyType.RecordId And
                                taxonomyTypeToCheck.TableId = taxonomyType.TableId And
                                taxonomyTypeToCheck.TaxonomyId = taxonomyType.TaxonomyId Then

                    Return True

                End If

            Next

            Return False

        End Function

        ''' <summary>
        ''' Returns a reader opened with CloseConnection, so the connection stays open while the
        ''' reader is read and closes when the reader is closed; the caller owns the reader.
        ''' </summary>
        Private Function TaxonomyTypeLoadByParent(tableId As TableId, recordId As Integer) As SqlClient.SqlDataReader
            Dim sqlConnection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim sqlCommand As New SqlClient.SqlCommand("TaxonomyType_LoadByParent", sqlConnection)

            sqlCommand.Parameters.Add("@TableId", SqlDbType.Int).Value = tableId
            sqlCommand.Parameters.Add("@RecordId", SqlDbType.Int).Value = recordId

            sqlCommand.CommandType = CommandType.StoredProcedure
            sqlConnection.Open()
            Try
                Return sqlCommand.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                sqlConnection.Close()
                Throw
            End Try

        End Function

    End Class
End Namespace
