' Stores workflow system events in SQL Server through the SystemEvent_Delete, SystemEvent_Save and
' SystemEvent_LoadAll stored procedures. Delete and Save wrap their connection in Using blocks,
' while LoadAll gets an open reader that closes its own connection when the private
' SystemEventLoadAll wrapper is closed. Rows are read through that wrapper's cached column
' ordinals and copied by FillProperties into objects built with Model.Workflow.SystemEvent.Create.
Imports System
Imports Microsoft.Data.SqlClient
Imports System.Data


Namespace Model.Providers.Database
    Public Class SystemEvent
        Inherits Providers.SystemEvent

#Region " Class Member Declarations "

        ''' <summary>
        ''' Casts the base provider to the database provider to reach its connection string; a
        ''' provider of another type makes CType throw InvalidCastException.
        ''' </summary>
        Private ReadOnly Property DatabaseProvider As Provider
            Get
                Return CType(Provider, Provider)
            End Get
        End Property

#End Region

        Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' The Using block disposes the connection even when ExecuteNonQuery throws and the
        ''' explicit Close is skipped.
        ''' </summary>
        Public Overrides Sub Delete(id As Integer)
            Using DB As New SqlConnection(DatabaseProvider.ConnectionString)
                Dim SQLCmd As New SqlCommand("SystemEvent_Delete", DB)
                SQLCmd.Parameters.Add("@SystemEventId", SqlDbType.Int).Value = id
                SQLCmd.CommandType = CommandType.StoredProcedure
                DB.Open()
                SQLCmd.ExecuteNonQuery()
                DB.Close()
            End Using
        End Sub

        ''' <summary>
        ''' Writes the event and copies the id returned by SystemEvent_Save back onto the object
        ''' before returning it, so a newly inserted event carries its database id afterwards.
        ''' </summary>
        Public Overrides Function Save(systemEvent As GartaNia.Fundamentals.Model.Workflow.SystemEvent) As Integer
            Using DB As New SqlConnection(DatabaseProvider.ConnectionString)
                Dim SQLCmd As New SqlCommand("SystemEvent_Save", DB)

                With SQLCmd.Parameters
                    .Add("@SystemEventId", SqlDbType.Int).Value = systemEvent.SystemEventId
                    .Add("@SystemName", SqlDbType.NVarChar, 100).Value = systemEvent.SystemName
                    .Add("@Description", SqlDbType.NVarChar).Value = systemEvent.Description
                    .Add("@TableId", SqlDbType.Int).Value = systemEvent.TableId
                    .Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
                End With

                SQLCmd.CommandType = CommandType.StoredProcedure
                DB.Open()
                SQLCmd.ExecuteNonQuery()
                DB.Close()

                ' The return-value parameter is filled once ExecuteNonQuery completes, so reading
                ' it after Close is valid.
                systemEvent.SystemEventId = CInt(SQLCmd.Parameters("@ReturnId").Value)
                DB.Dispose()
                Return systemEvent.SystemEventId
            End Using
        End Function

#Region " LoadAll "

        ''' <summary>
        ''' Builds one SystemEvent per row; with no rows the loop never runs and an empty list is
        ''' returned rather than Nothing.
        ''' </summary>
        Public Overrides Function LoadAll() As GartaNiaObjectList(Of Model.Workflow.SystemEvent)

            Dim returnList As New GartaNiaObjectList(Of Model.Workflow.SystemEvent)
            Dim DR As SystemEventLoadAll
            Try
                DR = New SystemEventLoadAll(SystemEventLoadAll_DR)
                Do While DR.Read
                    Dim ObjectData As Model.Workflow.SystemEvent = Model.Workflow.SystemEvent.Create(DatabaseProvider)
                    FillProperties(ObjectData, DR)
                    returnList.Add(ObjectData)
                Loop
            Finally
                ' Closing the wrapper's reader also closes the connection opened in
                ' SystemEventLoadAll_DR; DR stays Nothing if that call failed, hence the check.
                If Not (DR Is Nothing) Then DR.Close()
            End Try
            Return returnList

        End Function

        ''' <summary>
        ''' TableId arrives as an integer and is cast to Enums.TableId; the other fields are copied
        ''' as read.
        ''' </summary>
        Private Sub FillProperties(ByRef objectData As Model.Workflow.SystemEvent, dr As SystemEventLoadAll)
            With objectData
                .SystemEventId = dr.SystemEventId
                .SystemName = dr.SystemName
                .Description = dr.Description
                .TableId = CType(dr.TableId, Enums.TableId)
            End With

        End Sub

        ''' <summary>
        ''' The connection is not disposed here; its lifetime is tied to the returned reader through
        ''' CommandBehavior.CloseConnection, so the caller must close the reader.
        ''' </summary>
        Private Function SystemEventLoadAll_DR() As SqlDataReader
            Dim DB As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim SQLCmd As New SqlCommand("SystemEvent_LoadAll", DB)
            SQLCmd.CommandType = CommandType.StoredProcedure
            DB.Open()
            Return SQLCmd.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

#End Region

#Region " LoadAll Wrapper "
        ''' <summary>
        ''' Caches the column positions in GetOrdinal and exposes each column of the current row as
        ''' a typed property.
        ''' </summary>
        Private Class SystemEventLoadAll
            Inherits Provider.StoredProcedureWrapperBase

            Public Sub New(dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            Private _SystemEventId As Integer
            Private _SystemName As Integer
            Private _Description As Integer
            Private _TableId As Integer

            Protected Overrides Sub GetOrdinal()
                _SystemEventId = GartaNiaDB.SQLDataReader.GetOrdinal("SystemEventId")
                _SystemName = GartaNiaDB.SQLDataReader.GetOrdinal("SystemName")
                _Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
                _TableId = GartaNiaDB.SQLDataReader.GetOrdinal("TableId")
            End Sub

            Public ReadOnly Property SystemEventId As Integer
                Get
                    Return (GartaNiaDB.GetInteger(_SystemEventId))
                End Get
            End Property

            Public ReadOnly Property SystemName As String
                Get
                    Return (GartaNiaDB.GetString(_SystemName))
                End Get
            End Property

            Public ReadOnly Property Description As String
                Get
                    Return (GartaNiaDB.GetString(_Description))
                End Get
            End Property

            Public ReadOnly Property TableId As Integer
                Get
                    Return (GartaNiaDB.GetInteger(_TableId))
                End Get
            End Property
        End Class
#End Region

    End Class
End Namespace
