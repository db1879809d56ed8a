' Provides the SQL Server storage for search result view columns by calling named stored
' procedures through Microsoft.Data.SqlClient. Loading wraps the reader from
' LoadBySearchResultViewId_DR in a private typed wrapper, copies each row into a new model column
' with FillProperties, and loads that column's cell formatting rules. Saving writes the column row
' first and stores the returned id on the model. UpdateCellFormattingRules then uses that id to
' bring the stored rules in line with the model's rule list. Every method takes its connection
' string from the shared provider, and every connection it opens is closed in a Finally block or
' when the reader is closed.
Imports System.Data
Imports Microsoft.Data.SqlClient

Namespace Model.Providers.Database

    Public Class SearchResultViewColumn
        Inherits Model.Providers.SearchResultViewColumn

#Region "Constructor"
        Public Sub New(provider As GartaNia.Fundamentals.Model.Provider)
            MyBase.New(provider)
        End Sub
#End Region 'Constructor	

#Region "DatabaseProvider"
        ''' <summary>
        ''' Every database call in this class needs this cast, so the provider passed to the
        ''' constructor must be a database Provider or the cast throws.
        ''' </summary>
        Private ReadOnly Property DatabaseProvider() As Model.Providers.Database.Provider
            Get
                Return CType(Provider, Model.Providers.Database.Provider)
            End Get
        End Property
#End Region 'DatabaseProvider

#Region "Delete"

        ''' <summary>
        ''' Runs the delete procedure for one column id. The Finally block closes the connection
        ''' even when the command fails, and the exception still reaches the caller.
        ''' </summary>
        Public Overrides Sub Delete(searchResultViewColumnId As Integer)

            Dim sqlConnection As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("SearchResultViewColumn_Delete", sqlConnection)

            Try

                cmd.Parameters.Add("@SearchResultViewColumnId", SqlDbType.Int).Value = searchResultViewColumnId
                cmd.CommandType = CommandType.StoredProcedure

                sqlConnection.Open()
                cmd.ExecuteNonQuery()

            Finally
                sqlConnection.Close()
            End Try

        End Sub

        ''' <summary>
        ''' Works like Delete but sends the parent view id, so the stored procedure decides which
        ''' columns of that view are removed.
        ''' </summary>
        Public Overrides Sub DeleteBySearchResultViewId(searchResultViewId As Integer)

            Dim sqlConnection As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("SearchResultViewColumn_DeleteBySearchResultViewId", sqlConnection)

            Try

                cmd.Parameters.Add("@SearchResultViewId", SqlDbType.Int).Value = searchResultViewId
                cmd.CommandType = CommandType.StoredProcedure

                sqlConnection.Open()
                cmd.ExecuteNonQuery()

            Finally
                sqlConnection.Close()
            End Try

        End Sub

#End Region 'Delete

