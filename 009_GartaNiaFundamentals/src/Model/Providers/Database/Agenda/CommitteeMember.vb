' Loads, saves, deletes and reorders agenda committee members through SQL Server stored
' procedures, as the database-backed subclass of the agenda committee-member provider. Loading
' streams rows through the private CommiteeMemberLoadByCommitteeId wrapper and copies each one
' into a model object with FillProperties. It then resolves a display name for the member's
' function and sorts the list in memory with MembersComparer. Every write method opens its own
' connection from the provider's connection string and closes it before returning, so no
' connection or transaction is shared between calls.
#Region " Imports "

Imports System
Imports Microsoft.Data.SqlClient
Imports System.Data
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Agenda

#End Region

Namespace Model.Providers.Database.Agenda

''' <summary>
''' Database implementation of the committee-member provider; each public method maps to one stored
''' procedure, except LoadByCommiteeId, which also loads all agenda functions to name member
''' functions.
''' </summary>
Public Class CommitteeMember
    Inherits Model.Providers.Agenda.CommitteeMember

#Region " Constructor "

    Sub New(provider As Model.Provider)
        MyBase.New(provider)
    End Sub

#End Region

#Region " Properties "

    ''' <summary>
    ''' Casts the base provider to the database Provider to reach ConnectionString and UserId; CType
    ''' throws InvalidCastException if the provider passed to the constructor is some other kind.
    ''' </summary>
    Private ReadOnly Property DatabaseProvider() As Provider
        Get
            Return CType(Provider, Provider)
        End Get
    End Property

#End Region

#Region " LoadByCommiteeId "

    ''' <summary>
    ''' Returns the committee's members sorted users first, then by Sorting, then by Id; a committee
    ''' with no rows yields an empty list, not Nothing.
    ''' </summary>
    Public Overrides Function LoadByCommiteeId(committeeId As Integer) As Model.GartaNiaObjectList(Of Model.Agenda.CommitteeMember)
        Dim committeeList As New Model.GartaNiaObjectList(Of Model.Agenda.CommitteeMember)

        ' All functions are loaded once before reading rows, so each row's function name is looked
        ' up in memory instead of with a query per member.
        Dim agendaFunctionList = Model.Agenda.AgendaFunction.LoadAll(Provider)

        ' An empty list replaces Nothing so the Where lookup below never runs on a null list.
        If agendaFunctionList Is Nothing Then
            agendaFunctionList = New Model.GartaNiaObjectList(Of Model.Agenda.AgendaFunction)
        End If

        Dim dr As CommiteeMemberLoadByCommitteeId = Nothing
        Try
            ' The reader is opened with CommandBehavior.CloseConnection, so closing it in the
            ' Finally block also releases its connection.
            dr = New CommiteeMemberLoadByCommitteeId(CommiteeMember_LoadByCommitteeId_dr(committeeId))
            Do While dr.Read()
                Dim committeeMember As New Model.Agenda.CommitteeMember(DatabaseProvider)
                FillProperties(committeeMember, dr)

                ' A member with no function (0) gets the first loaded function; for example, with
                ' functions whose Ids are 7 and 9, FunctionId 0 becomes 7, and the user branch
                ' below then shows function 7's name.
                If committeeMember.FunctionId = 0 AndAlso agendaFunctionList IsNot Nothing AndAlso agendaFunctionList.Count > 0 Then
                    committeeMember.FunctionId = agendaFunctionList(0).Id
                End If

                ' Stakeholders and stakeholder groups show a fixed label instead of a function
                ' name, whatever FunctionId they hold.
                If committeeMember.MemberType = AgendaMemberType.Stakeholder Then
                    committeeMember.FunctionName = Fundamentals.Label.GetLabel("@Agenda_Stakeholder", DatabaseProvider)
                ElseIf committeeMember.MemberType = AgendaMemberType.StakeholderGroup Then
                    committeeMember.FunctionName = Fundamentals.Label.GetLabel("@Agenda_StakeholderGroup", DatabaseProvider)
                Else ' User
                    ' For users, FunctionName stays unset when no loaded function has a matching
                    ' Id.
                    Dim agendaFunction As Model.Agenda.AgendaFunction = agendaFunctionList.Where(Function(o) o.Id = committeeMember.FunctionId).FirstOrDefault()
                    If agendaFunction IsNot Nothing Then
                        committeeMember.FunctionName = agendaFunction.DisplayName
                    End If
                End If
                committeeList.Add(committeeMember)
            Loop
        Finally
            ' Runs even if mapping a row throws, so the reader and its connection are not left
            ' open.
            If dr IsNot Nothing Then
                dr.Close()
            End If
        End Try

        Dim c = New MembersComparer()
        committeeList.Sort(c)
        Return committeeList
    End Function

    ''' <summary>
    ''' Copies one reader row into the model; MemberName comes from GroupName for stakeholder groups
    ''' and from UserName for every other member type.
    ''' </summary>
    Private Sub FillProperties(ObjectData As Model.Agenda.CommitteeMember, dr As CommiteeMemberLoadByCommitteeId)
        With ObjectData
            .Id = dr.Id
            .CommiteeId = dr.CommitteeId
            .MemberType = dr.MemberType
            .UserId = dr.UserId
            .GroupId = dr.GroupId
            .FunctionId = dr.Function
            .AccessOpen = dr.AccessOpen
            .AccessClosed = dr.AccessClosed
            .AccessDoubleClosed = dr.AccessDoubleClosed
            If .MemberType = AgendaMemberType.StakeholderGroup Then
                .MemberName = dr.GroupName
            Else
                .MemberName = dr.UserName
            End If
            .RoleString = dr.RoleString
            ' Whitespace is trimmed first and then leading and trailing commas, but only when a
            ' comma is present; " ,a,b, " becomes ",a,b," and then "a,b", while inner commas are
            ' kept.
            If .RoleString.Contains(",") Then
                .RoleString = .RoleString.Trim().Trim(","c)
            End If
            .Sorting = dr.Sorting
            .EmailNotification = dr.EmailNotification
        End With
    End Sub

    ''' <summary>
    ''' Opens the connection before executing so that the returned reader owns it; on success the
    ''' caller must close the reader, and on failure the connection is closed here and the exception
    ''' is rethrown.
    ''' </summary>
    Private Function CommiteeMember_LoadByCommitteeId_dr(committeeId As Integer) As SqlDataReader
        Dim connection As New SqlConnection(DatabaseProvider.ConnectionString())
        Dim command As New SqlCommand("AgendaCommitteeMember_LoadByCommitteeId", connection)
        command.Parameters.Add("@CommitteeId", SqlDbType.Int).Value = committeeId
        command.CommandType = CommandType.StoredProcedure
        connection.Open()
        Try
            Return command.ExecuteReader(CommandBehavior.CloseConnection)
        Catch
            connection.Close()
            Throw
        End Try
    End Function

