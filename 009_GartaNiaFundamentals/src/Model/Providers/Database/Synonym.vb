' Stores synonym words and the pairwise relations between them through stored procedures. Save
' writes the main word to get its id and then applies the model's deleted, added and edited
' related words, each as a separate call with its own connection. LoadAll turns a flat result of
' word and related word rows into one model per word with sorted related words. LoadById finds a
' single word and fills its related words through LoadByWord. Each load uses a private wrapper
' class that caches column positions on the returned reader.
Imports Microsoft.Data.SqlClient

Namespace Model.Providers.Database
    Public Class Synonym
        Inherits Model.Providers.Search.Synonym

#Region "New"
        Public Sub New(provider As GartaNia.Fundamentals.Model.Provider)
            MyBase.New(provider)
        End Sub
#End Region 'New	

#Region "DatabaseProvider"
        ''' <summary>
        ''' The provider given to the constructor must be a database Provider, because every call
        ''' here reads its connection string through this cast.
        ''' </summary>
        Private ReadOnly Property DatabaseProvider() As Model.Providers.Database.Provider
            Get
                Return CType(Provider, Model.Providers.Database.Provider)
            End Get
        End Property
#End Region 'DatabaseProvider

#Region "Save"
        ''' <summary>
        ''' The order matters: the main word's id must exist before any relation is written, because
        ''' InsertRelation and DeleteRelation send it as the first id.
        ''' </summary>
        Public Overrides Function Save(synonym As Model.Synonym) As Integer

            ' The id is written back to the model right away, which a new word needs before its
            ' relations are saved.
            synonym.SynonymId = SaveSynonym(synonym)

            ' Deleted entries still carry their stored id, and that id identifies the relation to
            ' remove.
            For Each relatedSynonym In synonym.DeletedSynonyms
                DeleteRelation(synonym, relatedSynonym)
            Next
            ' SaveWord returns the id for the word text, so an added entry needs only its word to
            ' be related.
            For Each relatedSynonym In synonym.AddedSynonyms
                relatedSynonym.SynonymId = SaveWord(relatedSynonym.Word)
                InsertRelation(synonym, relatedSynonym)
            Next
            For Each relatedSynonym In synonym.EditedSynonyms
                ' The old relation is removed before SynonymId is overwritten. Reversing these two
                ' lines would delete the relation to the new word instead of the old one.
                DeleteRelation(synonym, relatedSynonym)
                relatedSynonym.SynonymId = SaveWord(relatedSynonym.Word)
                InsertRelation(synonym, relatedSynonym)
            Next

            Return synonym.SynonymId

        End Function

        ''' <summary>
        ''' Saves the main word and returns the procedure's return value as its id. Exceptions are
        ''' not caught here and reach Save.
        ''' </summary>
        Private Function SaveSynonym(synonym As Model.Synonym) As Integer

            Dim sqlConnection As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("Synonym_Save", sqlConnection)

            Try

                With cmd.Parameters
                    .Add("@SynonymId", SqlDbType.Int).Value = synonym.SynonymId
                    .Add("@Word", SqlDbType.NVarChar, 255).Value = synonym.Word
                    .Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
                End With
                cmd.CommandType = CommandType.StoredProcedure

                sqlConnection.Open()
                cmd.ExecuteNonQuery()
                Return CType(cmd.Parameters("@ReturnId").Value, Integer)

            Finally
                sqlConnection.Close()
            End Try

        End Function

        ''' <summary>
        ''' Sends only the word text, so a related word is found or stored by its text, and the
        ''' returned id is used as the relation's second id.
        ''' </summary>
        Private Function SaveWord(word As String) As Integer

            Dim sqlConnection As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("Synonym_SaveWord", sqlConnection)

            Try

                With cmd.Parameters
                    .Add("@Word", SqlDbType.NVarChar, 255).Value = word
                    .Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
                End With
                cmd.CommandType = CommandType.StoredProcedure

                sqlConnection.Open()
                cmd.ExecuteNonQuery()
                Return CType(cmd.Parameters("@ReturnId").Value, Integer)

            Finally
                sqlConnection.Close()
            End Try

        End Function

#End Region 'Save

