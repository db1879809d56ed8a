' Loads every dtSearch query validation rule from SQL Server as a list of model objects, each
' holding a rule string and its error message. LoadAll gets an open reader from
' DtSearchQueryValidationRuleLoadAll_DR and wraps it in the nested class, which maps columns by
' name. Each row is copied through FillProperties onto an object built by the model's Create
' factory. Connection cleanup is split: the helper disposes the connection if opening or executing
' fails, and LoadAll closes the reader afterwards.
Imports GartaNia.Fundamentals.Model.Providers
Imports SqlClient = Microsoft.Data.SqlClient

Namespace Model.Providers.Database
   Public Class DtSearchQueryValidationRule
      Inherits GartaNia.Fundamentals.Model.Providers.DtSearchQueryValidationRule

      Public Sub New(provider As Provider)
         MyBase.New(provider)
      End Sub

      Private ReadOnly Property DatabaseProvider As Database.Provider
         Get
            Return CType(Me.Provider, Database.Provider)
         End Get
      End Property

      ''' <summary>
      ''' An empty result set gives an empty list; exceptions from the procedure propagate
      ''' unwrapped.
      ''' </summary>
      Public Overrides Function LoadAll() As GartaNiaObjectList(Of Model.DtSearch.DtSearchQueryValidationRule)
         Dim result As New GartaNiaObjectList(Of Model.DtSearch.DtSearchQueryValidationRule)
         Dim dr As DtSearchQueryValidationRuleLoadAll
         Dim reader As SqlClient.SqlDataReader = Nothing

         Try
            reader = DtSearchQueryValidationRuleLoadAll_DR()
            dr = New DtSearchQueryValidationRuleLoadAll(reader)
            While dr.Read
               Dim objectData As Model.DtSearch.DtSearchQueryValidationRule = Model.DtSearch.DtSearchQueryValidationRule.Create(DatabaseProvider)
               FillProperties(objectData, dr)
               result.Add(objectData)
            End While
         Finally
            ' If the wrapper was built, the reader is closed through it; if the wrapper's
            ' constructor threw after the reader was returned, the reader is closed directly, so
            ' the connection is not left open.
            If dr IsNot Nothing Then
               dr.Close()
            ElseIf reader IsNot Nothing Then
               reader.Close()
            End If
         End Try

         Return result
      End Function

      Private Sub FillProperties(objectData As Model.DtSearch.DtSearchQueryValidationRule, dr As DtSearchQueryValidationRuleLoadAll)
         objectData.Rule = dr.Rule
         objectData.ErrorMessage = dr.ErrorMessage
      End Sub

      ''' <summary>
      ''' Once the reader is returned, the connection is released only when LoadAll closes the reader in its Finally block.
      ''' </summary>
      Private Function DtSearchQueryValidationRuleLoadAll_DR() As SqlClient.SqlDataReader
         Dim connection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
         Dim cm As New SqlClient.SqlCommand("DtSearchQueryValidationRule_LoadAll", connection)
         cm.CommandType = CommandType.StoredProcedure
         Try
            connection.Open()

            Return cm.ExecuteReader(CommandBehavior.CloseConnection)
         Catch
            ' Dispose here covers failures before a reader exists; once ExecuteReader succeeds,
            ' the returned reader owns the connection.
            connection.Dispose()
            Throw
         End Try
      End Function

      ''' <summary>
      ''' The field values are column ordinals, looked up by column name, so the order of the
      ''' procedure's columns does not matter.
      ''' </summary>
      Private Class DtSearchQueryValidationRuleLoadAll
         Inherits Provider.StoredProcedureWrapperBase

         Private _Rule As Integer
         Private _ErrorMessage As Integer

         Public Sub New(dataReader As SqlClient.SqlDataReader)
            MyBase.New(dataReader)
         End Sub

         Protected Overrides Sub GetOrdinal()
            _Rule = GartaNiaDB.SQLDataReader.GetOrdinal("Rule")
            _ErrorMessage = GartaNiaDB.SQLDataReader.GetOrdinal("ErrorMessage")
         End Sub

         Public ReadOnly Property Rule As String
            Get
               Return GartaNiaDB.GetString(_Rule)
            End Get
         End Property
         Public ReadOnly Property ErrorMessage As String
            Get
               Return GartaNiaDB.GetString(_ErrorMessage)
            End Get
         End Property
      End Class
   End Class
End Namespace
