' Saves an address-book record to SQL Server through stored procedures and then links the record's
' keyword items to it. `Save` sends the record's fields to `TelleRaAddressBook_Save` and reads
' back the new id. For each keyword it looks up the journal item id by alias in a shared cache,
' creating the item under the "Kundegruppe" taxonomy node if the alias is unknown. It then adds a
' selection row that ties that item to the saved record. One connection serves every command in a
' call, and it is closed whether the call succeeds or throws.
Imports Microsoft.Data.SqlClient
Imports GartaNia.Fundamentals.Enums

Namespace Model.Providers.Database

Public Class TelleRaAddressBook
   Inherits AddressBook.TelleRaAddressBook

   ''' <summary>
   ''' Alias-to-id cache shared by every instance of the class; it is filled once from the database
   ''' on first use and extended whenever `Save` creates a new journal item.
   ''' </summary>
   Private Shared _AliasToId As GartaNiaDictionary(Of String, Int32)

#Region "Constructor"

   Public Sub New(provider As Provider)
      MyBase.new(provider)

   End Sub

#End Region

#Region "Properties"

   ''' <summary>
   ''' Exposes the base class's `Provider` under a name that marks it as the database provider used
   ''' for connection strings and item loading.
   ''' </summary>
   Private ReadOnly Property DatabaseProvider As Provider
      Get
         Return Provider
      End Get
   End Property

   ''' <summary>
   ''' Lazily builds the shared cache on first read by loading all taxonomy items and mapping each
   ''' alias to its id. If the load returns Nothing, the cache stays empty but non-null, so the load
   ''' is not retried. Setting Nothing forces a reload on the next read.
   ''' </summary>
   Private Property AliasToId As GartaNiaDictionary(Of String, Int32)
      Get
         If _AliasToId Is Nothing Then
            _AliasToId = New GartaNiaDictionary(Of String, Integer)
            Dim itemList = HierachyItems.Taxonomy.Item.LoadAll(DatabaseProvider)

            If itemList IsNot Nothing Then
               For Each item In itemList
                  _AliasToId.Add(item.Alias, item.Id)
               Next
            End If
         End If
         Return _AliasToId
      End Get
      Set(value As GartaNiaDictionary(Of String, Int32))
         _AliasToId = value
      End Set
   End Property

#End Region

#Region "Public methods"

   ''' <summary>
   ''' Returns the id from TelleRaAddressBook_Save, or 0 if none came back. Database and keyword
   ''' errors propagate to the caller.
   ''' </summary>
   Public Overrides Function Save(telleRaAddressBook As GartaNia.Fundamentals.Model.AddressBook.TelleRaAddressBook, addressTypeName As String, phoneTypeName As String, faxTypeName As String, fileTypeName As String, emailTypeName As String, numberSeriesName As String, Range1OUFolder As Integer, Range2OUFolder As Integer, Range3OUFolder As Integer, Range4OUFolder As Integer, Range5OUFolder As Integer, Range6OUFolder As Integer, Range1ABList As Integer, Range2ABList As Integer, Range3ABList As Integer, Range4ABList As Integer, Range5ABList As Integer, Range6ABList As Integer, intreNote92earlier As Boolean) As Integer
      Dim command As SqlCommand
      Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim companyId As Int32 = 0

      ' Looked up before the connection opens; if no item has this alias, the save still runs but
      ' all keyword linking is skipped.
      Dim customerGroupItem = HierachyItems.Taxonomy.Item.LoadByAlias(DatabaseProvider, "Kundegruppe")

      Try
         With telleRaAddressBook
            command = New SqlCommand("TelleRaAddressBook_Save", connection)

            command.Parameters.Add("@AccountNumber", SqlDbType.NVarChar, 255).Value = .AccountNumber
            command.Parameters.Add("@Name", SqlDbType.NVarChar, 255).Value = .Name
            command.Parameters.Add("@Address", SqlDbType.NVarChar).Value = .Address
            command.Parameters.Add("@ZipCode", SqlDbType.NVarChar, 20).Value = .ZipCode
            command.Parameters.Add("@City", SqlDbType.NVarChar, 50).Value = .City
            command.Parameters.Add("@Telephone", SqlDbType.NVarChar, 30).Value = .Telephone
            command.Parameters.Add("@Telefax", SqlDbType.NVarChar, 30).Value = .Telefax
            command.Parameters.Add("@Homepage", SqlDbType.NVarChar, 255).Value = .Homepage
            command.Parameters.Add("@Country", SqlDbType.NVarChar, 50).Value = .Country
            command.Parameters.Add("@KOB", SqlDbType.NVarChar, 20).Value = .KOB
            command.Parameters.Add("@Email", SqlDbType.NVarChar, 255).Value = .Email
            command.Parameters.Add("@AddressTypeName", SqlDbType.NVarChar, 255).Value = addressTypeName
            command.Parameters.Add("@PhoneTypeName", SqlDbType.NVarChar, 255).Value = phoneTypeName
            command.Parameters.Add("@FaxTypeName", SqlDbType.NVarChar, 255).Value = faxTypeName
            command.Parameters.Add("@FileTypeName", SqlDbType.NVarChar, 255).Value = fileTypeName
            command.Parameters.Add("@EmailTypeName", SqlDbType.NVarChar, 255).Value = emailTypeName
            command.Parameters.Add("@NumberSeriesName", SqlDbType.NVarChar, 255).Value = numberSeriesName
            ' Ampersands are stripped from the note before sending, so "A & B" is stored as "A
            ' B".
            command.Parameters.Add("@Note", SqlDbType.NVarChar).Value = .Note.Replace("&", "")

            command.Parameters.Add("@Range1OUFolder", SqlDbType.Int).Value = Range1OUFolder
            command.Parameters.Add("@Range2OUFolder", SqlDbType.Int).Value = Range2OUFolder
            command.Parameters.Add("@Range3OUFolder", SqlDbType.Int).Value = Range3OUFolder
            command.Parameters.Add("@Range4OUFolder", SqlDbType.Int).Value = Range4OUFolder
            command.Parameters.Add("@Range5OUFolder", SqlDbType.Int).Value = Range5OUFolder
            command.Parameters.Add("@Range6OUFolder", SqlDbType.Int).Value = Range6OUFolder
            command.Parameters.Add("@Range1ABList", SqlDbType.Int).Value = Range1ABList
            command.Parameters.Add("@Range2ABList", SqlDbType.Int).Value = Range2ABList
            command.Parameters.Add("@Range3ABList", SqlDbType.Int).Value = Range3ABList
            command.Parameters.Add("@Range4ABList", SqlDbType.Int).Value = Range4ABList
            command.Parameters.Add("@Range5ABList", SqlDbType.Int).Value = Range5ABList
            command.Parameters.Add("@Range6ABList", SqlDbType.Int).Value = Range6ABList

            ' Every save made here passes the same fixed synchronize-source value.
            command.Parameters.Add("@SynchronizeSource", SqlDbType.NVarChar, 255).Value = "2"

            command.Parameters.Add("@CreatedBy", SqlDbType.NVarChar).Value = .Createdby
            command.Parameters.Add("@ProjectManager", SqlDbType.NVarChar).Value = .ProjectManager

            ' When the flag is False, each date is sent only if it has a value, and a missing date
            ' leaves its parameter off the call entirely. When the flag is True, both dates are
            ' always sent, converted from OLE Automation doubles; for example 1.5 becomes 31 Dec
            ' 1899 12:00.
            If intreNote92earlier = False Then
               If .Created.HasValue Then
                  command.Parameters.Add("@CreatedDate", SqlDbType.DateTime).Value = .Created
               End If

               If .LastEdited.HasValue Then
                  command.Parameters.Add("@LastEdited", SqlDbType.DateTime).Value = .LastEdited
               End If
            Else
               command.Parameters.Add("@CreatedDate", SqlDbType.DateTime).Value = DateTime.FromOADate(.CreatedAsDouble)
               command.Parameters.Add("@LastEdited", SqlDbType.DateTime).Value = DateTime.FromOADate(.LastEditedAsDouble)
            End If

            command.Parameters.Add("@CellularPhone", SqlDbType.NVarChar, 30).Value = .CellularPhone

            command.Parameters.Add("@Title", SqlDbType.NVarChar, 255).Value = .Title.Replace("&", "")
            command.Parameters.Add("@RefAccountNumber", SqlDbType.NVarChar, 255).Value = .RefAccountNumber

            ' The procedure's RETURN value comes back through this parameter and becomes the
            ' method's result.
            command.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue

            command.CommandType = CommandType.StoredProcedure
            connection.Open()

            command.ExecuteNonQuery()
            ' Read only after `ExecuteNonQuery` has finished, because the return value is not
            ' filled in before execution.
            companyId = System.Convert.ToInt32(command.Parameters("@ReturnId").Value)

            ' Keywords are linked only when the parent taxonomy node exists and the save produced
            ' a positive id. Otherwise the method returns the id without touching keywords.
            If customerGroupItem IsNot Nothing AndAlso companyId > 0 Then
               For Each topic In .KeywordItems
                  Dim itemId = 0
                  ' An unknown alias causes a new journal item to be saved under the
                  ' customer-group node. The id that comes back is cached, so later keywords and
                  ' later saves reuse it without another insert.
                  If Not AliasToId.ContainsKey(topic.Alias) Then
                     'Last chance to add the item to the table
                     command = New SqlCommand("JournalItem_Save", connection)
                     ' The topic's own id is passed in, and the procedure's return value is what
                     ' gets cached. The cached value is what links the record, not `topic.Id`.
                     command.Parameters.Add("@Id", SqlDbType.Int).Value = topic.Id
                     command.Parameters.Add("@ParentId", SqlDbType.Int).Value = customerGroupItem.Id
                     command.Parameters.Add("@Name", SqlDbType.NVarChar, 255).Value = topic.DisplayName
                     command.Parameters.Add("@Alias", SqlDbType.NVarChar, 20).Value = topic.Alias
                     command.Parameters.Add("@Description", SqlDbType.NVarChar).Value = String.Empty
                     command.Parameters.Add("@Allowed", SqlDbType.Bit).Value = True
                     command.Parameters.Add("@SynchronizeSource", SqlDbType.Int).Value = topic.SynchronizeSource
                     command.Parameters.Add("@SynchronizeIdentifier", SqlDbType.NVarChar).Value = topic.SynchronizeIdentifier
                     command.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue

                     command.CommandType = CommandType.StoredProcedure

                     command.ExecuteNonQuery()
                     itemId = System.Convert.ToInt32(command.Parameters("@ReturnId").Value)

                     ' Added to the cache even when the returned id is 0, so a later occurrence of
                     ' the same alias goes through the cached branch and reaches the same zero
                     ' check below.
                     AliasToId.Add(topic.Alias, itemId)
                  Else
                     itemId = AliasToId(topic.Alias)
                  End If


                  ' A zero item id stops the loop with an exception. The address record and any
                  ' links already added stay saved, because the commands do not run inside a
                  ' transaction.
                  If itemId <> 0 Then
                     command = New SqlCommand("JournalItemSelection_Add", connection)
                     ' The table id tells the selection procedure that `RecordId` refers to an
                     ' address-book row, here the company id returned above.
                     command.Parameters.Add("@TableId", SqlDbType.Int).Value = TableId.TelleRaAddressbook
                     command.Parameters.Add("@RecordId", SqlDbType.Int).Value = companyId
                     command.Parameters.Add("@JournalItemId", SqlDbType.Int).Value = itemId

                     command.CommandType = CommandType.StoredProcedure
                     command.ExecuteNonQuery()
                  Else
                     Throw New Exception("Taxonomy root can not be extracted")
                  End If
               Next
            End If
         End With
      Finally
         ' Runs on every path, including database and keyword exceptions, so the connection is
         ' released before any error reaches the caller.
         If connection IsNot Nothing Then
            connection.Close()
         End If

      End Try

      ' Returns 0 when the save procedure reported no id; in that case the keyword step was
      ' skipped.
      Return companyId
   End Function

#End Region

End Class

End Namespace
