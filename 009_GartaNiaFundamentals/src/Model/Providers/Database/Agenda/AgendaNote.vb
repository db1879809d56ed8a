' Saves, deletes and loads agenda notes through SQL Server stored procedures, as the database
' implementation of the base agenda note provider. Save and Delete each open a connection, run one
' procedure and close it. LoadByParent gets a reader from AgendaNote_LoadByParent_DR, wraps it in
' AgendaNoteItem and copies each row into a model note through FillProperties. Saves and loads
' both send the provider's current user id, so the load procedure receives the caller along with
' the parent id and node type.
Imports Microsoft.Data.SqlClient
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Agenda
Imports GartaNia.Fundamentals.Enums

Namespace Model.Providers.Database.Agenda

    Public Class AgendaNote
        Inherits Providers.Agenda.AgendaNote

        Public Sub New(provider As Provider)
            ' Hands the provider to the base class; DatabaseProvider casts it back for
            ' database-specific members.
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' Provider - Database
        ''' </summary>
        ''' <returns>Database Provider</returns>
        Private ReadOnly Property DatabaseProvider() As Provider
            Get
                ' Narrows the inherited Provider to this namespace's Provider type so
                ' ConnectionString and CurrentUser can be read; a provider of another type makes
                ' CType throw InvalidCastException.
                Return CType(Me.Provider, Provider)
            End Get
        End Property


        ''' <summary>
        ''' Save agenda notes object in database
        ''' </summary>
        ''' <param name="AgendaNote">agenda note data</param>
        ''' <returns>id of the saved note</returns>
        Public Overrides Function Save(AgendaNote As Model.Agenda.AgendaNote) As Integer

            Dim data As Integer

            Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cm As New SqlCommand("AgendaNote_Save", cn)

            Try
                With cm.Parameters
                    .Add("@AgendaNoteId", SqlDbType.Int).Value = AgendaNote.AgendaNoteId
                    ' The owner is taken from the provider's current user, not from the note's own
                    ' UserId, which FillProperties fills from the row but Save never sends.
                    .Add("@UserId", SqlDbType.Int).Value = Me.Provider.CurrentUser.UserId
                    .Add("@ParentId", SqlDbType.Int).Value = AgendaNote.ParentId
                    ' The enum is sent as its integer value; FillProperties casts it back to
                    ' NodeType on load.
                    .Add("@NodeType", SqlDbType.Int).Value = CInt(AgendaNote.NodeType)
                    .Add("@Note", SqlDbType.NVarChar).Value = AgendaNote.Note
                    ' Sharing is sent as the note's flattened SharedWithString, the same property
                    ' that FillProperties fills from the SharedWith column.
                    .Add("@SharedWith", SqlDbType.NVarChar).Value = AgendaNote.SharedWithString
                    ' Receives the procedure's integer RETURN value, which is returned as the
                    ' saved note's id.
                    .Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
                End With

                cm.CommandType = CommandType.StoredProcedure
                cn.Open()
                cm.ExecuteNonQuery()

                data = CInt(cm.Parameters.Item("@ReturnId").Value)
            Catch ex As Exception
                ' Wraps with the same message and keeps the original exception as InnerException.
                Throw New Exception(ex.Message, ex)
            Finally
                If cn IsNot Nothing Then
                    cn.Close()
                End If
            End Try

            Return data
        End Function

        ''' <summary>
        ''' Deletes an agenda note object
        ''' </summary>
        ''' <param name="agendaNoteId">Agenda note id</param>
        Public Overrides Sub Delete(agendaNoteId As Integer)
            ' Unlike Save, errors here reach the caller as they are, with no wrapping; Finally
            ' still closes the connection. Only the note id is sent, with no user id.
            Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cm As New SqlCommand("AgendaNote_Delete", cn)

            cm.Parameters.Add("@AgendaNoteId", SqlDbType.Int).Value = agendaNoteId
            cm.CommandType = CommandType.StoredProcedure
            Try
                cn.Open()
                cm.ExecuteNonQuery()
            Finally
                cn.Close()
            End Try
        End Sub

        ''' <summary>
        ''' load agenda notes related to provided information
        ''' </summary>
        ''' <param name="parentId">parent node id</param>
        ''' <param name="parentType">parent node type</param>
        ''' <returns>list of notes</returns>
        Public Overrides Function LoadByParent(parentId As Integer, parentType As NodeType) As GartaNiaObjectList(Of Model.Agenda.AgendaNote)
            Dim data As GartaNiaObjectList(Of Model.Agenda.AgendaNote)

            ' With no rows the method returns an empty list, not Nothing.
            data = New GartaNiaObjectList(Of Model.Agenda.AgendaNote)

            Dim dr As AgendaNoteItem = Nothing
            Try
                ' The factory ties the connection to the reader, so closing dr in Finally is what
                ' releases it.
                dr = New AgendaNoteItem(Me.AgendaNote_LoadByParent_DR(parentId, parentType))
                While dr.Read()
                    Dim d As New Model.Agenda.AgendaNote(DatabaseProvider)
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

        Private Function AgendaNote_LoadByParent_DR(parentId As Integer, nodeType As NodeType) As SqlDataReader
            Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cm As New SqlCommand("AgendaNote_LoadByParentId", cn)
            ' The current user's id goes with the parent id and node type, so the procedure
            ' receives the caller as part of the lookup.
            cm.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.CurrentUser.UserId
            cm.Parameters.Add("@ParentId", SqlDbType.Int).Value = parentId
            cm.Parameters.Add("@NodeType", SqlDbType.Int).Value = CInt(nodeType)
            cm.CommandType = CommandType.StoredProcedure

            cn.Open()

            Try
                ' On success the caller owns the reader, and closing it closes the connection; if
                ' ExecuteReader throws, no reader exists to do that, so the Catch closes the
                ' connection and rethrows the original exception.
                Return cm.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                cn.Close()
                Throw
            End Try
        End Function

        ''' <summary>
        ''' fill properties
        ''' </summary>
        ''' <param name="ObjectData">object to fill data</param>
        ''' <param name="dr">given data</param>
        Private Sub FillProperties(ObjectData As Model.Agenda.AgendaNote, dr As AgendaNoteItem)
            With ObjectData
                .AgendaNoteId = dr.AgendaNoteId
                .UserId = dr.UserId
                .ParentId = dr.ParentId
                ' The integer is cast to NodeType without a range check, so an unknown value still
                ' converts.
                .NodeType = CType(dr.NodeType, Enums.NodeType)
                ' Edited and UserName come only from the row; Save never sends them, so this
                ' provider only reads them.
                .Edited = dr.Edited
                .SharedWithString = dr.SharedWith
                .UserName = dr.UserName
                .Note = dr.Note
            End With
        End Sub