#Region "Delete"
        ''' <summary>
        ''' Deletes one word by id. Whether its relations are removed as well depends on the stored
        ''' procedure.
        ''' </summary>
        Public Overrides Sub Delete(synonymId As Integer)

            Dim sqlConnection As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("Synonym_Delete", sqlConnection)

            Try

                cmd.Parameters.Add("@SynonymId", SqlDbType.Int).Value = synonymId
                cmd.CommandType = CommandType.StoredProcedure

                sqlConnection.Open()
                cmd.ExecuteNonQuery()

            Finally
                sqlConnection.Close()
            End Try

        End Sub

#End Region 'Delete

#Region "LoadAll"
        ''' <summary>
        ''' Builds one model per distinct SynonymId, even though the procedure may return several
        ''' rows for the same word.
        ''' </summary>
        Public Overrides Function LoadAll() As GartaNiaObjectList(Of Model.Synonym)
            Dim result As New GartaNiaObjectList(Of Model.Synonym)
            Dim dr As SynonymLoadAll = Nothing
            Try
                dr = New SynonymLoadAll(SynonymLoadAll_DR())
                Do While dr.Read()
                    AddSynonym(result, dr)
                Loop
            Finally
                If dr IsNot Nothing Then
                    dr.Close()
                End If
            End Try
            ' Sorts each word's related words by Word ascending, so callers get them in
            ' alphabetical order whatever order the rows arrived in.
            If result.Count > 0 Then
                For Each currentSynonym In result
                    If currentSynonym.RelatedSynonyms.Count > 0 Then
                        currentSynonym.RelatedSynonyms.Sort("Word", System.ComponentModel.ListSortDirection.Ascending)
                    End If
                Next
            End If
            Return result
        End Function

        ''' <summary>
        ''' Groups rows by SynonymId. Rows (1, car, 2, auto), (1, car, 3, vehicle) and (4, bike, no
        ''' relation) give car with two related words and bike with none.
        ''' </summary>
        Private Sub AddSynonym(ByRef SynonymList As GartaNiaObjectList(Of Model.Synonym), dr As SynonymLoadAll)

            Dim targetSynonym As Model.Synonym
            ' The first row for an id creates the model. Later rows reuse the model found below,
            ' so Word is read from the first row only.
            If SynonymList.Where(Function(s) s.SynonymId = dr.SynonymId).Count = 0 Then
                targetSynonym = New Model.Synonym(DatabaseProvider)
                targetSynonym.SynonymId = dr.SynonymId
                targetSynonym.Word = dr.Word
                SynonymList.Add(targetSynonym)
            Else
                targetSynonym = SynonymList.Where(Function(s) s.SynonymId = dr.SynonymId).First
            End If
            ' Only a positive related id adds a related word, so a row for a word with no
            ' relations still adds the word itself.
            If dr.RelatedSynonymId > 0 Then
                Dim relatedSynonym As New Model.Synonym(DatabaseProvider)
                relatedSynonym.SynonymId = dr.RelatedSynonymId
                relatedSynonym.Word = dr.RelatedWord
                targetSynonym.RelatedSynonyms.Add(relatedSynonym)
            End If

        End Sub

        ''' <summary>
        ''' The connection is released when the caller closes the reader, because of
        ''' CommandBehavior.CloseConnection.
        ''' </summary>
        Private Function SynonymLoadAll_DR() As SqlDataReader

            Dim sqlConnection As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("Synonym_LoadAll", sqlConnection)

            cmd.CommandType = CommandType.StoredProcedure

            sqlConnection.Open()
            Return cmd.ExecuteReader(CommandBehavior.CloseConnection)

        End Function

        ''' <summary>
        ''' Typed access to a row of the load-all procedure: a word and, optionally, one related
        ''' word.
        ''' </summary>
        Private Class SynonymLoadAll
            Inherits GartaNia.Fundamentals.Model.Providers.Database.Provider.StoredProcedureWrapperBase

            Private _SynonymId As Integer
            ''' <summary>
            ''' Like the other underscore fields, this holds a column position, not the word text.
            ''' </summary>
            Private _Word As Integer
            Private _RelatedSynonymId As Integer
            Private _RelatedWord As Integer

            Public Sub New(dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            Protected Overrides Sub GetOrdinal()
                _SynonymId = GartaNiaDB.SQLDataReader.GetOrdinal("SynonymId")
                _Word = GartaNiaDB.SQLDataReader.GetOrdinal("Word")
                _RelatedSynonymId = GartaNiaDB.SQLDataReader.GetOrdinal("RelatedSynonymId")
                _RelatedWord = GartaNiaDB.SQLDataReader.GetOrdinal("RelatedWord")
            End Sub

            Public ReadOnly Property SynonymId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_SynonymId)
                End Get
            End Property

            Public ReadOnly Property Word As String
                Get
                    Return GartaNiaDB.GetString(_Word)
                End Get
            End Property

            Public ReadOnly Property RelatedSynonymId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_RelatedSynonymId)
                End Get
            End Property

            Public ReadOnly Property RelatedWord As String
                Get
                    Return GartaNiaDB.GetString(_RelatedWord)
                End Get
            End Property

        End Class

#End Region 'LoadAll

#Region "LoadByWord"
        ''' <summary>
        ''' Returns a model with id and word for each row the procedure returns for this word.
        ''' LoadById uses it to fill related words.
        ''' </summary>
        Public Overrides Function LoadByWord(word As String) As GartaNiaObjectList(Of Model.Synonym)
            Dim dr As SynonymLoadByWord = Nothing
            Dim result As New GartaNiaObjectList(Of Model.Synonym)
            Try
                dr = New SynonymLoadByWord(SynonymLoadByWord_DR(word))
                ' The empty Catch below hides any failure, so the caller gets the rows read before
                ' the failure, or an empty list, and never an exception.
                Do While dr.Read()
                    Dim currentSynonym As New Model.Synonym(DatabaseProvider)
                    currentSynonym.SynonymId = dr.SynonymId
                    currentSynonym.Word = dr.Word
                    result.Add(currentSynonym)
                Loop
            Catch
            Finally
                If dr IsNot Nothing Then
                    dr.Close()
                End If
            End Try
            Return result
        End Function

        ''' <summary>
        ''' The word is sent as an NVarChar(255) parameter. If ExecuteReader fails, the connection
        ''' is closed before the exception is rethrown.
        ''' </summary>
        Private Function SynonymLoadByWord_DR(word As String) As SqlDataReader

            Dim sqlConnection As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("Synonym_LoadByWord", sqlConnection)

            cmd.Parameters.Add("@Word", SqlDbType.NVarChar, 255).Value = word
            cmd.CommandType = CommandType.StoredProcedure

            sqlConnection.Open()
            Try
                Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                sqlConnection.Close()
                Throw
            End Try

        End Function

        ''' <summary>
        ''' Reads the id and word columns of the load-by-word result by cached position.
        ''' </summary>
        Private Class SynonymLoadByWord
            Inherits GartaNia.Fundamentals.Model.Providers.Database.Provider.StoredProcedureWrapperBase

            Private _SynonymId As Integer
            Private _Word As Integer

            Public Sub New(dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            Protected Overrides Sub GetOrdinal()
                _SynonymId = GartaNiaDB.SQLDataReader.GetOrdinal("SynonymId")
                _Word = GartaNiaDB.SQLDataReader.GetOrdinal("Word")
            End Sub

            Public ReadOnly Property SynonymId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_SynonymId)
                End Get
            End Property

            Public ReadOnly Property Word As String
                Get
                    Return GartaNiaDB.GetString(_Word)
                End Get
            End Property

        End Class

#End Region 'LoadByWord

#Region "CheckName"
        ''' <summary>
        ''' Returns the procedure's return value as a Boolean. The current id is sent with the word,
        ''' so the check can take the word's own row into account.
        ''' </summary>
        Public Overrides Function CheckName(synonymId As Integer, word As String) As Boolean

            Dim sqlConnection As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("Synonym_CheckName", sqlConnection)

            Try

                cmd.Parameters.Add("@SynonymId", SqlDbType.Int).Value = synonymId
                cmd.Parameters.Add("@Word", SqlDbType.NVarChar, 255).Value = word
                ' A ReturnValue parameter receives the procedure's integer return code, whatever
                ' type is declared for it here, and CType turns it into a Boolean (0 is False, any
                ' other value is True).
                cmd.Parameters.Add("@ReturnResult", SqlDbType.Bit).Direction = ParameterDirection.ReturnValue
                cmd.CommandType = CommandType.StoredProcedure

                sqlConnection.Open()
                cmd.ExecuteNonQuery()
                Return CType(cmd.Parameters("@ReturnResult").Value, Boolean)

            Finally
                sqlConnection.Close()
            End Try

        End Function
#End Region 'CheckName

#Region "InsertRelation"
        ''' <summary>
        ''' Stores a relation between two words by id, with synonym1 sent as the first id. Both ids
        ''' must already be set.
        ''' </summary>
        Private Sub InsertRelation(synonym1 As Model.Synonym, synonym2 As Model.Synonym)

            Dim sqlConnection As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("SynonymRelation_Save", sqlConnection)

            Try

                cmd.Parameters.Add("@SynonymId_1", SqlDbType.Int).Value = synonym1.SynonymId
                cmd.Parameters.Add("@SynonymId_2", SqlDbType.Int).Value = synonym2.SynonymId
                cmd.CommandType = CommandType.StoredProcedure

                sqlConnection.Open()
                cmd.ExecuteNonQuery()

            Finally
                sqlConnection.Close()
            End Try

        End Sub

#End Region 'InsertRelation

#Region "DeleteRelation"

        ''' <summary>
        ''' Removes the relation between two ids in the same order InsertRelation uses. Whether the
        ''' order matters depends on the stored procedure.
        ''' </summary>
        Private Sub DeleteRelation(synonym1 As Model.Synonym, synonym2 As Model.Synonym)

            Dim sqlConnection As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("SynonymRelation_Delete", sqlConnection)

            Try

                cmd.Parameters.Add("@SynonymId_1", SqlDbType.Int).Value = synonym1.SynonymId
                cmd.Parameters.Add("@SynonymId_2", SqlDbType.Int).Value = synonym2.SynonymId
                cmd.CommandType = CommandType.StoredProcedure

                sqlConnection.Open()
                cmd.ExecuteNonQuery()

            Finally
                sqlConnection.Close()
            End Try

        End Sub
#End Region 'DeleteRelation

#Region "LoadById"
        ''' <summary>
        ''' Returns Nothing when no row matches the id. Only the first row is read.
        ''' </summary>
        Public Overrides Function LoadById(synonymId As Integer) As Model.Synonym

            Dim foundSynonym As Model.Synonym = Nothing
            Dim dr As SynonymLoadById = Nothing

            Try
                dr = New SynonymLoadById(SynonymLoadById_DR(synonymId))
                If dr.Read Then
                    foundSynonym = New Model.Synonym(DatabaseProvider)
                    foundSynonym.SynonymId = dr.SynonymId
                    foundSynonym.Word = dr.Word
                    ' Related words are loaded by word text rather than by id, through a second
                    ' reader while this one is still open.
                    foundSynonym.RelatedSynonyms = LoadByWord(foundSynonym.Word)
                End If
            Finally
                If dr IsNot Nothing Then
                    dr.Close()
                End If
            End Try

            Return foundSynonym

        End Function

        ''' <summary>
        ''' Like the other reader methods, this hands the open connection to the reader, and closing
        ''' the reader closes the connection.
        ''' </summary>
        Private Function SynonymLoadById_DR(synonymId As Integer) As SqlDataReader

            Dim sqlConnection As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("Synonym_LoadById", sqlConnection)

            cmd.Parameters.Add("@SynonymId", SqlDbType.Int).Value = synonymId
            cmd.CommandType = CommandType.StoredProcedure

            sqlConnection.Open()
            Return cmd.ExecuteReader(CommandBehavior.CloseConnection)

        End Function

        ''' <summary>
        ''' Reads the id and word columns of the load-by-id result by cached position.
        ''' </summary>
        Private Class SynonymLoadById
            Inherits GartaNia.Fundamentals.Model.Providers.Database.Provider.StoredProcedureWrapperBase

            Private _SynonymId As Integer
            Private _Word As Integer

            Public Sub New(dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            Protected Overrides Sub GetOrdinal()
                _SynonymId = GartaNiaDB.SQLDataReader.GetOrdinal("SynonymId")
                _Word = GartaNiaDB.SQLDataReader.GetOrdinal("Word")
            End Sub

            Public ReadOnly Property SynonymId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_SynonymId)
                End Get
            End Property

            Public ReadOnly Property Word As String
                Get
                    Return GartaNiaDB.GetString(_Word)
                End Get
            End Property

        End Class

#End Region 'LoadById

    End Class
End Namespace
