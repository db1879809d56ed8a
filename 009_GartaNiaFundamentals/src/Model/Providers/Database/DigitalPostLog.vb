' Writes one digital post log entry to SQL Server through the DigitalPostLog_Save stored
' procedure, using the connection string of the database provider the instance was built with.
' Save copies the log's fields into typed parameters, runs the procedure and hands back the
' procedure's return value.
Imports GartaNia.Fundamentals.Model.DigitalPost
Imports GartaNia.Fundamentals.Model.Providers
Imports GartaNiaDB
Imports SqlClient = Microsoft.Data.SqlClient

Namespace Model.Providers.Database
    Public Class DigitalPostLog
        Inherits GartaNia.Fundamentals.Model.Providers.DigitalPostLog

        Public Sub New(provider As Provider)
            MyBase.New(DirectCast(provider, Provider))
        End Sub

        ''' <summary>
        ''' Casts the base class's provider to the database provider so ConnectionString can be
        ''' read.
        ''' </summary>
        Private ReadOnly Property DatabaseProvider As Provider
            Get
                Return DirectCast(Me.Provider, Database.Provider)
            End Get
        End Property

        ''' <summary>
        ''' Returns the procedure's return value. If anything throws, from opening the connection to
        ''' reading the result, the exception is swallowed and 0 comes back, while the Finally still
        ''' closes the connection.
        ''' </summary>
        Public Overrides Function Save(log As Model.DigitalPost.Log) As Integer
            Dim CN As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim CM As New SqlClient.SqlCommand("DigitalPostLog_Save", CN)

            Dim ReturnId As Integer = 0

            Try
                With log
                    CM.Parameters.Add("@Id", SqlDbType.Int).Value = .Id
                    CM.Parameters.Add("@Created", SqlDbType.DateTime).Value = Functions.DateTime.CorrectDateForSql(.Created)
                    CM.Parameters.Add("@CreatedBy", SqlDbType.Int).Value = .CreatedBy
                    CM.Parameters.Add("@ObjectType", SqlDbType.Int).Value = CType(.ObjectType, Integer)
                    CM.Parameters.Add("@RecordId", SqlDbType.Int).Value = .RecordId
                    CM.Parameters.Add("@LogAction", SqlDbType.Int).Value = .LogAction
                    ' A ReturnValue parameter receives the procedure's RETURN value rather than a
                    ' result set, so ExecuteNonQuery is enough to run it.
                    CM.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
                End With

                CM.CommandType = CommandType.StoredProcedure
                CN.Open()
                CM.ExecuteNonQuery()
                ReturnId = CType(CM.Parameters("@ReturnId").Value, Integer)
            Catch e As Exception
            Finally
                CN.Close()
            End Try
            Return ReturnId
        End Function
    End Class
End Namespace