#End Region

#Region " Save "

    Public Overrides Function Save(committeeMember As Model.Agenda.CommitteeMember) As Integer
        Dim connection As New SqlConnection(DatabaseProvider.ConnectionString())
        Dim command As New SqlCommand("AgendaCommitteeMember_Save", connection)
        Try
            With command.Parameters
                .Add("@Id", SqlDbType.Int).Value = committeeMember.Id
                .Add("@CommitteeId", SqlDbType.Int).Value = committeeMember.CommiteeId
                .Add("@MemberType", SqlDbType.Int).Value = committeeMember.MemberType
                .Add("@UserId", SqlDbType.Int).Value = committeeMember.UserId
                .Add("@GroupId", SqlDbType.Int).Value = committeeMember.GroupId
                .Add("@Function", SqlDbType.Int).Value = committeeMember.FunctionId
                .Add("@AccessOpen", SqlDbType.Bit).Value = committeeMember.AccessOpen
                .Add("@AccessClosed", SqlDbType.Bit).Value = committeeMember.AccessClosed
                .Add("@AccessDoubleClosed", SqlDbType.Bit).Value = committeeMember.AccessDoubleClosed
                ' The enum is converted to Integer before binding it to the SmallInt parameter.
                .Add("@EmailNotification", SqlDbType.SmallInt).Value = CInt(committeeMember.EmailNotification)
                .Add("@PerformUserId", SqlDbType.Int).Value = DatabaseProvider.UserId
                .Add("@ReturnId", SqlDbType.Int).Direction = Data.ParameterDirection.ReturnValue
            End With
            command.CommandType = CommandType.StoredProcedure
            connection.Open()
            command.ExecuteNonQuery()
            Return CType(command.Parameters("@ReturnId").Value, Integer)
        Catch ex As Exception
            ' Rethrows as a plain Exception with the same message, keeping the original as
            ' InnerException.
            Throw New Exception(ex.Message, ex)
        Finally
            If connection IsNot Nothing Then
                connection.Close()
            End If
        End Try
    End Function

