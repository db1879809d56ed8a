' Persists letter mailing list entries through SQL Server stored procedures and rebuilds them into
' model objects with their contact, sender display name and, for list loads, a resolved postal
' address. Save and Delete each open a connection for a single call. Each load path pairs a reader
' wrapper, a _DR function returning a reader that owns its connection, and a FillProperties
' overload that copies columns and loads related objects through the provider. Loading a list also
' completes the contact's primary person or primary company and then runs FillAddress, which picks
' an address by the entry's AddressPriority. Loading by id does neither, so it leaves Address and
' AddressType unset.
#Region "Usings"

Imports System.Data
Imports GartaNia.Fundamentals.Expressions
Imports GartaNia.Fundamentals.Model.AddressBook
Imports GartaNia.Fundamentals.Model.LetterMailing
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Users
Imports Microsoft.Data.SqlClient

#End Region

Namespace Model.Providers.Database.LetterMailing
  Public Class LetterMailingListEntry
    Inherits Providers.LetterMailing.LetterMailingListEntry

#Region "Constructor"

    Public Sub New(ByVal provider As Provider)
      MyBase.New(provider)
    End Sub

#End Region

    ''' <summary>
    ''' Casts the base Provider to the database provider so that its ConnectionString and its
    ''' Contact loader can be used.
    ''' </summary>
    Private ReadOnly Property DatabaseProvider As Provider
      Get
        Return CType(Provider, Provider)
      End Get
    End Property

#Region "[Save]"

    Public Overrides Function Save( _
                                ByVal letterMailingListEntry As Fundamentals.Model.LetterMailing.LetterMailingListEntry) _
                               As Integer
      Dim conn As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
      Dim comm As SqlCommand = New SqlCommand("LetterMailingListEntry_Save", conn)

      Try
        With comm.Parameters
          .Add("@LetterMailingListEntryId", SqlDbType.Int).Value = letterMailingListEntry.LetterMailingListEntryId
          .Add("@LetterMailingListId", SqlDbType.Int).Value = letterMailingListEntry.LetterMailingListId
          .Add("@ContactReplacement", SqlDbType.NVarChar, 200).Value = letterMailingListEntry.ContactReplacement
          .Add("@ContactId", SqlDbType.Int).Value = letterMailingListEntry.ContactId
          .Add("@AddressPriority", SqlDbType.Int).Value = CInt(letterMailingListEntry.AddressPriority)
          .Add("@Sender", SqlDbType.Int).Value = letterMailingListEntry.Sender
          .Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
        End With
        comm.CommandType = CommandType.StoredProcedure

        conn.Open()
        comm.ExecuteNonQuery()
        Return CType(comm.Parameters("@ReturnId").Value, Integer)
      Finally
        conn.Close()
      End Try
    End Function

#End Region

#Region "Delete"

    ''' <summary>
    ''' Removes one entry by id with LetterMailingListEntry_Delete. The affected-row count is
    ''' discarded, so a missing id raises no error here.
    ''' </summary>
    Public Overrides Sub Delete(ByVal letterMailingListEntryId As Integer)
      Dim conn As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
      Dim comm As SqlCommand = New SqlCommand("LetterMailingListEntry_Delete", conn)

      Try
        comm.Parameters.Add("@LetterMailingListEntryId", SqlDbType.Int).Value = letterMailingListEntryId
        comm.CommandType = CommandType.StoredProcedure

        conn.Open()
        comm.ExecuteNonQuery()
      Finally
        conn.Close()
      End Try
    End Sub

#End Region

