' Saves, deletes and loads agenda meeting members through SQL Server stored procedures, as the
' database implementation of the base agenda member provider. Save and Delete each open their own
' connection, run one procedure and close it. LoadByMeetingId gets a reader from a private
' factory, wraps it in a typed row class and copies each row into a model object through
' FillProperties. SaveList brings a meeting's stored members in line with an in-memory list: it
' calls LoadByMeetingId, deletes stored rows missing from the list, then saves new or edited
' entries. Every call reaches the server through the connection string and user id of the cast
' DatabaseProvider.
Imports Microsoft.Data.SqlClient
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Agenda

Namespace Model.Providers.Database.Agenda

    Public Class AgendaMeetingMember
        Inherits Providers.Agenda.AgendaMeetingMember

#Region "constructors"

        ''' <summary>
        ''' Hands the provider to the base class, which exposes it as Provider; DatabaseProvider
        ''' later casts it back.
        ''' </summary>
        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

#End Region

        ''' <summary>
        ''' Provider - Database
        ''' </summary>
        ''' <returns>Database Provider</returns>
        Private ReadOnly Property DatabaseProvider() As Provider
            Get
                ' Narrows the inherited Provider to this namespace's Provider type so
                ' ConnectionString and UserId can be read; if the base holds a provider of another
                ' type, CType throws InvalidCastException on first use.
                Return CType(Me.Provider, Provider)
            End Get
        End Property

        ''' <summary>
        ''' Save agenda members in database
        ''' </summary>
        ''' <param name="member">agenda member data</param>
        ''' <returns>id of the saved member</returns>
        Public Overrides Function Save(member As Model.Agenda.AgendaMeetingMember) As Integer

            Dim data As Integer

            Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cm As New SqlCommand("AgendaMeetingMember_Save", cn)

            Try
                With cm.Parameters
                    ' The Id is passed through as it is, and SaveList sends both members with Id 0
                    ' and edited existing ones here, so this one parameter carries new and
                    ' existing ids alike.
                    .Add("@Id", SqlDbType.Int).Value = member.Id
                    .Add("@RecordId", SqlDbType.Int).Value = member.RecordId
                    .Add("@TableId", SqlDbType.Int).Value = member.TableId
                    .Add("@FunctionId", SqlDbType.Int).Value = member.FunctionId
                    .Add("@Status", SqlDbType.Int).Value = member.Status
                    .Add("@MeetingId", SqlDbType.Int).Value = member.MeetingId
                    ' The acting user comes from the provider, not from the member object.
                    .Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
                    ' Declared as ReturnValue so it receives the procedure's integer RETURN value
                    ' once execution finishes; that value is read back below as the member id.
                    .Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
                End With

                cm.CommandType = CommandType.StoredProcedure
                cn.Open()
                cm.ExecuteNonQuery()

                ' Read only after ExecuteNonQuery completes; if CInt fails on the boxed value, the
                ' failure is caught and wrapped like any other.
                data = CInt(cm.Parameters.Item("@ReturnId").Value)
            Catch ex As Exception
                ' Wraps with the same message and keeps the original exception, for example a
                ' SqlException, as InnerException, so callers must look there for the server
                ' details.
                Throw New Exception(ex.Message, ex)
            Finally
                ' Runs on success and on failure, so the connection is closed whether the
                ' procedure or the return-value read failed.
                If cn IsNot Nothing Then
                    cn.Close()
                End If
            End Try

            Return data
        End Function

        ''' <summary>
        ''' load an agenda meeting members
        ''' </summary>
        ''' <param name="meetingId">meeting id</param>
        ''' <returns>list of members in meeting</returns>
        Public Overrides Function LoadByMeetingId(meetingId As Integer) As GartaNiaObjectList(Of Model.Agenda.AgendaMeetingMember)
            Dim data As GartaNiaObjectList(Of Model.Agenda.AgendaMeetingMember)

            data = New GartaNiaObjectList(Of Model.Agenda.AgendaMeetingMember)

            ' Starts as Nothing so the Finally block can tell whether a reader was ever created;
            ' if the factory call throws, there is nothing to close.
            Dim dr As AgendaMeetingMemberLoadByMeetingId = Nothing
            Try
                ' The factory opens its own connection with CommandBehavior.CloseConnection, so
                ' closing the reader releases that connection; dr.Close in Finally is where this
                ' method does so.
                dr = New AgendaMeetingMemberLoadByMeetingId(Me.AgendaMeetingLoadByMeetingId_DR(meetingId))
                While dr.Read()
                    ' Each row gets a fresh model object bound to the database provider; with no
                    ' rows the method returns an empty list, not Nothing.
                    Dim d As New Model.Agenda.AgendaMeetingMember(DatabaseProvider)
                    FillProperties(d, dr)
                    data.Add(d)
                End While
            Finally
                If dr IsNot Nothing Then
                    dr.Close()
                End If
            End Try

            Return data
        End Function

        ''' <summary>
        ''' fill properties
        ''' </summary>
        ''' <param name="ObjectData">object to fill data</param>
        ''' <param name="dr">given data</param>
        Private Sub FillProperties(ObjectData As Model.Agenda.AgendaMeetingMember, dr As AgendaMeetingMemberLoadByMeetingId)
            With ObjectData
                .Id = dr.Id
                .RecordId = dr.RecordId
                ' Raw integers are cast to enums without a range check, so an unknown TableId
                ' still converts and simply matches neither branch below.
                .TableId = CType(dr.TableId, Enums.TableId)
                .FunctionId = dr.FunctionId
                .Status = CType(dr.Status, Model.Agenda.AgendaMeetingMemberStatus)
                .MeetingId = dr.MeetingId

                ' MemberName depends on which table RecordId points into: users take UserName,
                ' contacts take ContactName, and any other TableId leaves MemberName unassigned
                ' here.
                If .TableId = Enums.TableId.Users Then
                    .MemberName = dr.UserName
                End If

                If .TableId = Enums.TableId.Contacts Then
                    .MemberName = dr.ContactName
                    ' Contact rows trigger one extra LoadById each, run while the members reader
                    ' is still open, so a meeting with many contact members costs one additional
                    ' lookup per contact.
                    Dim contact As Model.AddressBook.Contact = Model.AddressBook.Contact.LoadById(DatabaseProvider, .RecordId, False, False)
                    .ContactIconId = contact.IconId(True)
                End If
            End With
        End Sub

        ''' <summary>
        ''' Load members by meeting id
        ''' </summary>
        ''' <returns>Data Reader</returns>
        Private Function AgendaMeetingLoadByMeetingId_DR(meetingId As Integer) As SqlDataReader
            Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cm As New SqlCommand("AgendaMeetingMember_LoadByMeetingId", cn)
            ' A single integer parameter; the procedure decides which rows belong to the meeting.
            cm.Parameters.Add("@meetingId", SqlDbType.Int).Value = meetingId
            cm.CommandType = CommandType.StoredProcedure

            cn.Open()

            ' The caller owns the returned open reader and must close it; CloseConnection ties the
            ' connection's lifetime to that reader.
            Return cm.ExecuteReader(CommandBehavior.CloseConnection)
        End Function


        ''' <summary>
        ''' Delete a Member
        ''' </summary>
        ''' <param name="memberId">Member Id</param>
        Public Overrides Sub Delete(memberId As Integer)

            Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cm As New SqlCommand("AgendaMeetingMember_Delete", cn)

            Try
                With cm.Parameters
                    .Add("@MemberId", SqlDbType.Int).Value = memberId
                    ' Sends the acting user with the member id, the same way Save does.
                    .Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
                End With

                cm.CommandType = CommandType.StoredProcedure
                cn.Open()
                cm.ExecuteNonQuery()

            Catch ex As Exception
                ' Same wrapping as in Save: plain Exception, original kept as InnerException.
                Throw New Exception(ex.Message, ex)
            Finally
                If cn IsNot Nothing Then
                    cn.Close()
                End If
            End Try

        End Sub

        ''' <summary>
        ''' Saves members list
        ''' </summary>
        Public Overrides Sub SaveList(meetingId As Integer, membersList As GartaNiaObjectList(Of Model.Agenda.AgendaMeetingMember))

            Dim dbMembers As GartaNiaObjectList(Of Model.Agenda.AgendaMeetingMember)

            ' A Nothing list means there is nothing to reconcile, so stored members are left
            ' alone; an empty list, by contrast, deletes every stored member of the meeting.
            If membersList Is Nothing Then
                Return
            End If

            ' meetingId only chooses which stored rows are compared; each saved member sends its
            ' own MeetingId through Save.
            dbMembers = LoadByMeetingId(meetingId)

            For Each member In dbMembers
                ' Members are matched by Id alone. Example: stored ids 5 and 7, list holds 5 and a
                ' new member with Id 0; 7 has no match and is deleted, while 5 is kept.
                Dim tmpMember = membersList.Where(Function(x) x.Id = member.Id).FirstOrDefault

                If tmpMember Is Nothing Then
                    ' Deletion goes through the model's shared Delete with the database provider
                    ' rather than through this instance's Delete.
                    Model.Agenda.AgendaMeetingMember.Delete(DatabaseProvider, member.Id)
                End If
            Next

            For Each member In membersList
                ' Continuing the example: the Id 0 member is saved, while 5 is saved only if
                ' IsEdited is set; the ids returned by Save are not written back to the members.
                If member.Id = 0 OrElse member.IsEdited Then
                    Save(member)
                End If
            Next
        End Sub

