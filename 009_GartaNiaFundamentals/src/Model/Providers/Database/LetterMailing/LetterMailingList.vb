' Reads and writes letter mailing lists through SQL Server stored procedures, with each operation
' opening its own connection from the database provider's connection string. Delete, Save, InUse,
' CheckName, IsSharedByAnyUser and CopyContacts each run one procedure with ExecuteNonQuery, read
' back a RETURN value where there is one, and close the connection in a Finally block. Each load
' goes through three pieces: a private *_DR function that returns an open reader, a private
' wrapper class that maps column names to ordinals, and a FillProperties overload that copies one
' row into a model object. SetPropertiesForContacts is the one multi-step path: it runs its
' procedure, then reloads the list's contacts by items type and replaces their parts for the
' changed form fields.
Imports System.Collections.Generic
Imports System.Xml
Imports SqlClient = Microsoft.Data.SqlClient
Imports Gartania.StringHelperFunctions
Imports GartaNia.Fundamentals.Model.AddressBook
Imports GartaNia.Fundamentals.Model.Part
Imports GartaNia.Fundamentals.Model.Users
Imports GartaNia.Fundamentals.Enums


Namespace Model.Providers.Database.LetterMailing
    ''' <summary>
    ''' Database-backed implementation of the letter mailing list provider. It keeps no state of its
    ''' own beyond the provider handed to the constructor, so calls do not depend on one another and
    ''' each opens a fresh connection.
    ''' </summary>
    Public Class LetterMailingList
        Inherits Providers.LetterMailing.LetterMailingList

        ''' <summary>
        ''' Passes the provider to the base class, which exposes it as Provider. Every method here
        ''' gets its connection string and current user id from that object through
        ''' DatabaseProvider.
        ''' </summary>
        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' Casts the base Provider to this namespace's Provider type so the code can reach
        ''' ConnectionString, UserId and Part. The cast throws InvalidCastException if the stored
        ''' provider is of another type.
        ''' </summary>
        Private ReadOnly Property DatabaseProvider() As Provider
            Get
                Return CType(Provider, Provider)
            End Get
        End Property

#Region "Delete"
        ''' <summary>
        ''' Removes a list by passing its id to LetterMailingList_Delete. No result is read back, so
        ''' the caller learns of a failure only through an exception raised by the call.
        ''' </summary>
        Public Overrides Sub Delete(letterMailingListId As Integer)
            Dim connection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlClient.SqlCommand("LetterMailingList_Delete", connection)
            Try
                cmd.Parameters.Add("@LetterMailingListId", SqlDbType.Int).Value = letterMailingListId
                cmd.CommandType = CommandType.StoredProcedure
                ' Open sits inside the Try, so the Close in Finally runs whether opening fails,
                ' execution fails or neither does. Calling Close on a connection that never opened
                ' does nothing.
                connection.Open()
                cmd.ExecuteNonQuery()
            Finally
                connection.Close()
            End Try
        End Sub
#End Region

#Region "Save"
        ''' <summary>
        ''' Sends the persisted fields to LetterMailingList_Save and returns the procedure's RETURN
        ''' value as the list id. LastUsed and IsShared are not among the parameters, so this call
        ''' does not write them.
        ''' </summary>
        Public Overrides Function Save(letterMailingList As Model.LetterMailing.LetterMailingList) As Integer
            Dim connection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd = New SqlClient.SqlCommand("LetterMailingList_Save", connection)
            Try
                With cmd.Parameters
                    .Add("@LetterMailingListId", SqlDbType.Int).Value = letterMailingList.LetterMailingListId
                    ' The name is declared as NVarChar of size 100, the same type and width
                    ' CheckName uses when it tests a name.
                    .Add("@Name", SqlDbType.NVarChar, 100).Value = letterMailingList.Name
                    .Add("@CreatedBy", SqlDbType.Int).Value = letterMailingList.CreatedBy
                    .Add("@DesignId", SqlDbType.Int).Value = letterMailingList.DesignId
                    .Add("@CaseArchiveMappingId", SqlDbType.Int).Value = letterMailingList.CaseArchiveMappingId
                    ' A ReturnValue-direction parameter receives the integer from the procedure's
                    ' RETURN statement. Its value is filled only once ExecuteNonQuery has
                    ' completed, so it must be read after that call.
                    .Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
                End With

                cmd.CommandType = CommandType.StoredProcedure
                connection.Open()
                cmd.ExecuteNonQuery()

                ' CInt turns the RETURN value into the result. For example, a procedure ending in
                ' RETURN 42 makes Save return 42, and a procedure that reaches its end without
                ' RETURN gives 0.
                Return CInt(cmd.Parameters("@ReturnId").Value)
            Finally
                connection.Close()
            End Try

        End Function
#End Region