#Region "LoadByLetterMailingListId"

    ''' <summary>
    ''' Returns the entries of one mailing list, each with contact, sender name and address filled.
    ''' Rows whose Contact is Nothing after FillProperties are left out, so the list can be shorter
    ''' than the procedure's result and is empty rather than Nothing when none qualify.
    ''' </summary>
    Public Overrides Function LoadByLetterMailingListId(ByVal letterMailingListId As Integer) _
                            As GartaNiaObjectList(Of Fundamentals.Model.LetterMailing.LetterMailingListEntry)
      Dim entriesList As New GartaNiaObjectList(Of Fundamentals.Model.LetterMailing.LetterMailingListEntry)
      Dim dr As LetterMailingListEntryLoadByLetterMailingListId = Nothing
      Try
        dr = New LetterMailingListEntryLoadByLetterMailingListId(LetterMailingListEntryLoadByLetterMailingListId_DR(letterMailingListId))
        Do While dr.Read()
          Dim listEntry As Fundamentals.Model.LetterMailing.LetterMailingListEntry _
            = New Fundamentals.Model.LetterMailing.LetterMailingListEntry(Provider)
          FillProperties(listEntry, dr)
          If listEntry.Contact IsNot Nothing Then
            entriesList.Add(listEntry)
          End If
        Loop
      Finally
        If dr IsNot Nothing Then
          dr.Close()
        End If
      End Try
      Return entriesList
    End Function

    ''' <summary>
    ''' Fills an entry from the current row and makes further database calls for each row: the
    ''' contact, its primary person or company, and the sender's user information. It ends with
    ''' FillAddress, which depends on the related objects loaded here.
    ''' </summary>
    Private Sub FillProperties(ByVal objectData As Fundamentals.Model.LetterMailing.LetterMailingListEntry, _
                               ByVal dr As LetterMailingListEntryLoadByLetterMailingListId)
      With objectData
        .LetterMailingListEntryId = dr.LetterMailingListEntryId
        .LetterMailingListId = dr.LetterMailingListId
        .ContactId = dr.ContactId
        ' The contact can come back as Nothing, and in that case the relation loading and the
        ' PrimaryEmail assignment below are skipped.
        .Contact = DatabaseProvider.Contact.LoadById(.ContactId, False, False, False)
        If .Contact IsNot Nothing Then
          ' A TableId of tblAdrContacts marks the contact as a company, and anything else is
          ' treated as a person. Each DirectCast below relies on this and throws
          ' InvalidCastException if the runtime type does not match.
          If .Contact.TableId = TableId.tblAdrContacts Then
            ' Reloads the company's primary person so that FillAddress can consult that person's
            ' address.
            DirectCast(.Contact, GartaNia.Fundamentals.Model.AddressBook.Company).PrimaryPerson.Reload()
          Else
            ' The parent company is loaded only when it is not loaded yet. If the person has none,
            ' a newly created company object is assigned, so this branch never leaves
            ' PrimaryCompany as Nothing.
            If Not DirectCast(.Contact, GartaNia.Fundamentals.Model.AddressBook.Person).PrimaryCompanyIsLoaded Then
              Dim parentCompany As GartaNia.Fundamentals.Model.AddressBook.Contact = DatabaseProvider.Contact.LoadPrimaryCompanyByPersonId(.Contact.ContactId, False)
              If parentCompany IsNot Nothing Then
                DirectCast(.Contact, GartaNia.Fundamentals.Model.AddressBook.Person).PrimaryCompany = CType(parentCompany, GartaNia.Fundamentals.Model.AddressBook.Company)
              Else
                DirectCast(.Contact, GartaNia.Fundamentals.Model.AddressBook.Person).PrimaryCompany = Company.Create(DatabaseProvider)
              End If
            End If
          End If
          .PrimaryEmail = .Contact.PrimaryEmailAddress
        End If
        .ContactReplacement = dr.ContactReplacement
        ' Any stored integer converts to the enum; a value that matches none of the Cases in
        ' FillAddress leaves the address unresolved.
        .AddressPriority = CType(dr.AddressPriority, AddressPriority)
        .Sender = dr.Sender
        Dim senderInformation As GartaNia.Fundamentals.Model.Users.UserInformation = Nothing
        ' Only positive sender ids are looked up. Zero, a negative id, or a lookup that returns
        ' Nothing all give an empty display name rather than Nothing.
        If (dr.Sender > 0) Then
          senderInformation = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Me.Provider, dr.Sender)
        End If
        If senderInformation IsNot Nothing Then
          .Sender_DisplayName = senderInformation.DisplayName
        Else
          .Sender_DisplayName = String.Empty
        End If
      End With
      FillAddress(objectData)
    End Sub

    ''' <summary>
    ''' Typed view over the LetterMailingListEntry_LoadByLetterMailingListId result set; the private
    ''' integers hold column ordinals, and the getters read the current row through them.
    ''' </summary>
    Private Class LetterMailingListEntryLoadByLetterMailingListId
      Inherits Provider.StoredProcedureWrapperBase

      Public Sub New(ByVal dataReader As SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      Private _LetterMailingListEntryId As Integer
      Private _LetterMailingListId As Integer
      Private _ContactId As Integer
      Private _ContactReplacement As Integer
      Private _AddressPriority As Integer
      Private _Sender As Integer

      ''' <summary>
      ''' SqlDataReader.GetOrdinal throws IndexOutOfRangeException if a named column is missing from
      ''' the result set, so these names must match the procedure's output.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        _LetterMailingListEntryId = SQLDataReader.GetOrdinal("LetterMailingListEntryId")
        _LetterMailingListId = SQLDataReader.GetOrdinal("LetterMailingListId")
        _ContactId = SQLDataReader.GetOrdinal("ContactId")
        _ContactReplacement = SQLDataReader.GetOrdinal("ContactReplacement")
        _AddressPriority = SQLDataReader.GetOrdinal("AddressPriority")
        _Sender = SQLDataReader.GetOrdinal("Sender")
      End Sub

      Public ReadOnly Property LetterMailingListEntryId() As Integer
        Get
          Return GetInteger(_LetterMailingListEntryId)
        End Get
      End Property

      Public ReadOnly Property LetterMailingListId() As Integer
        Get
          Return GetInteger(_LetterMailingListId)
        End Get
      End Property

      Public ReadOnly Property ContactId() As Integer
        Get
          Return GetInteger(_ContactId)
        End Get
      End Property

      Public ReadOnly Property ContactReplacement() As String
        Get
          Return GetString(_ContactReplacement)
        End Get
      End Property

      Public ReadOnly Property AddressPriority() As Integer
        Get
          Return GetInteger(_AddressPriority)
        End Get
      End Property

      Public ReadOnly Property Sender() As Integer
        Get
          Return GetInteger(_Sender)
        End Get
      End Property

    End Class

    ''' <summary>
    ''' Returns a reader that closes the connection when the reader itself is closed. If execution
    ''' fails, the Catch closes the connection before rethrowing, because no reader exists to do it.
    ''' </summary>
    Private Function LetterMailingListEntryLoadByLetterMailingListId_DR(ByVal letterMailingListId As Integer) As SqlDataReader
      Dim conn As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
      Dim comm As SqlCommand = New SqlCommand("LetterMailingListEntry_LoadByLetterMailingListId", conn)

      comm.Parameters.Add("@LetterMailingListId", SqlDbType.Int).Value = letterMailingListId
      comm.CommandType = CommandType.StoredProcedure

      conn.Open()
      Try
        Return comm.ExecuteReader(CommandBehavior.CloseConnection)
      Catch
        conn.Close()
        Throw
      End Try
    End Function

#End Region

#Region "LoadById"
    ''' <summary>
    ''' Returns Nothing when no row matches the id. The entry gets its contact and sender name but
    ''' no primary person or company completion and no FillAddress, so Address and AddressType keep
    ''' their defaults. An entry without a loadable contact is still returned.
    ''' </summary>
    Public Overrides Function LoadById(ByVal id As Integer) As Fundamentals.Model.LetterMailing.LetterMailingListEntry
      Dim letterMailingListEntry As Fundamentals.Model.LetterMailing.LetterMailingListEntry = Nothing
      Dim dr As LetterMailingListEntryLoadById = Nothing
      Try
        dr = New LetterMailingListEntryLoadById(LetterMailingListEntryLoadById_DR(id))
        If dr.Read Then
          letterMailingListEntry = New Fundamentals.Model.LetterMailing.LetterMailingListEntry(Provider)
          FillProperties(letterMailingListEntry, dr)
        End If
      Finally
        If dr IsNot Nothing Then
          dr.Close()
        End If
      End Try
      Return letterMailingListEntry
    End Function

    ''' <summary>
    ''' Copies the same columns and looks up the sender the same way as the list overload, but it
    ''' does not touch the contact's relations or PrimaryEmail.
    ''' </summary>
    Private Sub FillProperties(ByVal objectData As Fundamentals.Model.LetterMailing.LetterMailingListEntry, _
                               ByVal dr As LetterMailingListEntryLoadById)
      With objectData
        .LetterMailingListEntryId = dr.LetterMailingListEntryId
        .LetterMailingListId = dr.LetterMailingListId
        .ContactId = dr.ContactId
        .Contact = DatabaseProvider.Contact.LoadById(.ContactId, False, False, False)
        .ContactReplacement = dr.ContactReplacement
        .AddressPriority = CType(dr.AddressPriority, AddressPriority)
        .Sender = dr.Sender
        Dim senderInformation As GartaNia.Fundamentals.Model.Users.UserInformation = Nothing
        If (dr.Sender > 0) Then
          senderInformation = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Me.Provider, dr.Sender)
        End If
        If senderInformation IsNot Nothing Then
          .Sender_DisplayName = senderInformation.DisplayName
        Else
          .Sender_DisplayName = String.Empty
        End If
      End With
    End Sub

    ''' <summary>
    ''' Typed view over the LetterMailingListEntry_LoadById result set, with the same columns as the
    ''' list wrapper.
    ''' </summary>
    Private Class LetterMailingListEntryLoadById
      Inherits Provider.StoredProcedureWrapperBase

      Public Sub New(ByVal dataReader As SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      Private _LetterMailingListEntryId As Integer
      Private _LetterMailingListId As Integer
      Private _ContactId As Integer
      Private _ContactReplacement As Integer
      Private _AddressPriority As Integer
      Private _Sender As Integer

      Protected Overrides Sub GetOrdinal()
        _LetterMailingListEntryId = SQLDataReader.GetOrdinal("LetterMailingListEntryId")
        _LetterMailingListId = SQLDataReader.GetOrdinal("LetterMailingListId")
        _ContactId = SQLDataReader.GetOrdinal("ContactId")
        _ContactReplacement = SQLDataReader.GetOrdinal("ContactReplacement")
        _AddressPriority = SQLDataReader.GetOrdinal("AddressPriority")
        _Sender = SQLDataReader.GetOrdinal("Sender")
      End Sub

      Public ReadOnly Property LetterMailingListEntryId() As Integer
        Get
          Return GetInteger(_LetterMailingListEntryId)
        End Get
      End Property

      Public ReadOnly Property LetterMailingListId() As Integer
        Get
          Return GetInteger(_LetterMailingListId)
        End Get
      End Property

      Public ReadOnly Property ContactId() As Integer
        Get
          Return GetInteger(_ContactId)
        End Get
      End Property

      Public ReadOnly Property ContactReplacement() As String
        Get
          Return GetString(_ContactReplacement)
        End Get
      End Property

      Public ReadOnly Property AddressPriority() As Integer
        Get
          Return GetInteger(_AddressPriority)
        End Get
      End Property

      Public ReadOnly Property Sender() As Integer
        Get
          Return GetInteger(_Sender)
        End Get
      End Property

    End Class

    Private Function LetterMailingListEntryLoadById_DR(ByVal Id As Integer) As SqlDataReader
      Dim conn As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
      Dim comm As SqlCommand = New SqlCommand("LetterMailingListEntry_LoadById", conn)

      comm.Parameters.Add("@Id", SqlDbType.Int).Value = Id
      comm.CommandType = CommandType.StoredProcedure

      conn.Open()
      Try
        Return comm.ExecuteReader(CommandBehavior.CloseConnection)
      Catch
        conn.Close()
        Throw
      End Try
    End Function
#End Region

    ''' <summary>
    ''' Chooses the entry's postal address from its contact according to AddressPriority and records
    ''' its origin in AddressType. An entry without a contact is left untouched. Otherwise both
    ''' fields are reset first, so if no candidate has a primary address, or the priority matches no
    ''' Case, the entry ends with AddressType Unknown and Address Nothing.
    ''' </summary>
    Private Sub FillAddress(ByRef letterMailingListEntry As Fundamentals.Model.LetterMailing.LetterMailingListEntry)
      If letterMailingListEntry Is Nothing Then Exit Sub
      If letterMailingListEntry.Contact Is Nothing Then Exit Sub

      letterMailingListEntry.AddressType = Global.GartaNia.Fundamentals.Enums.AddressType.Unknown
      letterMailingListEntry.Address = Nothing
      Select Case letterMailingListEntry.AddressPriority
        ' CompanyContact prefers the company. A company uses its own address and falls back to its
        ' primary person's, while a person uses the parent company's address and falls back to
        ' their own. For example, a person whose company lacks a primary address but who has one
        ' gets PersonAddress.
        Case AddressPriority.CompanyContact
          If letterMailingListEntry.Contact.TableId = TableId.tblAdrContacts Then ' Company contact
            If letterMailingListEntry.Contact.HasPrimaryAddress Then
              letterMailingListEntry.AddressType = Global.GartaNia.Fundamentals.Enums.AddressType.CompanyAddress
              letterMailingListEntry.Address = letterMailingListEntry.Contact.PrimaryAddress
            Else
              If DirectCast(letterMailingListEntry.Contact, GartaNia.Fundamentals.Model.AddressBook.Company).HasPrimaryPerson Then
                If DirectCast(letterMailingListEntry.Contact, GartaNia.Fundamentals.Model.AddressBook.Company).PrimaryPerson.HasPrimaryAddress Then
                  letterMailingListEntry.AddressType = Global.GartaNia.Fundamentals.Enums.AddressType.PrimaryPersonAddress
                  letterMailingListEntry.Address = DirectCast(letterMailingListEntry.Contact, GartaNia.Fundamentals.Model.AddressBook.Company).PrimaryPerson.PrimaryAddress
                End If
              End If
            End If
          Else
            ' AndAlso short-circuits, so PrimaryCompany is only read when HasPrimaryCompany is
            ' True.
            If DirectCast(letterMailingListEntry.Contact, GartaNia.Fundamentals.Model.AddressBook.Person).HasPrimaryCompany AndAlso _
               DirectCast(letterMailingListEntry.Contact, GartaNia.Fundamentals.Model.AddressBook.Person).PrimaryCompany.HasPrimaryAddress Then
              letterMailingListEntry.AddressType = Global.GartaNia.Fundamentals.Enums.AddressType.ParentCompanyAddress
              letterMailingListEntry.Address = DirectCast(letterMailingListEntry.Contact, GartaNia.Fundamentals.Model.AddressBook.Person).PrimaryCompany.PrimaryAddress
            ElseIf letterMailingListEntry.Contact.HasPrimaryAddress Then
              letterMailingListEntry.AddressType = Global.GartaNia.Fundamentals.Enums.AddressType.PersonAddress
              letterMailingListEntry.Address = letterMailingListEntry.Contact.PrimaryAddress
            End If
          End If
        ' Company keeps to company addresses wherever a company exists. A company gives its own
        ' address or none, and a person with a primary company gets that company's address or
        ' none, with no fallback to their own. Only a person without a primary company gets
        ' PersonAddress.
        Case AddressPriority.Company
          If letterMailingListEntry.Contact.TableId = TableId.tblAdrContacts Then ' Company contact
            If letterMailingListEntry.Contact.HasPrimaryAddress Then
              letterMailingListEntry.AddressType = Global.GartaNia.Fundamentals.Enums.AddressType.CompanyAddress
              letterMailingListEntry.Address = letterMailingListEntry.Contact.PrimaryAddress
            End If
          Else
            If DirectCast(letterMailingListEntry.Contact, GartaNia.Fundamentals.Model.AddressBook.Person).HasPrimaryCompany Then
              If DirectCast(letterMailingListEntry.Contact, GartaNia.Fundamentals.Model.AddressBook.Person).PrimaryCompany.HasPrimaryAddress Then
                letterMailingListEntry.AddressType = Global.GartaNia.Fundamentals.Enums.AddressType.ParentCompanyAddress
                letterMailingListEntry.Address = DirectCast(letterMailingListEntry.Contact, GartaNia.Fundamentals.Model.AddressBook.Person).PrimaryCompany.PrimaryAddress
              End If
            Else
              If letterMailingListEntry.Contact.HasPrimaryAddress Then
                letterMailingListEntry.AddressType = Global.GartaNia.Fundamentals.Enums.AddressType.PersonAddress
                letterMailingListEntry.Address = letterMailingListEntry.Contact.PrimaryAddress
              End If
            End If
          End If
        ' ContactCompany prefers the person. A company with a primary person takes that person's
        ' address or none, with no fallback to its own, and only a company without a primary
        ' person yields CompanyAddress. A person takes their own address and falls back to the
        ' parent company's.
        Case AddressPriority.ContactCompany
          If letterMailingListEntry.Contact.TableId = TableId.tblAdrContacts Then ' Company contact
            If DirectCast(letterMailingListEntry.Contact, GartaNia.Fundamentals.Model.AddressBook.Company).HasPrimaryPerson Then
              If DirectCast(letterMailingListEntry.Contact, GartaNia.Fundamentals.Model.AddressBook.Company).PrimaryPerson.HasPrimaryAddress Then
                letterMailingListEntry.AddressType = Global.GartaNia.Fundamentals.Enums.AddressType.PrimaryPersonAddress
                letterMailingListEntry.Address = DirectCast(letterMailingListEntry.Contact, GartaNia.Fundamentals.Model.AddressBook.Company).PrimaryPerson.PrimaryAddress
              End If
            Else
              If letterMailingListEntry.Contact.HasPrimaryAddress Then
                letterMailingListEntry.AddressType = Global.GartaNia.Fundamentals.Enums.AddressType.CompanyAddress
                letterMailingListEntry.Address = letterMailingListEntry.Contact.PrimaryAddress
              End If
            End If
          Else
            If letterMailingListEntry.Contact.HasPrimaryAddress Then
              letterMailingListEntry.AddressType = Global.GartaNia.Fundamentals.Enums.AddressType.PersonAddress
              letterMailingListEntry.Address = letterMailingListEntry.Contact.PrimaryAddress
            Else
              If DirectCast(letterMailingListEntry.Contact, GartaNia.Fundamentals.Model.AddressBook.Person).HasPrimaryCompany Then
                If DirectCast(letterMailingListEntry.Contact, GartaNia.Fundamentals.Model.AddressBook.Person).PrimaryCompany.HasPrimaryAddress Then
                  letterMailingListEntry.AddressType = Global.GartaNia.Fundamentals.Enums.AddressType.ParentCompanyAddress
                  letterMailingListEntry.Address = DirectCast(letterMailingListEntry.Contact, GartaNia.Fundamentals.Model.AddressBook.Person).PrimaryCompany.PrimaryAddress
                End If
              End If
            End If
          End If
      End Select
    End Sub

  End Class
End Namespace