#Region "subclasses"

        ''' <summary>
        ''' Load agenda notes by parent
        ''' </summary>
        Private Class AgendaNoteItem
            Inherits Provider.StoredProcedureWrapperBase

            Public Sub New(dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' Looks up each column's position by name and stores it in the matching field, so the
            ''' getters below read the current row by position.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _AgendaNoteId = GartaNiaDB.SQLDataReader.GetOrdinal("AgendaNoteId")
                _UserId = GartaNiaDB.SQLDataReader.GetOrdinal("UserId")
                _ParentId = GartaNiaDB.SQLDataReader.GetOrdinal("ParentId")
                _NodeType = GartaNiaDB.SQLDataReader.GetOrdinal("NodeType")
                _Edited = GartaNiaDB.SQLDataReader.GetOrdinal("Edited")
                _SharedWith = GartaNiaDB.SQLDataReader.GetOrdinal("SharedWith")
                _UserName = GartaNiaDB.SQLDataReader.GetOrdinal("UserName")
                _Note = GartaNiaDB.SQLDataReader.GetOrdinal("Note")
            End Sub

            ''' <summary>
            ''' Each private field holds a column ordinal, not a value; its paired property reads
            ''' that column from the current row on every access.
            ''' </summary>
            Private _AgendaNoteId As Integer
            Public ReadOnly Property AgendaNoteId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_AgendaNoteId)
                End Get
            End Property

            Private _UserId As Integer
            Public ReadOnly Property UserId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_UserId)
                End Get
            End Property

            Private _ParentId As Integer
            Public ReadOnly Property ParentId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ParentId)
                End Get
            End Property

            Private _NodeType As Integer
            Public ReadOnly Property NodeType() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_NodeType)
                End Get
            End Property

            ''' <summary>
            ''' Like the other fields, this one stores an integer ordinal; only its getter reads the
            ''' column as a date.
            ''' </summary>
            Private _Edited As Integer
            Public ReadOnly Property Edited() As Date
                Get
                    Return GartaNiaDB.GetDateTime(_Edited)
                End Get
            End Property

            Private _SharedWith As Integer
            Public ReadOnly Property SharedWith() As String
                Get
                    Return GartaNiaDB.GetString(_SharedWith)
                End Get
            End Property

            Private _UserName As Integer
            Public ReadOnly Property UserName() As String
                Get
                    Return GartaNiaDB.GetString(_UserName)
                End Get
            End Property

            Private _Note As Integer
            Public ReadOnly Property Note() As String
                Get
                    Return GartaNiaDB.GetString(_Note)
                End Get
            End Property
        End Class

#End Region

    End Class
End Namespace