#Region "Subclasses"
        ''' <summary>
        ''' Load a list of objects
        ''' </summary>
        Private Class AgendaMeetingMemberLoadByMeetingId
            Inherits Provider.StoredProcedureWrapperBase

            Public Sub New(dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' Looks up each column's position by name and stores it in the matching field, so the
            ''' getters below read the current row by position; both name columns are looked up
            ''' whatever table a row refers to.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _Id = GartaNiaDB.SQLDataReader.GetOrdinal("Id")
                _RecordId = GartaNiaDB.SQLDataReader.GetOrdinal("RecordId")
                _TableId = GartaNiaDB.SQLDataReader.GetOrdinal("TableId")
                _FunctionId = GartaNiaDB.SQLDataReader.GetOrdinal("FunctionId")
                _Status = GartaNiaDB.SQLDataReader.GetOrdinal("Status")
                _MeetingId = GartaNiaDB.SQLDataReader.GetOrdinal("MeetingId")
                _UserName = GartaNiaDB.SQLDataReader.GetOrdinal("UserName")
                _ContactName = GartaNiaDB.SQLDataReader.GetOrdinal("ContactName")
            End Sub

            ''' <summary>
            ''' Each private field holds a column ordinal, not a value; its paired property reads
            ''' that column from the current row on every access.
            ''' </summary>
            Private _Id As Integer
            Public ReadOnly Property Id() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Id)
                End Get
            End Property

            Private _RecordId As Integer
            Public ReadOnly Property RecordId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_RecordId)
                End Get
            End Property

            Private _TableId As Integer
            Public ReadOnly Property TableId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_TableId)
                End Get
            End Property

            Private _FunctionId As Integer
            Public ReadOnly Property FunctionId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_FunctionId)
                End Get
            End Property

            Private _Status As Integer
            Public ReadOnly Property Status() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Status)
                End Get
            End Property

            Private _MeetingId As Integer
            Public ReadOnly Property MeetingId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_MeetingId)
                End Get
            End Property

            ''' <summary>
            ''' Although the property returns a string, the field stores the column ordinal;
            ''' FillProperties reads only the name column that matches the row's TableId.
            ''' </summary>
            Private _UserName As Integer
            Public ReadOnly Property UserName() As String
                Get
                    Return GartaNiaDB.GetString(_UserName)
                End Get
            End Property

            Private _ContactName As Integer
            Public ReadOnly Property ContactName() As String
                Get
                    Return GartaNiaDB.GetString(_ContactName)
                End Get
            End Property

        End Class

#End Region

    End Class
End Namespace