#End Region

#Region " Delete "

    ''' <summary>
    ''' Deletes one member by Id and also sends the provider's UserId; errors are wrapped the same
    ''' way as in Save.
    ''' </summary>
    Public Overrides Sub Delete(memberId As Integer)
        Dim connection As New SqlConnection(DatabaseProvider.ConnectionString())
        Dim command As New SqlCommand("AgendaCommitteeMember_delete", connection)
        Try
            With command.Parameters
                .Add("@Id", SqlDbType.Int).Value = memberId
                .Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
            End With
            command.CommandType = CommandType.StoredProcedure
            connection.Open()
            command.ExecuteNonQuery()
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        Finally
            If connection IsNot Nothing Then
                connection.Close()
            End If
        End Try
    End Sub

#End Region

#Region " SaveSorting "

    ''' <summary>
    ''' Writes one member's Sorting value on its own connection.
    ''' </summary>
    Public Overrides Sub SaveSorting(memberId As Integer, sorting As Integer)
        Dim connection As New SqlConnection(DatabaseProvider.ConnectionString())
        Dim command As New SqlCommand("AgendaCommitteeMember_SaveSorting", connection)
        Try
            With command.Parameters
                .Add("@Id", SqlDbType.Int).Value = memberId
                .Add("@Sorting", SqlDbType.Int).Value = sorting
            End With
            command.CommandType = CommandType.StoredProcedure
            connection.Open()
            command.ExecuteNonQuery()
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        Finally
            If connection IsNot Nothing Then
                connection.Close()
            End If
        End Try
    End Sub


    ''' <summary>
    ''' Makes one call and one connection per member; if one call throws, the members before it are
    ''' already written and the rest are skipped. Nothing and an empty list do nothing.
    ''' </summary>
    Public Overrides Sub SaveSorting(membersList As Model.GartaNiaObjectList(Of Model.Agenda.CommitteeMember))
        If membersList Is Nothing OrElse membersList.Count = 0 Then
            Exit Sub
        End If

        For Each member In membersList
            SaveSorting(member.Id, member.Sorting)
        Next
    End Sub

#End Region

#Region " Helper Classes "

    ''' <summary>
    ''' Orders members by type group (users before all other types), then by Sorting, then by Id, so
    ''' the order is stable even when Sorting values tie.
    ''' </summary>
    Friend Class MembersComparer
        Implements System.Collections.Generic.IComparer(Of Model.Agenda.CommitteeMember)

#Region "IComparer Members"

        Public Function Compare(xValue As Model.Agenda.CommitteeMember, yValue As Model.Agenda.CommitteeMember) As Integer Implements System.Collections.Generic.IComparer(Of Model.Agenda.CommitteeMember).Compare
            ' Nothing sorts before any member, and two Nothing values are equal.
            If xValue Is Nothing AndAlso yValue Is Nothing Then
                Return 0
            ElseIf xValue Is Nothing Then
                Return -1
            ElseIf yValue Is Nothing Then
                Return 1
            Else
                Dim result As Integer = 0

                Dim xSortOrder As Integer = SortOrder(xValue)
                Dim ySortOrder As Integer = SortOrder(yValue)

                result = xSortOrder.CompareTo(ySortOrder)

                If result <> 0 Then
                    Return result
                End If

                ' Ties on type group fall back to Sorting, then Id; for example, users with
                ' Sorting 2 and 1 come out 1 then 2, and two with Sorting 3 and Ids 10 and 4 come
                ' out Id 4 first.
                If xValue.Sorting <> yValue.Sorting Then
                    result = xValue.Sorting.CompareTo(yValue.Sorting)
                Else
                    result = xValue.Id.CompareTo(yValue.Id)
                End If

                Return result
            End If
        End Function

        ''' <summary>
        ''' Returns 0 for users and 1 for every other type, so stakeholders and stakeholder groups
        ''' are mixed together and ordered only by Sorting and Id.
        ''' </summary>
        Public Function SortOrder(member As Model.Agenda.CommitteeMember) As Integer
            Dim result As Integer = 0
            If member.MemberType = AgendaMemberType.User Then
                result = 0
            Else
                result = 1
            End If

            Return result
        End Function

#End Region

    End Class

#End Region

    ''' <summary>
    ''' Typed view over the result set of AgendaCommitteeMember_LoadByCommitteeId; each field holds
    ''' a column ordinal, and each property reads the current row by that ordinal.
    ''' </summary>
    Private Class CommiteeMemberLoadByCommitteeId : Inherits Provider.StoredProcedureWrapperBase

#Region " Constructor "

        Public Sub New(dataReader As SqlDataReader)
            MyBase.New(dataReader)
        End Sub

#End Region

#Region " GetOrdinal "

        Private _Id As Integer
        Private _CommitteeId As Integer
        Private _MemberType As Integer
        Private _UserId As Integer
        Private _GroupId As Integer
        Private _Function As Integer
        Private _AccessOpen As Integer
        Private _AccessClosed As Integer
        Private _AccessDoubleClosed As Integer
        Private _Sorting As Integer

        Private _UserName As Integer
        Private _GroupName As Integer
        Private _RoleString As Integer
        Private _EmailNotification As Integer

        ''' <summary>
        ''' Resolves every column position by name once; SqlDataReader.GetOrdinal throws
        ''' IndexOutOfRangeException if the procedure stops returning any of these columns.
        ''' </summary>
        Protected Overrides Sub GetOrdinal()
            _Id = SQLDataReader.GetOrdinal("Id")
            _CommitteeId = SQLDataReader.GetOrdinal("CommitteeId")
            _MemberType = SQLDataReader.GetOrdinal("MemberType")
            _UserId = SQLDataReader.GetOrdinal("UserId")
            _GroupId = SQLDataReader.GetOrdinal("GroupId")
            _Function = SQLDataReader.GetOrdinal("Function")
            _AccessOpen = SQLDataReader.GetOrdinal("AccessOpen")
            _AccessClosed = SQLDataReader.GetOrdinal("AccessClosed")
            _AccessDoubleClosed = SQLDataReader.GetOrdinal("AccessDoubleClosed")
            _Sorting = SQLDataReader.GetOrdinal("Sorting")

            _UserName = SQLDataReader.GetOrdinal("UserName")
            _GroupName = SQLDataReader.GetOrdinal("GroupName")
            _RoleString = SQLDataReader.GetOrdinal("RoleString")
            _EmailNotification = SQLDataReader.GetOrdinal("EmailNotification")
        End Sub

#End Region

#Region " Properties "

        Public ReadOnly Property Id As Integer
            Get
                Return GetInteger(_Id)
            End Get
        End Property
        Public ReadOnly Property CommitteeId As Integer
            Get
                Return GetInteger(_CommitteeId)
            End Get
        End Property
        Public ReadOnly Property MemberType As Integer
            Get
                Return GetInteger(_MemberType)
            End Get
        End Property
        Public ReadOnly Property UserId As Integer
            Get
                Return GetInteger(_UserId)
            End Get
        End Property
        Public ReadOnly Property GroupId As Integer
            Get
                Return GetInteger(_GroupId)
            End Get
        End Property
        Public ReadOnly Property [Function] As Integer
            Get
                Return GetInteger(_Function)
            End Get
        End Property
        Public ReadOnly Property AccessOpen As Boolean
            Get
                Return GetBoolean(_AccessOpen)
            End Get
        End Property
        Public ReadOnly Property AccessClosed As Boolean
            Get
                Return GetBoolean(_AccessClosed)
            End Get
        End Property
        Public ReadOnly Property AccessDoubleClosed As Boolean
            Get
                Return GetBoolean(_AccessDoubleClosed)
            End Get
        End Property
        Public ReadOnly Property Sorting As Integer
            Get
                Return GetInteger(_Sorting)
            End Get
        End Property
        Public ReadOnly Property UserName As String
            Get
                Return GetString(_UserName)
            End Get
        End Property
        Public ReadOnly Property GroupName As String
            Get
                Return GetString(_GroupName)
            End Get
        End Property
        Public ReadOnly Property RoleString As String
            Get
                Return GetString(_RoleString)
            End Get
        End Property
        ''' <summary>
        ''' Casts the stored integer straight to the enum without checking that the value is a
        ''' defined member.
        ''' </summary>
        Public ReadOnly Property EmailNotification As AgendaMemberEmailNotification
            Get
                Return CType(GetInteger(_EmailNotification), AgendaMemberEmailNotification)
            End Get
        End Property

#End Region

    End Class


End Class

End Namespace
