' Saves, deletes and loads phone records through SQL Server stored procedures and maps their rows
' onto the users' Phone model. Save and Delete each run one procedure on their own connection and
' pass the log entry data id back to the caller by reference. SaveList chains them: it loads the
' stored phones for a parent, saves each phone in the given list and deletes the stored ones the
' list no longer holds. Each of the three load paths pairs a reader-returning _DR method with a
' private wrapper class that looks up column ordinals, plus a FillProperties overload that copies
' the wrapper's values onto a new Phone. The readers are opened with
' CommandBehavior.CloseConnection, so closing a reader also closes its connection.
Imports Microsoft.Data.SqlClient
Imports GartaNia.Fundamentals.Enums

Namespace Model.Providers.Database
    Public Class Phone
        Inherits Providers.Users.Phone

        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' Returns the base class's Provider. Every connection string and every new Phone in this
        ''' class comes from it.
        ''' </summary>
        Private ReadOnly Property DatabaseProvider As Provider
            Get
                Return Provider
            End Get
        End Property
        ''' <summary>
        ''' Runs Phone_DeleteById on a new connection that is closed whether or not the call
        ''' succeeds. Any exception reaches the caller, but logEntryDataId is still updated first.
        ''' </summary>
        Public Overrides Sub Delete(recordId As Integer, Optional logEntryId As Integer = 0,
                           Optional ByRef logEntryDataId As Integer = 0)
            Dim gartaNiaConnection As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim gartaNiaCommand As New SqlCommand("Phone_DeleteById", gartaNiaConnection)
            gartaNiaCommand.Parameters.Add("@PhoneId", SqlDbType.Int).Value = recordId
            gartaNiaCommand.Parameters.Add("@LogEntryId", SqlDbType.Int).Value = logEntryId
            ' AddWithValue infers Int from the Integer argument. InputOutput lets the procedure
            ' replace the value the caller passed in.
            gartaNiaCommand.Parameters.AddWithValue("@LogEntryDataId", logEntryDataId).Direction = ParameterDirection.InputOutput
            gartaNiaCommand.CommandType = CommandType.StoredProcedure

            Try
                gartaNiaConnection.Open()
                gartaNiaCommand.ExecuteNonQuery()
            Finally
                ' This sits in Finally so the caller gets the id even when the procedure fails. If
                ' the procedure leaves the value NULL, DBNull's ToString gives an empty string,
                ' TryParse fails and logEntryDataId becomes 0. If Open itself fails, the parameter
                ' still holds the input value, so the caller's value comes back unchanged.
                Integer.TryParse(gartaNiaCommand.Parameters("@LogEntryDataId").Value.ToString, logEntryDataId)
                gartaNiaConnection.Close()
            End Try
        End Sub

        ''' <summary>
        ''' Runs Phone_Save for one phone and returns the procedure's RETURN value, parsed as an
        ''' integer. SaveList treats a value above 0 as the id of a newly inserted phone.
        ''' </summary>
        Public Overrides Function Save(phone As GartaNia.Fundamentals.Model.Users.Phone,
                              Optional logEntryId As Integer = 0,
                              Optional ByRef logEntryDataId As Integer = 0) As Integer
            Dim ReturnValue As Integer = 0
            Dim gartaNiaConnection As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim gartaNiaCommand As New SqlCommand("Phone_Save", gartaNiaConnection)
            gartaNiaCommand.Parameters.Add("@TableId", SqlDbType.Int).Value = phone.TableId
            gartaNiaCommand.Parameters.Add("@RecordId", SqlDbType.Int).Value = phone.RecordId
            gartaNiaCommand.Parameters.Add("@PhoneNumber", SqlDbType.NVarChar, 30).Value = phone.PhoneNumber
            gartaNiaCommand.Parameters.Add("@PhoneTypeId", SqlDbType.Int).Value = phone.PhoneTypeId
            gartaNiaCommand.Parameters.Add("@Primary", SqlDbType.Int).Value = phone.Primary
            gartaNiaCommand.Parameters.Add("@Synced", SqlDbType.Int).Value = phone.Synced
            ' A ReturnValue-direction parameter receives the procedure's RETURN status, not a
            ' result-set column.
            gartaNiaCommand.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
            gartaNiaCommand.Parameters.Add("@LogEntryId", SqlDbType.Int).Value = logEntryId
            gartaNiaCommand.Parameters.AddWithValue("@LogEntryDataId", logEntryDataId).Direction = ParameterDirection.InputOutput
            ' When ApplicationName is null or empty, the parameter is left out entirely rather
            ' than sent as NULL.
            If Not String.IsNullOrEmpty(phone.ApplicationName) Then
                gartaNiaCommand.Parameters.Add("@ApplicationName", SqlDbType.NVarChar, 50).Value = phone.ApplicationName
            End If

            gartaNiaCommand.CommandType = CommandType.StoredProcedure
            Try
                gartaNiaConnection.Open()
                gartaNiaCommand.ExecuteNonQuery()
                ' This runs only after ExecuteNonQuery succeeds. A failed execution throws before
                ' ReturnValue is set, and a NULL return leaves ReturnValue at 0.
                Integer.TryParse(gartaNiaCommand.Parameters("@ReturnId").Value.ToString, ReturnValue)
            Finally
                ' As in Delete, this read-back runs in Finally, so a failed save still updates the
                ' caller's logEntryDataId.
                Integer.TryParse(gartaNiaCommand.Parameters("@LogEntryDataId").Value.ToString, logEntryDataId)
                gartaNiaConnection.Close()
            End Try

            Return ReturnValue
        End Function
        ''' <summary>
        ''' Makes the stored phones of one parent match the given list. It stamps the parent onto
        ''' each phone, saves it, records new ids and deletes stored phones that are missing from
        ''' the list. Every Save and Delete opens its own connection, so a failure partway leaves
        ''' the earlier saves and deletes in place.
        ''' </summary>
        Friend Sub SaveList(parentType As TableId, parentId As Integer, list As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Users.Phone),
                        Optional logEntryId As Integer = 0,
                        Optional ByRef logEntryDataId As Integer = 0)

            ' The stored set is loaded before any save, so it shows the state that existed before
            ' this call.
            Dim originalBilds = LoadByParent(parentType, parentId)
            ' When nothing was loaded, each phone is only saved and nothing is deleted.
            If originalBilds Is Nothing Then
                'No original values, just assign current values
                If list IsNot Nothing Then
                    For Each phone In list
                        phone.RecordId = parentId
                        phone.TableId = parentType
                        ' logEntryDataId is passed ByRef on every call, so each save receives the
                        ' id left by the previous one, and the caller gets the last one.
                        Dim retVal As Integer = Save(phone, logEntryId, logEntryDataId)
                        'Continue to add contact if current call was an update and a contact was added inbetween
                        If retVal > 0 And phone.PhoneId = 0 Then phone.PhoneId = retVal
                    Next
                End If
            ElseIf list IsNot Nothing Then
                ' The dictionary is keyed by PhoneId. A duplicate PhoneId in the loaded set makes
                ' Dictionary.Add throw ArgumentException before any phone is saved.
                Dim originalValues As New Generic.Dictionary(Of Integer, GartaNia.Fundamentals.Model.Users.Phone)

                For Each value In originalBilds
                    originalValues.Add(value.PhoneId, value)
                Next

                ' Tracks whether any phone seen so far is primary, so that the last phone can be
                ' forced primary when none was.
                Dim hasPrimary As Boolean = False
                ' An empty list runs no iterations, so no phone is saved and every stored phone is
                ' deleted below.
                For listCount = 0 To list.Count - 1
                    Dim phone = list(listCount)
                    phone.RecordId = parentId
                    phone.TableId = parentType
                    ' The flag is updated before the last-item check, so a list whose last phone
                    ' is already primary is left as it is.
                    hasPrimary = hasPrimary Or phone.Primary
                    ' Example: three phones, none primary, so the third gets Primary = True before
                    ' it is saved. If the first phone is primary, hasPrimary is True by the third
                    ' and nothing changes.
                    If listCount = list.Count - 1 AndAlso Not hasPrimary Then
                        phone.Primary = True
                    End If

                    ' Save returns the new id on insert. Only a phone that still had PhoneId 0
                    ' takes that id, so existing phones keep theirs.
                    Dim retVal As Integer = Save(phone, logEntryId, logEntryDataId)
                    'Continue to add contact if current call was an update and a contact was added inbetween
                    If retVal > 0 And phone.PhoneId = 0 Then phone.PhoneId = retVal

                    ' A phone that was saved and matches a stored id is removed from the
                    ' pending-delete set. Ids not in the stored set are simply skipped.
                    If phone.PhoneId > 0 Then
                        If originalValues.ContainsKey(phone.PhoneId) Then
                            originalValues.Remove(phone.PhoneId)
                        End If
                    End If
                Next

                'Remaining values in originalValues does not exist in collection any more = deleted
                For Each id As Integer In originalValues.Keys
                    ' Example: stored phones 5, 7 and 9. The list holds phone 7 and a new phone
                    ' that Save returns as 12. The loop removes 7, and 12 was never in the set, so
                    ' Delete runs for 5 and 9.
                    Delete(id, logEntryId, logEntryDataId)
                Next
            End If
        End Sub
        ''' <summary>
        ''' Returns every phone for the given parent, with each phone's type name. With no rows it
        ''' returns an empty list, not Nothing.
        ''' </summary>
        Public Overrides Function LoadByParent(tableId As GartaNia.Fundamentals.Enums.TableId, recordId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Users.Phone)
            Dim dr As GetPhoneListByParent = Nothing
            Dim list As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Users.Phone)
            ' If GetPhoneListByParent_DR throws before a reader exists, dr stays Nothing and Using
            ' still disposes the connection.
            Using _GartaNiaConnection As New SqlConnection(DatabaseProvider.ConnectionString)
                Try
                    ' The helper opens this same connection, and its reader closes that connection
                    ' when the reader is closed.
                    dr = New GetPhoneListByParent(GetPhoneListByParent_DR(tableId, recordId,
                                                                          _GartaNiaConnection))
                    Do While dr.Read
                        Dim ObjectData As New GartaNia.Fundamentals.Model.Users.Phone(DatabaseProvider)
                        FillProperties(ObjectData, dr)
                        list.Add(ObjectData)
                    Loop
                Finally
                    ' dr is Nothing only when the reader or wrapper was never created. In that
                    ' case there is nothing to close here, and Using handles the connection.
                    If dr IsNot Nothing Then dr.Close()
                End Try
            End Using
            Return list
        End Function
        ''' <summary>
        ''' Copies one row from the parent query. It is the only overload that fills PhoneTypeName,
        ''' taken from the Name column.
        ''' </summary>
        Private Sub FillProperties(ByVal ObjectData As GartaNia.Fundamentals.Model.Users.Phone, ByVal dr As GetPhoneListByParent)
            ObjectData.PhoneId = dr.PhoneId
            ObjectData.PhoneNumber = dr.PhoneNumber
            ObjectData.PhoneTypeId = dr.TypeId
            ObjectData.Primary = dr.Primary
            ObjectData.RecordId = dr.RecordId
            ObjectData.TableId = dr.TableId
            ObjectData.PhoneTypeName = dr.Name
            ObjectData.Synced = dr.Synced
        End Sub
        ''' <summary>
        ''' Opens the caller's connection, so the connection must still be closed on entry, because
        ''' SqlConnection.Open throws on an open connection. With CloseConnection, closing the
        ''' returned reader closes that connection.
        ''' </summary>
        Public Function GetPhoneListByParent_DR(ByVal tableId As Integer, ByVal recordId As Integer, ByVal gartaNiaConnection As SqlConnection) As SqlDataReader
            Dim gartaNiaCommand As New SqlCommand("Phone_LoadByParent", gartaNiaConnection)

            gartaNiaCommand.Parameters.Add("@TableId", SqlDbType.Int).Value = tableId
            gartaNiaCommand.Parameters.Add("@RecordId", SqlDbType.Int).Value = recordId

            gartaNiaCommand.CommandType = CommandType.StoredProcedure
            gartaNiaConnection.Open()
            Return gartaNiaCommand.ExecuteReader(CommandBehavior.CloseConnection)
        End Function
        ''' <summary>
        ''' Note the argument order: this method takes recordId then tableId, but
        ''' LoadPrimaryByContactId_DR takes tableId then recordId. When no row is returned, the
        ''' Phone comes back as constructed, with nothing filled, rather than as Nothing.
        ''' </summary>
        Public Overrides Function LoadPrimaryByContactId(recordId As Integer, tableId As TableId) As GartaNia.Fundamentals.Model.Users.Phone
            Dim objectData = New GartaNia.Fundamentals.Model.Users.Phone(DatabaseProvider)
            Dim dr As PrimaryByContactId = Nothing
            Dim reader As SqlDataReader = Nothing
            Try
                reader = LoadPrimaryByContactId_DR(tableId, recordId)
                dr = New PrimaryByContactId(reader)
                ' Only the first row is read, even if the procedure returns more than one.
                If dr.Read Then
                    FillProperties(objectData, dr)
                End If
            Finally
                If dr IsNot Nothing Then dr.Close()
                ' If the wrapper constructor threw after the reader was opened, the raw reader is
                ' closed here so its connection is released.
                If dr Is Nothing AndAlso reader IsNot Nothing Then reader.Close()
            End Try
            Return objectData
        End Function
        Private Sub FillProperties(ByVal ObjectData As GartaNia.Fundamentals.Model.Users.Phone, ByVal dr As PrimaryByContactId)
            ObjectData.PhoneId = dr.PhoneId
            ObjectData.PhoneNumber = dr.PhoneNumber
            ObjectData.PhoneTypeId = dr.TypeId
            ObjectData.Primary = dr.Primary
            ObjectData.RecordId = dr.RecordId
            ObjectData.TableId = dr.TableId
            ObjectData.Synced = dr.Synced
        End Sub
        ''' <summary>
        ''' Unlike GetPhoneListByParent_DR, this creates its own connection. From here on the
        ''' returned reader owns it through CloseConnection.
        ''' </summary>
        Public Function LoadPrimaryByContactId_DR(ByVal tableId As Integer, ByVal recordId As Integer) As SqlDataReader
            Dim gartaNiaConnection As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim gartaNiaCommand As New SqlCommand("Phone_LoadPrimaryByContactId", gartaNiaConnection)
            gartaNiaCommand.Parameters.Add("@RecordId", SqlDbType.Int).Value = recordId
            gartaNiaCommand.Parameters.Add("@TableId", SqlDbType.Int).Value = tableId
            gartaNiaCommand.CommandType = CommandType.StoredProcedure
            gartaNiaConnection.Open()

            ' If Open throws, there is no open connection to close. If ExecuteReader throws, no
            ' reader owns the connection, so it is closed here before the exception is rethrown.
            Try
                Return gartaNiaCommand.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                gartaNiaConnection.Close()
                Throw
            End Try
        End Function
        ''' <summary>
        ''' Loads the phones matching the id list for one table, using the same
        ''' close-wrapper-else-close-reader cleanup as LoadPrimaryByContactId. With no rows it
        ''' returns an empty list.
        ''' </summary>
        Public Overrides Function LoadByIdList(userIdList As String,
                                          tableId As TableId) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Users.Phone)
            Dim list As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Users.Phone)
            Dim dr As GetByIdList = Nothing
            Dim reader As SqlDataReader = Nothing
            Try
                reader = GetByIdList_DR(userIdList, tableId)
                dr = New GetByIdList(reader)
                Do While dr.Read
                    Dim ObjectData As New GartaNia.Fundamentals.Model.Users.Phone(DatabaseProvider)
                    FillProperties(ObjectData, dr)
                    list.Add(ObjectData)
                Loop
            Finally
                If dr IsNot Nothing Then dr.Close()
                If dr Is Nothing AndAlso reader IsNot Nothing Then reader.Close()
            End Try
            Return list
        End Function
        ''' <summary>
        ''' Fills the same fields as the overload for the parent query, except PhoneTypeName, which
        ''' this result set does not map.
        ''' </summary>
        Private Sub FillProperties(ByVal ObjectData As GartaNia.Fundamentals.Model.Users.Phone, ByVal dr As GetByIdList)
            ObjectData.PhoneId = dr.PhoneId
            ObjectData.PhoneNumber = dr.PhoneNumber
            ObjectData.PhoneTypeId = dr.TypeId
            ObjectData.Primary = dr.Primary
            ObjectData.RecordId = dr.RecordId
            ObjectData.TableId = dr.TableId
            ObjectData.Synced = dr.Synced
        End Sub
        ''' <summary>
        ''' Follows the same connection ownership as LoadPrimaryByContactId_DR. The id list string
        ''' goes to the procedure unchanged.
        ''' </summary>
        Public Function GetByIdList_DR(ByVal userIdList As String, ByVal tableId As Integer) As SqlDataReader
            Dim gartaNiaConnection As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim gartaNiaCommand As New SqlCommand("Phone_LoadByUserIdList", gartaNiaConnection)
            ' No size is given, so SqlClient derives the NVarChar length from the string value.
            gartaNiaCommand.Parameters.Add("@UserIdList", SqlDbType.NVarChar).Value = userIdList
            gartaNiaCommand.Parameters.Add("@TableId", SqlDbType.Int).Value = tableId
            gartaNiaCommand.CommandType = CommandType.StoredProcedure
            gartaNiaConnection.Open()
            Try
                Return gartaNiaCommand.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                gartaNiaConnection.Close()
                Throw
            End Try
        End Function
        ''' <summary>
        ''' Wraps the reader for Phone_LoadByParent. The Integer fields hold column ordinals, not
        ''' column values, which is why _PhoneNumber and _Name are Integer too.
        ''' </summary>
        Private Class GetPhoneListByParent
            Inherits Provider.StoredProcedureWrapperBase

            Private _PhoneId As Integer
            Private _TableId As Integer
            Private _RecordId As Integer
            Private _PhoneNumber As Integer
            Private _TypeId As Integer
            Private _Primary As Integer
            Private _Name As Integer
            Private _Synced As Integer

            Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' Stores each column's position by name, so the properties below read by position. A
            ''' renamed or missing column surfaces here, not at a property read.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _PhoneId = GartaNiaDB.SQLDataReader.GetOrdinal("PhoneId")
                _TableId = GartaNiaDB.SQLDataReader.GetOrdinal("TableId")
                _RecordId = GartaNiaDB.SQLDataReader.GetOrdinal("RecordId")
                _PhoneNumber = GartaNiaDB.SQLDataReader.GetOrdinal("PhoneNumber")
                _TypeId = GartaNiaDB.SQLDataReader.GetOrdinal("TypeId")
                _Primary = GartaNiaDB.SQLDataReader.GetOrdinal("Primary")
                _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
                _Synced = GartaNiaDB.SQLDataReader.GetOrdinal("Synced")
            End Sub

            Public ReadOnly Property PhoneId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_PhoneId)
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
            Public ReadOnly Property PhoneNumber As String
                Get
                    Return GartaNiaDB.GetString(_PhoneNumber)
                End Get
            End Property
            Public ReadOnly Property TypeId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_TypeId)
                End Get
            End Property
            Public ReadOnly Property [Primary] As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_Primary)
                End Get
            End Property
            Public ReadOnly Property Name As String
                Get
                    Return GartaNiaDB.GetString(_Name)
                End Get
            End Property
            Public ReadOnly Property Synced As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_Synced)
                End Get
            End Property
        End Class
        ''' <summary>
        ''' Wraps the reader for Phone_LoadPrimaryByContactId. It is the same as
        ''' GetPhoneListByParent but has no Name column.
        ''' </summary>
        Private Class PrimaryByContactId
            Inherits Provider.StoredProcedureWrapperBase

            Private _PhoneId As Integer
            Private _TableId As Integer
            Private _RecordId As Integer
            Private _PhoneNumber As Integer
            Private _TypeId As Integer
            Private _Primary As Integer
            Private _Synced As Integer

            Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' Looks up the seven columns this result set is mapped by.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _PhoneId = GartaNiaDB.SQLDataReader.GetOrdinal("PhoneId")
                _TableId = GartaNiaDB.SQLDataReader.GetOrdinal("TableId")
                _RecordId = GartaNiaDB.SQLDataReader.GetOrdinal("RecordId")
                _PhoneNumber = GartaNiaDB.SQLDataReader.GetOrdinal("PhoneNumber")
                _TypeId = GartaNiaDB.SQLDataReader.GetOrdinal("TypeId")
                _Primary = GartaNiaDB.SQLDataReader.GetOrdinal("Primary")
                _Synced = GartaNiaDB.SQLDataReader.GetOrdinal("Synced")
            End Sub

            Public ReadOnly Property PhoneId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_PhoneId)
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
            Public ReadOnly Property PhoneNumber As String
                Get
                    Return GartaNiaDB.GetString(_PhoneNumber)
                End Get
            End Property
            Public ReadOnly Property TypeId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_TypeId)
                End Get
            End Property
            Public ReadOnly Property [Primary] As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_Primary)
                End Get
            End Property
            Public ReadOnly Property Synced As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_Synced)
                End Get
            End Property
        End Class
        ''' <summary>
        ''' Wraps the reader for Phone_LoadByUserIdList and has the same column set as
        ''' PrimaryByContactId.
        ''' </summary>
        Private Class GetByIdList
            Inherits Provider.StoredProcedureWrapperBase

            Private _PhoneId As Integer
            Private _TableId As Integer
            Private _RecordId As Integer
            Private _PhoneNumber As Integer
            Private _TypeId As Integer
            Private _Primary As Integer
            Private _Synced As Integer

            Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' Looks up the same seven columns as PrimaryByContactId, by name, so column order in
            ''' the result set does not matter.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _PhoneId = GartaNiaDB.SQLDataReader.GetOrdinal("PhoneId")
                _TableId = GartaNiaDB.SQLDataReader.GetOrdinal("TableId")
                _RecordId = GartaNiaDB.SQLDataReader.GetOrdinal("RecordId")
                _PhoneNumber = GartaNiaDB.SQLDataReader.GetOrdinal("PhoneNumber")
                _TypeId = GartaNiaDB.SQLDataReader.GetOrdinal("TypeId")
                _Primary = GartaNiaDB.SQLDataReader.GetOrdinal("Primary")
                _Synced = GartaNiaDB.SQLDataReader.GetOrdinal("Synced")
            End Sub

            Public ReadOnly Property PhoneId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_PhoneId)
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
            Public ReadOnly Property PhoneNumber As String
                Get
                    Return GartaNiaDB.GetString(_PhoneNumber)
                End Get
            End Property
            Public ReadOnly Property TypeId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_TypeId)
                End Get
            End Property
            Public ReadOnly Property [Primary] As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_Primary)
                End Get
            End Property
            Public ReadOnly Property Synced As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_Synced)
                End Get
            End Property
        End Class
    End Class
End Namespace