#Region "LoadByUserId"
        ''' <summary>
        ''' Builds the lists visible for the given user from LetterMailingList_LoadByUserId, one
        ''' model object per row, in the order the procedure returns them. An empty result set
        ''' yields an empty list rather than Nothing.
        ''' </summary>
        Public Overrides Function LoadByUserId(userId As Integer) As GartaNiaObjectList(Of Model.LetterMailing.LetterMailingList)
            Dim objectList As New GartaNiaObjectList(Of Model.LetterMailing.LetterMailingList)
            Dim dr As LetterMailingListLoadByUserId
            Try
                ' The wrapper owns the reader, and through CommandBehavior.CloseConnection it also
                ' owns the connection, so closing it in Finally releases both. If opening the
                ' reader throws, dr stays Nothing and the Finally check skips Close.
                dr = New LetterMailingListLoadByUserId(LetterMailingListLoadByUserId_DR(userId))
                While dr.Read()
                    Dim objectData As New Model.LetterMailing.LetterMailingList(Provider)
                    FillProperties(objectData, dr)
                    objectList.Add(objectData)
                End While
            Finally
                If dr IsNot Nothing Then dr.Close()
            End Try
            Return objectList
        End Function

        ''' <summary>
        ''' Copies one LoadByUserId row into a model object. IsShared is taken directly from the
        ''' IsShared column, whereas the LoadById overload derives it.
        ''' </summary>
        Private Sub FillProperties(ByVal objectData As Model.LetterMailing.LetterMailingList, ByVal dr As LetterMailingListLoadByUserId)
            objectData.LetterMailingListId = dr.LetterMailingListId
            objectData.Name = dr.Name
            objectData.CreatedBy = dr.CreatedBy
            objectData.LastUsed = dr.LastUsed
            objectData.DesignId = dr.DesignId
            objectData.CaseArchiveMappingId = dr.CaseArchiveMappingId
            objectData.IsShared = dr.IsShared

            ' Looks up the creator's display name with a separate UserInformation.LoadById call
            ' for each row while the reader is still open. A result of N lists therefore costs N
            ' extra user lookups, and lists by the same creator repeat the same lookup.
            objectData.SharedBy_DisplayName =
                GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.CreatedBy, "").DisplayName
        End Sub

        ''' <summary>
        ''' Opens the connection and returns a live reader without closing anything.
        ''' CommandBehavior.CloseConnection ties the connection's lifetime to the reader, so the
        ''' caller must close the returned reader to free the connection.
        ''' </summary>
        Private Function LetterMailingListLoadByUserId_DR(userId As Integer) As SqlClient.SqlDataReader
            Dim connection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlClient.SqlCommand("LetterMailingList_LoadByUserId", connection)

            cmd.Parameters.Add("@UserId", SqlDbType.Int).Value = userId

            cmd.CommandType = System.Data.CommandType.StoredProcedure
            connection.Open()
            Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

        ''' <summary>
        ''' Typed view over the LoadByUserId result set. GetOrdinal stores each column's ordinal in
        ''' a private Integer field, and each read-only property passes that ordinal to the matching
        ''' GartaNiaDB getter to get the value of the current row.
        ''' </summary>
        Private Class LetterMailingListLoadByUserId
            Inherits Provider.StoredProcedureWrapperBase
            Public Sub New(ByVal dataReader As SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' SqlDataReader.GetOrdinal throws IndexOutOfRangeException for a column name that is
            ''' not in the result set. All seven columns named here must therefore be returned by
            ''' the procedure, even if no caller reads the property.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _LetterMailingListId = GartaNiaDB.SQLDataReader.GetOrdinal("LetterMailingListId")
                _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
                _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
                _LastUsed = GartaNiaDB.SQLDataReader.GetOrdinal("LastUsed")
                _DesignId = GartaNiaDB.SQLDataReader.GetOrdinal("DesignId")
                _IsShared = GartaNiaDB.SQLDataReader.GetOrdinal("IsShared")
                _CaseArchiveMappingId = GartaNiaDB.SQLDataReader.GetOrdinal("CaseArchiveMappingId")
            End Sub

            ''' <summary>
            ''' Each underscore field holds a column position, not a value. The property of the same
            ''' name reads that column for whatever row the reader is currently on.
            ''' </summary>
            Private _LetterMailingListId As Integer
            Public ReadOnly Property LetterMailingListId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_LetterMailingListId)
                End Get
            End Property

            Private _Name As Integer
            Public ReadOnly Property Name() As String
                Get
                    Return GartaNiaDB.GetString(_Name)
                End Get
            End Property

            Private _CreatedBy As Integer
            Public ReadOnly Property CreatedBy() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_CreatedBy)
                End Get
            End Property

            ''' <summary>
            ''' _LastUsed is an Integer like the other fields even though LastUsed returns a Date,
            ''' because the field stores the column's position and not its data.
            ''' </summary>
            Private _LastUsed As Integer
            Public ReadOnly Property LastUsed() As Date
                Get
                    Return GartaNiaDB.GetDateTime(_LastUsed)
                End Get
            End Property

            Private _DesignId As Integer
            Public ReadOnly Property DesignId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DesignId)
                End Get
            End Property

            ''' <summary>
            ''' The flag is read with GetBoolean from the procedure's own column, not computed from
            ''' the creator as LoadById does.
            ''' </summary>
            Private _IsShared As Integer
            Public ReadOnly Property IsShared() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_IsShared)
                End Get
            End Property

            Private _CaseArchiveMappingId As Integer
            Public ReadOnly Property CaseArchiveMappingId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_CaseArchiveMappingId)
                End Get
            End Property
        End Class

#End Region

#Region "LoadById"
        ''' <summary>
        ''' Loads one list by id. Because objectData is assigned only inside the If, the method
        ''' returns Nothing when the procedure yields no row.
        ''' </summary>
        Public Overrides Function LoadById(id As Integer) As Model.LetterMailing.LetterMailingList
            Dim objectData As Model.LetterMailing.LetterMailingList
            Dim dr As LetterMailingListLoadById
            Try
                dr = New LetterMailingListLoadById(LetterMailingListLoadById_DR(id))
                ' If rather than While means only the first row is used; any further rows are
                ' discarded when the reader closes.
                If dr.Read() Then
                    objectData = New Model.LetterMailing.LetterMailingList(Provider)
                    FillProperties(objectData, dr)
                End If
            Finally
                If dr IsNot Nothing Then dr.Close()
            End Try
            Return objectData
        End Function

        ''' <summary>
        ''' Fills a list from a LoadById row. LastUsed and SharedBy_DisplayName are not set here, so
        ''' they keep whatever value a new model object starts with.
        ''' </summary>
        Private Sub FillProperties(ByVal objectData As Model.LetterMailing.LetterMailingList, ByVal dr As LetterMailingListLoadById)
            objectData.LetterMailingListId = dr.LetterMailingListId
            objectData.Name = dr.Name
            objectData.CreatedBy = dr.CreatedBy
            objectData.DesignId = dr.DesignId
            objectData.CaseArchiveMappingId = dr.CaseArchiveMappingId
            ' IsShared is derived rather than read: it is True whenever the list's creator differs
            ' from the provider's current UserId. For example, a list created by user 7 gives True
            ' when loaded with UserId 12, and False when loaded with UserId 7.
            objectData.IsShared = (dr.CreatedBy <> DatabaseProvider.UserId)
        End Sub

        ''' <summary>
        ''' Follows the same pattern as the LoadByUserId reader: the connection opened here closes
        ''' only when the returned reader is closed.
        ''' </summary>
        Private Function LetterMailingListLoadById_DR(Id As Integer) As SqlClient.SqlDataReader
            Dim connection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlClient.SqlCommand("LetterMailingList_LoadById", connection)

            cmd.Parameters.Add("@Id", SqlDbType.Int).Value = Id

            cmd.CommandType = System.Data.CommandType.StoredProcedure
            connection.Open()
            Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

        ''' <summary>
        ''' Typed view over the LoadById result set. It names five columns, leaving out LastUsed and
        ''' IsShared, so this procedure does not have to return those two.
        ''' </summary>
        Private Class LetterMailingListLoadById
            Inherits Provider.StoredProcedureWrapperBase
            Public Sub New(ByVal dataReader As SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' All five names must exist in the result set, because SqlDataReader.GetOrdinal throws
            ''' for an unknown column.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _LetterMailingListId = GartaNiaDB.SQLDataReader.GetOrdinal("LetterMailingListId")
                _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
                _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
                _DesignId = GartaNiaDB.SQLDataReader.GetOrdinal("DesignId")
                _CaseArchiveMappingId = GartaNiaDB.SQLDataReader.GetOrdinal("CaseArchiveMappingId")
            End Sub

            ''' <summary>
            ''' Ordinals are stored per wrapper class. The same column may sit at a different
            ''' position here than in the LoadByUserId result, so the two wrappers cannot be swapped
            ''' for each other.
            ''' </summary>
            Private _LetterMailingListId As Integer
            Public ReadOnly Property LetterMailingListId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_LetterMailingListId)
                End Get
            End Property

            Private _Name As Integer
            Public ReadOnly Property Name() As String
                Get
                    Return GartaNiaDB.GetString(_Name)
                End Get
            End Property

            Private _CreatedBy As Integer
            Public ReadOnly Property CreatedBy() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_CreatedBy)
                End Get
            End Property

            Private _DesignId As Integer
            Public ReadOnly Property DesignId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DesignId)
                End Get
            End Property

            Private _CaseArchiveMappingId As Integer
            Public ReadOnly Property CaseArchiveMappingId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_CaseArchiveMappingId)
                End Get
            End Property
        End Class

#End Region

#Region "InUse"
        ''' <summary>
        ''' Asks LetterMailingList_InUse about the list and converts the procedure's RETURN integer
        ''' to the UseStatus member with that value.
        ''' </summary>
        Public Overrides Function InUse(id As Integer) As UseStatus
            Dim connection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlClient.SqlCommand("LetterMailingList_InUse", connection)
            Try
                cmd.Parameters.Add("@LetterMailingListId", SqlDbType.Int).Value = id
                ' Uses the same ReturnValue mechanism as Save; the RETURN integer lands in this
                ' parameter once ExecuteNonQuery has run.
                cmd.Parameters.Add("@ReturnResult", SqlDbType.Int).Direction = ParameterDirection.ReturnValue

                cmd.CommandType = CommandType.StoredProcedure
                connection.Open()
                cmd.ExecuteNonQuery()
            Finally
                connection.Close()
            End Try
            ' The parameter is read after Finally has closed the connection, which still works
            ' because the value stays on the command's parameter. CType to an enum does not check
            ' membership, so a RETURN value with no matching UseStatus member is passed through as
            ' that number.
            Return CType(cmd.Parameters("@ReturnResult").Value, UseStatus)
        End Function
#End Region

#Region "CheckName"
        ''' <summary>
        ''' Checks a proposed name through LetterMailingList_CheckName for the current user and the
        ''' given list id. It returns True when the procedure's RETURN value is nonzero and False
        ''' when it is zero.
        ''' </summary>
        Public Overrides Function CheckName(id As Integer, name As String) As Boolean
            Dim connection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlClient.SqlCommand("LetterMailingList_CheckName", connection)

            ' The user id comes from the provider rather than from a parameter, so the check is
            ' always made for the user the provider represents.
            cmd.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
            cmd.Parameters.Add("@LetterMailingListId", SqlDbType.Int).Value = id
            cmd.Parameters.Add("@Name", SqlDbType.NVarChar, 100).Value = name
            cmd.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue

            cmd.CommandType = CommandType.StoredProcedure
            Try
                connection.Open()
                cmd.ExecuteNonQuery()
            Finally
                connection.Close()
            End Try

            ' Assigning to the function name sets the return value without leaving the function,
            ' so the Dispose on the next line still runs. CBool maps any nonzero integer to True
            ' (for example RETURN 1 or RETURN -1) and 0 to False.
            CheckName = CBool(cmd.Parameters("@ReturnId").Value)
            connection.Dispose()
        End Function