#Region "LoadBySearchResultViewId"

        ''' <summary>
        ''' Returns one model per row in reader order, and an empty list when the view has no
        ''' columns.
        ''' </summary>
        Public Overrides Function LoadBySearchResultViewId(searchResultViewId As Integer) As GartaNiaObjectList(Of Model.SearchResultViewColumn)

            Dim objectsList As New GartaNiaObjectList(Of Model.SearchResultViewColumn)
            Dim objectData As Model.SearchResultViewColumn
            Dim dataReader As LoadBySearchResultViewIdDR = Nothing

            Try
                ' The wrapper reads by column position, so it depends on the column names in the
                ' procedure's result set.
                dataReader = New LoadBySearchResultViewIdDR(LoadBySearchResultViewId_DR(searchResultViewId))
                Do While dataReader.Read
                    objectData = Model.SearchResultViewColumn.Create(DatabaseProvider)
                    FillProperties(objectData, dataReader)
                    objectsList.Add(objectData)
                Loop
            Finally
                If dataReader IsNot Nothing Then
                    ' dataReader stays Nothing if opening the reader failed, which is why it is
                    ' checked before Close. Closing it also closes the connection because of
                    ' CommandBehavior.CloseConnection.
                    dataReader.Close()
                End If
            End Try

            Return objectsList

        End Function

        ''' <summary>
        ''' Copies one reader row into the model, converting stored integers to enums, and then
        ''' loads the column's formatting rules, which costs one more query for every row.
        ''' </summary>
        Private Sub FillProperties(objectData As Model.SearchResultViewColumn, dr As LoadBySearchResultViewIdDR)

            With objectData
                .SearchResultViewColumnId = dr.SearchResultViewColumnId
                .SearchResultViewId = dr.SearchResultViewId
                .FieldName = dr.FieldName
                ' CType on an enum does not check the integer, so a stored value with no matching
                ' member is kept as a raw number.
                .Type = CType(dr.Type, Enums.Designer.BaseFieldType)
                .Sorting = CType(dr.Sorting, Enums.SortMode)
                .SortOrder = dr.SortOrder
                .ColumnIndex = dr.ColumnIndex
                .Caption = dr.Caption
                .Width = dr.Width
                .NumericPattern = dr.NumericPattern

                ' The key from this row is used as the parent id, with the column node type, to
                ' select its rules.
                .CellFormattingRules = DatabaseProvider.ExplorerCellFormattingRule.LoadByParent(.SearchResultViewColumnId, Enums.NodeType.SearchResultViewColumn)
            End With

        End Sub

        ''' <summary>
        ''' The reader owns the connection because of CommandBehavior.CloseConnection, so the caller
        ''' must close the reader to release it.
        ''' </summary>
        Private Function LoadBySearchResultViewId_DR(searchResultViewId As Integer) As SqlDataReader

            Dim sqlConnection As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("SearchResultViewColumn_LoadBySearchResultViewId", sqlConnection)

            cmd.Parameters.Add("@SearchResultViewId", SqlDbType.Int).Value = searchResultViewId
            cmd.CommandType = CommandType.StoredProcedure

            sqlConnection.Open()
            Try
                Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                ' If ExecuteReader throws, no reader exists to close the connection, so it is
                ' closed here before the exception is rethrown.
                sqlConnection.Close()
                Throw
            End Try

        End Function

        ''' <summary>
        ''' Typed access to the current row of the load procedure. Each named property reads its own
        ''' cached column position.
        ''' </summary>
        Private Class LoadBySearchResultViewIdDR
            Inherits GartaNia.Fundamentals.Model.Providers.Database.Provider.StoredProcedureWrapperBase

            ''' <summary>
            ''' These Integer fields hold column positions, not values, including the ones behind
            ''' the string properties FieldName, NumericPattern and Caption.
            ''' </summary>
            Private _SearchResultViewColumnId As Integer
            Private _SearchResultViewId As Integer
            Private _FieldName As Integer
            Private _Type As Integer
            Private _Width As Integer
            Private _Sorting As Integer
            Private _SortOrder As Integer
            Private _ColumnIndex As Integer
            Private _NumericPattern As Integer
            Private _Caption As Integer

            Public Sub New(dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' Resolves every column position by name once, so a renamed or missing column fails
            ''' here rather than on a later read.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _SearchResultViewColumnId = GartaNiaDB.SQLDataReader.GetOrdinal("SearchResultViewColumnId")
                _SearchResultViewId = GartaNiaDB.SQLDataReader.GetOrdinal("SearchResultViewId")
                _FieldName = GartaNiaDB.SQLDataReader.GetOrdinal("FieldName")
                _Type = GartaNiaDB.SQLDataReader.GetOrdinal("Type")
                _Width = GartaNiaDB.SQLDataReader.GetOrdinal("Width")
                _Sorting = GartaNiaDB.SQLDataReader.GetOrdinal("Sorting")
                _SortOrder = GartaNiaDB.SQLDataReader.GetOrdinal("SortOrder")
                _ColumnIndex = GartaNiaDB.SQLDataReader.GetOrdinal("ColumnIndex")
                _NumericPattern = GartaNiaDB.SQLDataReader.GetOrdinal("NumericPattern")
                _Caption = GartaNiaDB.SQLDataReader.GetOrdinal("Caption")
            End Sub

            Public ReadOnly Property SearchResultViewColumnId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_SearchResultViewColumnId)
                End Get
            End Property

            Public ReadOnly Property SearchResultViewId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_SearchResultViewId)
                End Get
            End Property

            Public ReadOnly Property FieldName As String
                Get
                    Return GartaNiaDB.GetString(_FieldName)
                End Get
            End Property

            Public ReadOnly Property Type As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Type)
                End Get
            End Property

            Public ReadOnly Property Width As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Width)
                End Get
            End Property

            Public ReadOnly Property Sorting As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Sorting)
                End Get
            End Property

            Public ReadOnly Property SortOrder As Integer
                Get
                    Return GartaNiaDB.GetInteger(_SortOrder)
                End Get
            End Property

            Public ReadOnly Property ColumnIndex As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ColumnIndex)
                End Get
            End Property

            Public ReadOnly Property NumericPattern As String
                Get
                    Return GartaNiaDB.GetString(_NumericPattern)
                End Get
            End Property

            Public ReadOnly Property Caption As String
                Get
                    Return GartaNiaDB.GetString(_Caption)
                End Get
            End Property

        End Class

#End Region 'LoadBySearchResultViewId

#Region "Save"

        ''' <summary>
        ''' Returns the id from the procedure's return value and writes it back to the model. An id
        ''' of 0 most likely asks the procedure to insert, though that happens on the database side.
        ''' </summary>
        Public Overrides Function Save(searchResultViewColumn As Model.SearchResultViewColumn) As Integer

            Dim result As Integer

            Dim sqlConnection As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("SearchResultViewColumn_Save", sqlConnection)

            Try

                With cmd.Parameters
                    .Add("@SearchResultViewColumnId", SqlDbType.Int).Value = searchResultViewColumn.SearchResultViewColumnId
                    .Add("@SearchResultViewId", SqlDbType.Int).Value = searchResultViewColumn.SearchResultViewId
                    .Add("@FieldName", SqlDbType.NVarChar, 50).Value = searchResultViewColumn.FieldName
                    ' Saves CaptionWithoutLabel, while loading fills Caption, so the text written
                    ' and the text read can differ.
                    .Add("@Caption", SqlDbType.NVarChar, 100).Value = searchResultViewColumn.CaptionWithoutLabel
                    .Add("@Type", SqlDbType.Int).Value = searchResultViewColumn.Type
                    .Add("@Width", SqlDbType.Int).Value = searchResultViewColumn.Width
                    .Add("@Sorting", SqlDbType.Int).Value = searchResultViewColumn.Sorting
                    .Add("@SortOrder", SqlDbType.Int).Value = searchResultViewColumn.SortOrder
                    .Add("@ColumnIndex", SqlDbType.Int).Value = searchResultViewColumn.ColumnIndex
                    .Add("@NumericPattern", SqlDbType.NVarChar, 255).Value = searchResultViewColumn.NumericPattern
                    ' Declared as ReturnValue, this parameter receives the integer from the
                    ' procedure's RETURN statement after ExecuteNonQuery.
                    .Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
                End With
                cmd.CommandType = CommandType.StoredProcedure

                sqlConnection.Open()
                cmd.ExecuteNonQuery()
                result = CType(cmd.Parameters("@ReturnId").Value, Integer)

                ' Update the actual searchResultViewColumn data
                searchResultViewColumn.SearchResultViewColumnId = result

            Catch ex As Exception
                ' Any exception returns 0. The Finally block still closes the connection, and the
                ' formatting rules are not touched.
                Return 0
            Finally
                sqlConnection.Close()
            End Try

            ' Runs only after a successful save, so the model already holds its database id when
            ' the rules get their parent.
            UpdateCellFormattingRules(searchResultViewColumn)

            Return result

        End Function

        ''' <summary>
        ''' Synchronizes rules in two passes: first it deletes stored rules that the model no longer
        ''' lists, then it saves every rule the model holds.
        ''' </summary>
        Private Sub UpdateCellFormattingRules(searchResultViewColumn As Model.SearchResultViewColumn)

            ' Rules cannot be tied to a column without a positive id, so a null column or an
            ' unsaved one is skipped.
            If searchResultViewColumn IsNot Nothing AndAlso searchResultViewColumn.SearchResultViewColumnId > 0 Then

                ' Get the formatting rules from the database so we have their id's. (The ones passed and created by the client don't have an Id.)
                Dim rules = DatabaseProvider.ExplorerCellFormattingRule.LoadByParent(searchResultViewColumn.SearchResultViewColumnId, Enums.NodeType.SearchResultViewColumn)
                ' A null result is treated as no stored rules, so the delete pass does nothing.
                If rules Is Nothing Then
                    rules = New GartaNiaObjectList(Of Model.Explorers.ExplorerCellFormattingRule)
                End If

                For Each currentRule In rules
                    ' Matches by rule id. Example: stored rules 5 and 7 and a model list of 7 plus
                    ' a new rule with no id means 5 is deleted, then 7 and the new rule are saved.
                    If searchResultViewColumn.CellFormattingRules.Where(Function(o) o.ExplorerCellFormattingRuleId = currentRule.ExplorerCellFormattingRuleId).Count = 0 Then
                        currentRule.Delete()
                    End If
                Next

                ' Store the formatting rules of the column (whether it's created or updated)
                For Each currentRule In searchResultViewColumn.CellFormattingRules
                    ' Each rule is pointed at this column before saving, which attaches rules
                    ' created on the client with no parent yet.
                    currentRule.ParentId = searchResultViewColumn.SearchResultViewColumnId
                    currentRule.ParentNodeType = Enums.NodeType.SearchResultViewColumn
                    currentRule.Save()
                Next

            End If

        End Sub

#End Region 'Save

    End Class

End Namespace
