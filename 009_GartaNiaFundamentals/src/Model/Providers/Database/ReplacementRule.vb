' Loads every dtSearch replacement rule, a ReplaceWhat/ReplaceWith pair of strings, from SQL
' Server into a list of model objects. ReplacementRuleLoadAll_DR opens a connection and returns a
' reader bound to it, and it disposes the connection itself if opening or executing fails. LoadAll
' wraps that reader and builds each object with the model's Create factory. It fills each object
' through FillProperties and closes the reader in Finally, which releases the connection.
Imports GartaNia.Fundamentals.Model.Providers
Imports SqlClient = Microsoft.Data.SqlClient

Namespace Model.Providers.Database
   Public Class ReplacementRule
      Inherits GartaNia.Fundamentals.Model.Providers.ReplacementRule

      Public Sub New(provider As Provider)
         MyBase.New(provider)
      End Sub

      Private ReadOnly Property DatabaseProvider As Database.Provider
         Get
            Return CType(Me.Provider, Database.Provider)
         End Get
      End Property

      ''' <summary>
      ''' Rows are added in the order the procedure returns them; with no rows the list is empty.
      ''' </summary>
      Public Overrides Function LoadAll() As GartaNiaObjectList(Of Model.DtSearch.ReplacementRule)
         Dim result As New GartaNiaObjectList(Of Model.DtSearch.ReplacementRule)
         Dim dr As ReplacementRuleLoadAll
         Dim reader As SqlClient.SqlDataReader = Nothing

         Try
            reader = ReplacementRuleLoadAll_DR()
            dr = New ReplacementRuleLoadAll(reader)
            While dr.Read
               Dim objectData As Model.DtSearch.ReplacementRule = Model.DtSearch.ReplacementRule.Create(DatabaseProvider)
               FillProperties(objectData, dr)
               result.Add(objectData)
            End While
         Finally
            ' The reader is closed through the wrapper when the wrapper exists, and directly only
            ' when the wrapper's constructor failed, so the connection is released on either path.
            If dr IsNot Nothing Then
               dr.Close()
            ElseIf reader IsNot Nothing Then
               reader.Close()
            End If
         End Try

         Return result
      End Function

      Private Sub FillProperties(objectData As Model.DtSearch.ReplacementRule, dr As ReplacementRuleLoadAll)
         objectData.ReplaceWhat = dr.ReplaceWhat
         objectData.ReplaceWith = dr.ReplaceWith
      End Sub

      Private Function ReplacementRuleLoadAll_DR() As SqlClient.SqlDataReader
         Dim connection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
         Dim cm As New SqlClient.SqlCommand("DtSearchReplacementRule_LoadAll", connection)
         cm.CommandType = CommandType.StoredProcedure
         Try
            connection.Open()

            ' CloseConnection ties the connection to the reader, so nothing here closes the
            ' connection on success.
            Return cm.ExecuteReader(CommandBehavior.CloseConnection)
         Catch
            connection.Dispose()
            Throw
         End Try
      End Function

      ''' <summary>
      ''' Finds the column positions by name, then reads both strings from the current row by
      ''' ordinal.
      ''' </summary>
      Private Class ReplacementRuleLoadAll
         Inherits Provider.StoredProcedureWrapperBase

         Private _ReplaceWhat As Integer
         Private _ReplaceWith As Integer

         Public Sub New(dataReader As SqlClient.SqlDataReader)
            MyBase.New(dataReader)
         End Sub

         Protected Overrides Sub GetOrdinal()
            _ReplaceWhat = GartaNiaDB.SQLDataReader.GetOrdinal("ReplaceWhat")
            _ReplaceWith = GartaNiaDB.SQLDataReader.GetOrdinal("ReplaceWith")
         End Sub

         Public ReadOnly Property ReplaceWhat As String
            Get
               Return GartaNiaDB.GetString(_ReplaceWhat)
            End Get
         End Property
         Public ReadOnly Property ReplaceWith As String
            Get
               Return GartaNiaDB.GetString(_ReplaceWith)
            End Get
         End Property
      End Class
   End Class
End Namespace