#End Region

#Region "SetPropertiesForContacts"
        ''' <summary>
        ''' Applies custom data to the contacts of a list through
        ''' LetterMailingList_SetPropertiesForContacts, then replaces parts on those contacts for
        ''' the form fields in changedParts. The procedure has finished and its connection is closed
        ''' before UpdateParts starts, so a failure while updating parts does not undo the
        ''' procedure's work.
        ''' </summary>
        Public Overrides Sub SetPropertiesForContacts(letterMailingListId As Integer, customdata As String, setPropertiesType As Model.LetterMailing.LetterMailingList.ItemsType,
                                                      changedParts As GartaNiaDictionary(Of Integer, GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Part.Part)))
            Dim connection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlClient.SqlCommand("LetterMailingList_SetPropertiesForContacts", connection)
            Try
                With cmd.Parameters
                    .Add("@LetterMailingListId", SqlDbType.Int).Value = letterMailingListId
                    .Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
                    ' The data is bound as SqlDbType.Xml after passing through
                    ' String.RemoveIllegalXMLChars. The text must therefore be XML that SQL Server
                    ' can parse, or ExecuteNonQuery throws.
                    .Add("@CustomData", SqlDbType.Xml).Value = Global.Gartania.StringHelperFunctions.String.RemoveIllegalXMLChars(customdata)
                    ' The items type enum is sent as its integer value, and the same value later
                    ' decides which contacts LoadContacts reloads.
                    .Add("@ItemsType", SqlDbType.Int).Value = CInt(setPropertiesType)
                End With
                cmd.CommandType = CommandType.StoredProcedure
                connection.Open()
                cmd.ExecuteNonQuery()
            Finally
                connection.Close()
            End Try
            ' The call comes after the Try block, so it runs only when the procedure succeeded; an
            ' exception from the procedure skips the part updates entirely.
            UpdateParts(letterMailingListId, setPropertiesType, changedParts)
        End Sub

        ''' <summary>
        ''' Returns at once when there are no changed parts, before any contact is loaded. Otherwise
        ''' it reloads the list's contacts filtered by setPropertiesType and applies the same
        ''' changes to each contact in turn.
        ''' </summary>
        Private Sub UpdateParts(letterMailingListId As Integer, setPropertiesType As Model.LetterMailing.LetterMailingList.ItemsType,
                                changedParts As GartaNiaDictionary(Of Integer, GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Part.Part)))
            If changedParts Is Nothing OrElse changedParts.Count = 0 Then Return

            Dim contacts As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.AddressBook.Contact) = LoadContacts(letterMailingListId, setPropertiesType)
            ' LoadContacts never returns Nothing, so in practice this guard only catches the empty
            ' list, in which case no contact is touched.
            If contacts Is Nothing OrElse contacts.Count = 0 Then Return
            For Each contact As GartaNia.Fundamentals.Model.AddressBook.Contact In contacts
                UpdateParts(contact, changedParts)
            Next
        End Sub

        ''' <summary>
        ''' For one contact, replaces every part whose form field is a key in changedParts: matching
        ''' existing parts are deleted first, then each part in that key's list is saved for this
        ''' contact. For example, with keys 7 and 9, where 9 maps to an empty list, a contact
        ''' holding parts for fields 7, 9 and 12 loses its parts for 7 and 9, keeps 12, and gets
        ''' only key 7's parts back, so field 9 ends up cleared.
        ''' </summary>
        Private Sub UpdateParts(contact As GartaNia.Fundamentals.Model.AddressBook.Contact, changedParts As GartaNiaDictionary(Of Integer, GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Part.Part)))
            'We have to avoid getting partnames etc. so we cannot use the parts from LoadAllPersons and LoadAllCompanies
            For Each part As GartaNia.Fundamentals.Model.Part.Part In contact.Parts(False)
                ' Deletion depends only on the key being present; the values in changedParts are
                ' never compared with the existing part.
                If changedParts.ContainsKey(part.FormFieldId) Then
                    DatabaseProvider.Part.Delete(part.PartId)
                End If
            Next
            For Each formFieldId As Integer In changedParts.Keys
                Dim list = changedParts.Item(formFieldId)
                ' An empty or Nothing list saves nothing, but its key has already caused the
                ' matching existing parts to be deleted above.
                If list Is Nothing OrElse list.Count = 0 Then Continue For
                For Each part As GartaNia.Fundamentals.Model.Part.Part In list
                    ' PartId is reset to its default value, and RecordId and TableId point the
                    ' part at this contact before Save. The same Part instances are reused for
                    ' every contact in the outer loop, so once UpdateParts finishes they carry the
                    ' id of the last contact processed.
                    part.PartId = Nothing
                    part.RecordId = contact.ContactId
                    part.TableId = TableId.Contact
                    part.Save()
                Next
            Next
        End Sub

        ''' <summary>
        ''' Chooses the contacts to update by items type. OnlyCompanies loads companies, OnlyPersons
        ''' loads persons, and any other value loads every contact of the list through
        ''' LoadAllContacts. A list is always returned, empty when nothing is found.
        ''' </summary>
        Private Function LoadContacts(letterMailingListId As Integer, loadType As Model.LetterMailing.LetterMailingList.ItemsType) _
            As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.AddressBook.Contact)
            Dim objectList As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.AddressBook.Contact)
            If loadType = Model.LetterMailing.LetterMailingList.ItemsType.OnlyCompanies Then
                Dim companies As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.AddressBook.Company) = LoadAllCompanies(letterMailingListId)
                If companies IsNot Nothing AndAlso companies.Count > 0 Then
                    ' Company and Person objects both go into the Contact list, just as
                    ' LoadAllContacts assigns both to a Contact variable.
                    For Each company As GartaNia.Fundamentals.Model.AddressBook.Contact In companies
                        objectList.Add(company)
                    Next
                End If
            ElseIf loadType = Model.LetterMailing.LetterMailingList.ItemsType.OnlyPersons Then
                Dim persons As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.AddressBook.Person) = LoadAllPersons(letterMailingListId)
                If persons IsNot Nothing AndAlso persons.Count > 0 Then
                    For Each person As GartaNia.Fundamentals.Model.AddressBook.Contact In persons
                        objectList.Add(person)
                    Next
                End If
            Else
                ' LoadAllContacts is called without loadCompanyName, so person rows loaded on this
                ' path do not get CompanyNameStandalone set.
                objectList = LoadAllContacts(letterMailingListId)
                If objectList Is Nothing Then objectList = New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.AddressBook.Contact)
            End If
            Return objectList
        End Function

#End Region

#Region "LoadAllPersons"
        ''' <summary>
        ''' Reads every person on the list through LetterMailingList_LoadAllPersons and fills each
        ''' with its parts, phones and e-mail addresses. An empty result gives an empty list.
        ''' </summary>
        Public Overrides Function LoadAllPersons(letterMailingListId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.AddressBook.Person)
            Dim objectList As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.AddressBook.Person)
            Dim dr As LetterMailingList_LoadAllPersons
            Try
                dr = New LetterMailingList_LoadAllPersons(LetterMailingList_LoadAllPersons_DR(letterMailingListId))
                While dr.Read()
                    Dim objectData As New GartaNia.Fundamentals.Model.AddressBook.Person(Provider)
                    FillProperties(objectData, dr)
                    objectList.Add(objectData)
                End While
            Finally
                If dr IsNot Nothing Then dr.Close()
            End Try
            Return objectList
        End Function

        ''' <summary>
        ''' Copies a person row, then makes three further loads for that person: parts, phones and
        ''' e-mail addresses. A list of 40 persons therefore costs one reader plus 120 further
        ''' loads, all made while the outer reader is still open.
        ''' </summary>
        Private Sub FillProperties(ByVal objectData As GartaNia.Fundamentals.Model.AddressBook.Person, ByVal dr As LetterMailingList_LoadAllPersons)
            objectData.ContactId = dr.ContactId
            objectData.DisplayName = dr.DisplayName
            objectData.UrlAddress = dr.UrlAddress
            objectData.ContactTypeId = dr.ContactTypeId
            objectData.Created = dr.Created
            objectData.CreatedBy = dr.CreatedBy
            objectData.CreatedBy_Name = dr.CreatedBy_Name
            objectData.LastEdited = dr.LastEdited
            objectData.LastEditedBy = dr.LastEditedBy
            objectData.LastEditedBy_Name = dr.LastEditedBy_Name
            objectData.CustomData = dr.CustomData
            objectData.Account = dr.Account
            ' SynchronizeSource arrives as an Integer, and CType to the enum keeps any integer,
            ' including values with no named member.
            objectData.SynchronizeSource = CType(dr.SynchronizeSource, SynchronizeSource)
            objectData.SynchronizeIdentifier = dr.SynchronizeIdentifier
            objectData.Disabled = dr.Disabled
            objectData.FirstName = dr.FirstName
            objectData.LastName = dr.LastName
            objectData.Position = dr.Position

            ' Parts are keyed by TableId.Contact and the contact id, whereas the phones and e-mail
            ' addresses below are keyed by TableId.Person.
            objectData.PartList =
                Provider.Part.LoadByParent(objectData.ContactId, TableId.Contact, False, False)
            ' A Nothing result is replaced by an empty list, so callers can loop over PartList
            ' without checking for Nothing.
            If objectData.PartList Is Nothing Then objectData.PartList =
                New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Part.Part)

            objectData.Phones =
                Global.GartaNia.Fundamentals.Model.Users.Phone.LoadByParent(DatabaseProvider, TableId.Person, dr.ContactId)
            objectData.EmailAddresses =
                Global.GartaNia.Fundamentals.Model.Users.EmailAddress.LoadByParent(
                    DatabaseProvider, TableId.Person, dr.ContactId, False)
        End Sub

        ''' <summary>
        ''' The connection opened here belongs to the returned reader and closes when LoadAllPersons
        ''' closes that reader.
        ''' </summary>
        Private Function LetterMailingList_LoadAllPersons_DR(letterMailingListId As Integer) As SqlClient.SqlDataReader
            Dim connection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlClient.SqlCommand("LetterMailingList_LoadAllPersons", connection)

            cmd.Parameters.Add("@LetterMailingListId", SqlDbType.Int).Value = letterMailingListId

            cmd.CommandType = System.Data.CommandType.StoredProcedure
            connection.Open()
            Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

        ''' <summary>
        ''' Typed view over the persons result set. It resolves 19 columns, including TableId, which
        ''' the persons FillProperties never reads, so the procedure must still return that column.
        ''' </summary>
        Private Class LetterMailingList_LoadAllPersons
            Inherits Provider.StoredProcedureWrapperBase
            Public Sub New(ByVal dataReader As SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' A missing column makes SqlDataReader.GetOrdinal throw IndexOutOfRangeException.
            ''' Removing a column from the procedure therefore means removing its line here as well.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _ContactId = GartaNiaDB.SQLDataReader.GetOrdinal("ContactId")
                _TableId = GartaNiaDB.SQLDataReader.GetOrdinal("TableId")
                _DisplayName = GartaNiaDB.SQLDataReader.GetOrdinal("DisplayName")
                _FirstName = GartaNiaDB.SQLDataReader.GetOrdinal("FirstName")
                _LastName = GartaNiaDB.SQLDataReader.GetOrdinal("LastName")
                _UrlAddress = GartaNiaDB.SQLDataReader.GetOrdinal("UrlAddress")
                _ContactTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("ContactTypeId")
                _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
                _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
                _CreatedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy_Name")
                _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
                _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
                _LastEditedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy_Name")
                _CustomData = GartaNiaDB.SQLDataReader.GetOrdinal("CustomData")
                _Account = GartaNiaDB.SQLDataReader.GetOrdinal("Account")
                _SynchronizeSource = GartaNiaDB.SQLDataReader.GetOrdinal("SynchronizeSource")
                _SynchronizeIdentifier = GartaNiaDB.SQLDataReader.GetOrdinal("SynchronizeIdentifier")
                _Position = GartaNiaDB.SQLDataReader.GetOrdinal("Position")
                _Disabled = GartaNiaDB.SQLDataReader.GetOrdinal("Disabled")
            End Sub

            ''' <summary>
            ''' Each private field is an ordinal, and the matching property returns the current
            ''' row's value through GartaNiaDB.
            ''' </summary>
            Private _ContactId As Integer
            Public ReadOnly Property ContactId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ContactId)
                End Get
            End Property

            Private _TableId As Integer
            Public ReadOnly Property TableId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_TableId)
                End Get
            End Property

            Private _DisplayName As Integer
            Public ReadOnly Property DisplayName() As String
                Get
                    Return GartaNiaDB.GetString(_DisplayName)
                End Get
            End Property

            Private _FirstName As Integer
            Public ReadOnly Property FirstName() As String
                Get
                    Return GartaNiaDB.GetString(_FirstName)
                End Get
            End Property

            Private _LastName As Integer
            Public ReadOnly Property LastName() As String
                Get
                    Return GartaNiaDB.GetString(_LastName)
                End Get
            End Property

            Private _UrlAddress As Integer
            Public ReadOnly Property UrlAddress() As String
                Get
                    Return GartaNiaDB.GetString(_UrlAddress)
                End Get
            End Property

            Private _ContactTypeId As Integer
            Public ReadOnly Property ContactTypeId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ContactTypeId)
                End Get
            End Property

            Private _Created As Integer
            Public ReadOnly Property Created() As Date
                Get
                    Return GartaNiaDB.GetDateTime(_Created)
                End Get
            End Property

            Private _CreatedBy As Integer
            Public ReadOnly Property CreatedBy() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_CreatedBy)
                End Get
            End Property

            ''' <summary>
            ''' CreatedBy_Name and LastEditedBy_Name come from the procedure alongside the ids. No
            ''' separate user lookup is made for them, unlike SharedBy_DisplayName in LoadByUserId.
            ''' </summary>
            Private _CreatedBy_Name As Integer
            Public ReadOnly Property CreatedBy_Name() As String
                Get
                    Return GartaNiaDB.GetString(_CreatedBy_Name)
                End Get
            End Property

            Private _LastEdited As Integer
            Public ReadOnly Property LastEdited() As Date
                Get
                    Return GartaNiaDB.GetDateTime(_LastEdited)
                End Get
            End Property

            Private _LastEditedBy As Integer
            Public ReadOnly Property LastEditedBy() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_LastEditedBy)
                End Get
            End Property

            Private _LastEditedBy_Name As Integer
            Public ReadOnly Property LastEditedBy_Name() As String
                Get
                    Return GartaNiaDB.GetString(_LastEditedBy_Name)
                End Get
            End Property

            Private _CustomData As Integer
            Public ReadOnly Property CustomData() As String
                Get
                    Return GartaNiaDB.GetString(_CustomData)
                End Get
            End Property

            Private _Account As Integer
            Public ReadOnly Property Account() As String
                Get
                    Return GartaNiaDB.GetString(_Account)
                End Get
            End Property

            ''' <summary>
            ''' SynchronizeSource is exposed as a raw Integer; FillProperties converts it to the
            ''' enum.
            ''' </summary>
            Private _SynchronizeSource As Integer
            Public ReadOnly Property SynchronizeSource() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_SynchronizeSource)
                End Get
            End Property

            Private _SynchronizeIdentifier As Integer
            Public ReadOnly Property SynchronizeIdentifier() As String
                Get
                    Return GartaNiaDB.GetString(_SynchronizeIdentifier)
                End Get
            End Property

            Private _Position As Integer
            Public ReadOnly Property Position() As String
                Get
                    Return GartaNiaDB.GetString(_Position)
                End Get
            End Property

            Private _Disabled As Integer
            Public ReadOnly Property Disabled() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_Disabled)
                End Get
            End Property
        End Class

#End Region

#Region "LoadAllCompanies"
        ''' <summary>
        ''' Reads every company on the list through LetterMailingList_LoadAllCompanies. Unlike
        ''' persons, companies get only their parts loaded here, with no phones or e-mail addresses.
        ''' </summary>
        Public Overrides Function LoadAllCompanies(letterMailingListId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.AddressBook.Company)
            Dim objectList As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.AddressBook.Company)
            Dim dr As LetterMailingList_LoadAllCompanies
            Try
                dr = New LetterMailingList_LoadAllCompanies(LetterMailingList_LoadAllCompanies_DR(letterMailingListId))
                While dr.Read()
                    Dim objectData As New GartaNia.Fundamentals.Model.AddressBook.Company(Provider)
                    FillProperties(objectData, dr)
                    objectList.Add(objectData)
                End While
            Finally
                If dr IsNot Nothing Then dr.Close()
            End Try
            Return objectList
        End Function

        ''' <summary>
        ''' Copies the fields shared by all contacts plus the part list. FirstName, LastName and
        ''' Position are resolved by the wrapper but never copied onto the company.
        ''' </summary>
        Private Sub FillProperties(ByVal objectData As GartaNia.Fundamentals.Model.AddressBook.Company, ByVal dr As LetterMailingList_LoadAllCompanies)
            objectData.ContactId = dr.ContactId
            objectData.DisplayName = dr.DisplayName
            objectData.UrlAddress = dr.UrlAddress
            objectData.ContactTypeId = dr.ContactTypeId
            objectData.Created = dr.Created
            objectData.CreatedBy = dr.CreatedBy
            objectData.CreatedBy_Name = dr.CreatedBy_Name
            objectData.LastEdited = dr.LastEdited
            objectData.LastEditedBy = dr.LastEditedBy
            objectData.LastEditedBy_Name = dr.LastEditedBy_Name
            objectData.CustomData = dr.CustomData
            objectData.Account = dr.Account
            objectData.SynchronizeSource = CType(dr.SynchronizeSource, SynchronizeSource)
            objectData.SynchronizeIdentifier = dr.SynchronizeIdentifier
            objectData.Disabled = dr.Disabled

            ' Parts are keyed by TableId.Contact, as for persons, which adds one further load per
            ' company.
            objectData.PartList =
                Provider.Part.LoadByParent(objectData.ContactId, TableId.Contact, False, False)
            If objectData.PartList Is Nothing Then objectData.PartList =
                New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Part.Part)
        End Sub

        ''' <summary>
        ''' The reader owns the connection through CommandBehavior.CloseConnection, and
        ''' LoadAllCompanies closes it in its Finally block.
        ''' </summary>
        Private Function LetterMailingList_LoadAllCompanies_DR(letterMailingListId As Integer) As SqlClient.SqlDataReader
            Dim connection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlClient.SqlCommand("LetterMailingList_LoadAllCompanies", connection)

            cmd.Parameters.Add("@LetterMailingListId", SqlDbType.Int).Value = letterMailingListId

            cmd.CommandType = System.Data.CommandType.StoredProcedure
            connection.Open()
            Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

        ''' <summary>
        ''' Typed view over the companies result set. It resolves the same 19 columns as the persons
        ''' wrapper, so both procedures must return the same column names.
        ''' </summary>
        Private Class LetterMailingList_LoadAllCompanies
            Inherits Provider.StoredProcedureWrapperBase
            Public Sub New(ByVal dataReader As SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' Every name here must be in the result set, including FirstName, LastName and
            ''' Position, which no company field receives.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _ContactId = GartaNiaDB.SQLDataReader.GetOrdinal("ContactId")
                _TableId = GartaNiaDB.SQLDataReader.GetOrdinal("TableId")
                _DisplayName = GartaNiaDB.SQLDataReader.GetOrdinal("DisplayName")
                _FirstName = GartaNiaDB.SQLDataReader.GetOrdinal("FirstName")
                _LastName = GartaNiaDB.SQLDataReader.GetOrdinal("LastName")
                _UrlAddress = GartaNiaDB.SQLDataReader.GetOrdinal("UrlAddress")
                _ContactTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("ContactTypeId")
                _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
                _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
                _CreatedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy_Name")
                _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
                _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
                _LastEditedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy_Name")
                _CustomData = GartaNiaDB.SQLDataReader.GetOrdinal("CustomData")
                _Account = GartaNiaDB.SQLDataReader.GetOrdinal("Account")
                _SynchronizeSource = GartaNiaDB.SQLDataReader.GetOrdinal("SynchronizeSource")
                _SynchronizeIdentifier = GartaNiaDB.SQLDataReader.GetOrdinal("SynchronizeIdentifier")
                _Position = GartaNiaDB.SQLDataReader.GetOrdinal("Position")
                _Disabled = GartaNiaDB.SQLDataReader.GetOrdinal("Disabled")
            End Sub

            Private _ContactId As Integer
            Public ReadOnly Property ContactId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ContactId)
                End Get
            End Property

            ''' <summary>
            ''' TableId is resolved but never read for companies; each object's class is fixed by
            ''' which procedure ran.
            ''' </summary>
            Private _TableId As Integer
            Public ReadOnly Property TableId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_TableId)
                End Get
            End Property

            Private _DisplayName As Integer
            Public ReadOnly Property DisplayName() As String
                Get
                    Return GartaNiaDB.GetString(_DisplayName)
                End Get
            End Property

            Private _FirstName As Integer
            Public ReadOnly Property FirstName() As String
                Get
                    Return GartaNiaDB.GetString(_FirstName)
                End Get
            End Property

            Private _LastName As Integer
            Public ReadOnly Property LastName() As String
                Get
                    Return GartaNiaDB.GetString(_LastName)
                End Get
            End Property

            Private _UrlAddress As Integer
            Public ReadOnly Property UrlAddress() As String
                Get
                    Return GartaNiaDB.GetString(_UrlAddress)
                End Get
            End Property

            Private _ContactTypeId As Integer
            Public ReadOnly Property ContactTypeId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ContactTypeId)
                End Get
            End Property

            Private _Created As Integer
            Public ReadOnly Property Created() As Date
                Get
                    Return GartaNiaDB.GetDateTime(_Created)
                End Get
            End Property

            Private _CreatedBy As Integer
            Public ReadOnly Property CreatedBy() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_CreatedBy)
                End Get
            End Property

            Private _CreatedBy_Name As Integer
            Public ReadOnly Property CreatedBy_Name() As String
                Get
                    Return GartaNiaDB.GetString(_CreatedBy_Name)
                End Get
            End Property

            Private _LastEdited As Integer
            Public ReadOnly Property LastEdited() As Date
                Get
                    Return GartaNiaDB.GetDateTime(_LastEdited)
                End Get
            End Property

            Private _LastEditedBy As Integer
            Public ReadOnly Property LastEditedBy() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_LastEditedBy)
                End Get
            End Property

            Private _LastEditedBy_Name As Integer
            Public ReadOnly Property LastEditedBy_Name() As String
                Get
                    Return GartaNiaDB.GetString(_LastEditedBy_Name)
                End Get
            End Property

            Private _CustomData As Integer
            Public ReadOnly Property CustomData() As String
                Get
                    Return GartaNiaDB.GetString(_CustomData)
                End Get
            End Property

            Private _Account As Integer
            Public ReadOnly Property Account() As String
                Get
                    Return GartaNiaDB.GetString(_Account)
                End Get
            End Property

            Private _SynchronizeSource As Integer
            Public ReadOnly Property SynchronizeSource() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_SynchronizeSource)
                End Get
            End Property

            Private _SynchronizeIdentifier As Integer
            Public ReadOnly Property SynchronizeIdentifier() As String
                Get
                    Return GartaNiaDB.GetString(_SynchronizeIdentifier)
                End Get
            End Property

            Private _Position As Integer
            Public ReadOnly Property Position() As String
                Get
                    Return GartaNiaDB.GetString(_Position)
                End Get
            End Property

            Private _Disabled As Integer
            Public ReadOnly Property Disabled() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_Disabled)
                End Get
            End Property
        End Class

#End Region

#Region "LoadAllContacts"
        ''' <summary>
        ''' Reads every contact on the list, persons and companies together, building a Person or a
        ''' Company per row from the TableId column. When loadCompanyName is True, each person row
        ''' also gets CompanyNameStandalone copied from CompanyName after filling.
        ''' </summary>
        Public Overrides Function LoadAllContacts(letterMailingListId As Integer, Optional loadCompanyName As Boolean = False) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.AddressBook.Contact)
            Dim objectList As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.AddressBook.Contact)
            Dim dr As LetterMailingList_LoadAllContacts
            Try
                dr = New LetterMailingList_LoadAllContacts(LetterMailingList_LoadAllContacts_DR(letterMailingListId))
                While dr.Read()
                    Dim objectData As GartaNia.Fundamentals.Model.AddressBook.Contact
                    ' Any TableId other than TableId.Company yields a Person, including values
                    ' that are neither company nor person.
                    If dr.TableId = TableId.Company Then
                        objectData = New GartaNia.Fundamentals.Model.AddressBook.Company(Provider)
                    Else
                        objectData = New GartaNia.Fundamentals.Model.AddressBook.Person(Provider)
                    End If
                    FillProperties(objectData, dr)
                    ' This test names TableId.Person explicitly. A row built as a Person because
                    ' its TableId was some third value therefore does not get the company name
                    ' copied.
                    If loadCompanyName AndAlso dr.TableId = TableId.Person Then
                        CType(objectData, GartaNia.Fundamentals.Model.AddressBook.Person).CompanyNameStandalone = CType(objectData, GartaNia.Fundamentals.Model.AddressBook.Person).CompanyName
                    End If
                    objectList.Add(objectData)
                End While
            Finally
                If dr IsNot Nothing Then dr.Close()
            End Try
            Return objectList
        End Function

        ''' <summary>
        ''' Fills the common contact fields, then sets CPR or CVR according to the object's runtime
        ''' type. Since the caller chose that type from TableId, a person gets the Cpr column and a
        ''' company the CVR column; FirstName, LastName and Position are resolved by the wrapper but
        ''' not copied.
        ''' </summary>
        Private Sub FillProperties(ByVal objectData As GartaNia.Fundamentals.Model.AddressBook.Contact, ByVal dr As LetterMailingList_LoadAllContacts)
            objectData.ContactId = dr.ContactId
            objectData.DisplayName = dr.DisplayName
            objectData.UrlAddress = dr.UrlAddress
            objectData.ContactTypeId = dr.ContactTypeId
            objectData.Created = dr.Created
            objectData.CreatedBy = dr.CreatedBy
            objectData.CreatedBy_Name = dr.CreatedBy_Name
            objectData.LastEdited = dr.LastEdited
            objectData.LastEditedBy = dr.LastEditedBy
            objectData.LastEditedBy_Name = dr.LastEditedBy_Name
            objectData.CustomData = dr.CustomData
            objectData.Account = dr.Account
            objectData.SynchronizeSource = CType(dr.SynchronizeSource, SynchronizeSource)
            objectData.SynchronizeIdentifier = dr.SynchronizeIdentifier
            objectData.Disabled = dr.Disabled

            If TypeOf objectData Is GartaNia.Fundamentals.Model.AddressBook.Person Then
                CType(objectData, GartaNia.Fundamentals.Model.AddressBook.Person).CPR = dr.Cpr
            ElseIf TypeOf objectData Is GartaNia.Fundamentals.Model.AddressBook.Company Then
                CType(objectData, GartaNia.Fundamentals.Model.AddressBook.Company).CVR = dr.CVR
            End If

            ' Parts are loaded for every contact, one further load per row; phones and e-mail
            ' addresses are not loaded on this path.
            objectData.PartList =
                Provider.Part.LoadByParent(objectData.ContactId, TableId.Contact, False, False)
            If objectData.PartList Is Nothing Then objectData.PartList = New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Part.Part)

        End Sub

        ''' <summary>
        ''' As with the other readers, closing the returned reader also closes this connection.
        ''' </summary>
        Private Function LetterMailingList_LoadAllContacts_DR(letterMailingListId As Integer) As SqlClient.SqlDataReader
            Dim connection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlClient.SqlCommand("LetterMailingList_LoadAllContacts", connection)

            cmd.Parameters.Add("@LetterMailingListId", SqlDbType.Int).Value = letterMailingListId

            cmd.CommandType = System.Data.CommandType.StoredProcedure
            connection.Open()
            Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

        ''' <summary>
        ''' Typed view over the mixed contacts result set. It resolves the 19 columns of the person
        ''' and company wrappers plus CVR and Cpr, 21 in all.
        ''' </summary>
        Private Class LetterMailingList_LoadAllContacts
            Inherits Provider.StoredProcedureWrapperBase
            Public Sub New(ByVal dataReader As SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' CVR and Cpr are resolved once for the whole result set, so the procedure must return
            ''' both columns even though each row uses at most one of them.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _ContactId = GartaNiaDB.SQLDataReader.GetOrdinal("ContactId")
                _TableId = GartaNiaDB.SQLDataReader.GetOrdinal("TableId")
                _DisplayName = GartaNiaDB.SQLDataReader.GetOrdinal("DisplayName")
                _FirstName = GartaNiaDB.SQLDataReader.GetOrdinal("FirstName")
                _LastName = GartaNiaDB.SQLDataReader.GetOrdinal("LastName")
                _UrlAddress = GartaNiaDB.SQLDataReader.GetOrdinal("UrlAddress")
                _ContactTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("ContactTypeId")
                _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
                _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
                _CreatedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy_Name")
                _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
                _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
                _LastEditedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy_Name")
                _CustomData = GartaNiaDB.SQLDataReader.GetOrdinal("CustomData")
                _Account = GartaNiaDB.SQLDataReader.GetOrdinal("Account")
                _SynchronizeSource = GartaNiaDB.SQLDataReader.GetOrdinal("SynchronizeSource")
                _SynchronizeIdentifier = GartaNiaDB.SQLDataReader.GetOrdinal("SynchronizeIdentifier")
                _Position = GartaNiaDB.SQLDataReader.GetOrdinal("Position")
                _Disabled = GartaNiaDB.SQLDataReader.GetOrdinal("Disabled")
                _CVR = GartaNiaDB.SQLDataReader.GetOrdinal("CVR")
                _Cpr = GartaNiaDB.SQLDataReader.GetOrdinal("Cpr")
            End Sub

            Private _ContactId As Integer
            Public ReadOnly Property ContactId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ContactId)
                End Get
            End Property

            ''' <summary>
            ''' This is the column LoadAllContacts compares against the TableId enum members to
            ''' choose between Person and Company.
            ''' </summary>
            Private _TableId As Integer
            Public ReadOnly Property TableId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_TableId)
                End Get
            End Property

            Private _DisplayName As Integer
            Public ReadOnly Property DisplayName() As String
                Get
                    Return GartaNiaDB.GetString(_DisplayName)
                End Get
            End Property

            Private _FirstName As Integer
            Public ReadOnly Property FirstName() As String
                Get
                    Return GartaNiaDB.GetString(_FirstName)
                End Get
            End Property

            Private _LastName As Integer
            Public ReadOnly Property LastName() As String
                Get
                    Return GartaNiaDB.GetString(_LastName)
                End Get
            End Property

            Private _UrlAddress As Integer
            Public ReadOnly Property UrlAddress() As String
                Get
                    Return GartaNiaDB.GetString(_UrlAddress)
                End Get
            End Property

            Private _ContactTypeId As Integer
            Public ReadOnly Property ContactTypeId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ContactTypeId)
                End Get
            End Property

            Private _Created As Integer
            Public ReadOnly Property Created() As Date
                Get
                    Return GartaNiaDB.GetDateTime(_Created)
                End Get
            End Property

            Private _CreatedBy As Integer
            Public ReadOnly Property CreatedBy() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_CreatedBy)
                End Get
            End Property

            Private _CreatedBy_Name As Integer
            Public ReadOnly Property CreatedBy_Name() As String
                Get
                    Return GartaNiaDB.GetString(_CreatedBy_Name)
                End Get
            End Property

            Private _LastEdited As Integer
            Public ReadOnly Property LastEdited() As Date
                Get
                    Return GartaNiaDB.GetDateTime(_LastEdited)
                End Get
            End Property

            Private _LastEditedBy As Integer
            Public ReadOnly Property LastEditedBy() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_LastEditedBy)
                End Get
            End Property

            Private _LastEditedBy_Name As Integer
            Public ReadOnly Property LastEditedBy_Name() As String
                Get
                    Return GartaNiaDB.GetString(_LastEditedBy_Name)
                End Get
            End Property

            Private _CustomData As Integer
            Public ReadOnly Property CustomData() As String
                Get
                    Return GartaNiaDB.GetString(_CustomData)
                End Get
            End Property

            Private _Account As Integer
            Public ReadOnly Property Account() As String
                Get
                    Return GartaNiaDB.GetString(_Account)
                End Get
            End Property

            Private _SynchronizeSource As Integer
            Public ReadOnly Property SynchronizeSource() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_SynchronizeSource)
                End Get
            End Property

            Private _SynchronizeIdentifier As Integer
            Public ReadOnly Property SynchronizeIdentifier() As String
                Get
                    Return GartaNiaDB.GetString(_SynchronizeIdentifier)
                End Get
            End Property

            Private _Position As Integer
            Public ReadOnly Property Position() As String
                Get
                    Return GartaNiaDB.GetString(_Position)
                End Get
            End Property

            Private _Disabled As Integer
            Public ReadOnly Property Disabled() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_Disabled)
                End Get
            End Property

            ''' <summary>
            ''' CVR is copied only onto Company objects and Cpr only onto Person objects.
            ''' </summary>
            Private _CVR As Integer
            Public ReadOnly Property CVR() As String
                Get
                    Return GartaNiaDB.GetString(_CVR)
                End Get
            End Property

            Private _Cpr As Integer
            Public ReadOnly Property Cpr() As String
                Get
                    Return GartaNiaDB.GetString(_Cpr)
                End Get
            End Property
        End Class

#End Region

#Region "IsSharedByAnyUser"
        ''' <summary>
        ''' Asks LetterMailingList_IsSharedByAnyUser about the list and returns True for any nonzero
        ''' RETURN value and False for zero. As in InUse, the value is read from the parameter after
        ''' the connection has closed.
        ''' </summary>
        Public Overrides Function IsSharedByAnyUser(id As Integer) As Boolean
            Dim connection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlClient.SqlCommand("LetterMailingList_IsSharedByAnyUser", connection)
            Try
                cmd.Parameters.Add("@LetterMailingListId", SqlDbType.Int).Value = id
                cmd.Parameters.Add("@ReturnResult", SqlDbType.Int).Direction = ParameterDirection.ReturnValue

                cmd.CommandType = CommandType.StoredProcedure
                connection.Open()
                cmd.ExecuteNonQuery()
            Finally
                connection.Close()
            End Try
            Return CBool(cmd.Parameters("@ReturnResult").Value)
        End Function
#End Region

#Region "CopyContacts"
        ''' <summary>
        ''' Passes the source and target list ids to LetterMailingListEntry_CopyContactsFor. Which
        ''' entries are copied, and how entries already in the target are treated, is decided by the
        ''' procedure; nothing is read back.
        ''' </summary>
        Public Overrides Sub CopyContacts(sourceId As Integer, targetId As Integer)

            Dim connection As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlClient.SqlCommand("LetterMailingListEntry_CopyContactsFor", connection)
            Try
                ' Source and target are separate named parameters, so swapping the two arguments
                ' copies in the opposite direction.
                cmd.Parameters.Add("@SourceLetterMailingListId", SqlDbType.Int).Value = sourceId
                cmd.Parameters.Add("@TargetLetterMailingListId", SqlDbType.Int).Value = targetId
                cmd.CommandType = CommandType.StoredProcedure
                connection.Open()
                cmd.ExecuteNonQuery()
            Finally
                connection.Close()
            End Try
        End Sub

#End Region

    End Class
End Namespace
