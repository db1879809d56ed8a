' Reads and writes received digital post messages in SQL Server through stored procedures, mapping
' each result row onto the DigitalPostReceivedMessage model. LoadBySystemId gets an open reader
' from LoadBySystemId_DR and wraps it in the nested record class, which finds each column's
' position by name. FillProperties then copies each row into a new model object. Save and
' RetryFailed each open their own connection, run one procedure and close the connection in
' Finally. All three public members log exceptions through LogException.LogFromServer instead of
' throwing, so a failure shows up only as a short or empty list, or as a message whose Id was not
' assigned.
Imports GartaNia.Fundamentals.Model.DigitalPost
Imports Microsoft.Data.SqlClient
Imports GartaNia.Fundamentals.Model.Log

Namespace Model.Providers.Database
    Public Class DigitalPostReceivedMessage
        Inherits Providers.DigitalPostReceivedMessage

        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' Gives the connection string and the logging call a single accessor to the provider held
        ''' by the base class.
        ''' </summary>
        Private ReadOnly Property DatabaseProvider As Provider
            Get
                Return Provider
            End Get
        End Property

        ''' <summary>
        ''' Copies the current row of the reader into the model object. It must be called only after
        ''' a successful Read, because each record property reads the row the reader is on.
        ''' </summary>
        Private Sub FillProperties(ByVal objectData As Model.DigitalPost.DigitalPostReceivedMessage, ByVal dr As DigitalPostReceivedMessage.DigitalPostReceivedMessageRecord)

            objectData.Id = dr.Id
            objectData.DocumentId = dr.DocumentId
            objectData.Status = dr.Status
            objectData.LastError = dr.LastError
            objectData.MessageUUId = dr.MessageUUID
            objectData.Processed = dr.Processed
            objectData.ReceivingSystemId = dr.ReceiverSystemId
            objectData.RetryCount = dr.RetryCount
            objectData.LastRetry = dr.LastRetry
            objectData.ReceivedDate = dr.ReceivedDate
        End Sub


        ''' <summary>
        ''' Returns one model object per row the procedure yields, in the order the procedure sends
        ''' them. The procedure receives the filter, count and sort flags unchanged; this method
        ''' adds no filtering of its own.
        ''' </summary>
        Public Overrides Function LoadBySystemId(systemId As Integer, status As Model.DigitalPost.DigitalPostReceivedMessage.ReceivedMessageStatus,
                                                 loadNotReadyForRetry As Boolean, numberOfItems As Integer, useAscSorting As Boolean, loadRetryItems As Boolean) As GartaNiaObjectList(Of Model.DigitalPost.DigitalPostReceivedMessage)
            Dim ReturnList As New GartaNiaObjectList(Of Model.DigitalPost.DigitalPostReceivedMessage)
            Dim dr As DigitalPostReceivedMessage.DigitalPostReceivedMessageRecord = Nothing
            Try
                ' LoadBySystemId_DR has already opened the connection and bound it to the reader.
                ' Closing dr in Finally therefore ends the connection too.
                dr = New DigitalPostReceivedMessage.DigitalPostReceivedMessageRecord(LoadBySystemId_DR(systemId, status, loadNotReadyForRetry, numberOfItems, useAscSorting, loadRetryItems))
                While dr.Read()
                    Dim DigitalPostReceivedMessage As New GartaNia.Fundamentals.Model.DigitalPost.DigitalPostReceivedMessage(Provider)
                    FillProperties(DigitalPostReceivedMessage, dr)
                    ReturnList.Add(DigitalPostReceivedMessage)
                End While
            Catch ex As Exception
                ' Errors are logged and not rethrown. The caller gets whatever rows were added
                ' before the failure, or an empty list if it failed before the first row.
                GartaNia.Fundamentals.Model.Log.LogException.LogFromServer(DatabaseProvider, ex, True)
            Finally
                If Not dr Is Nothing Then
                    dr.Close()
                End If
            End Try
            Return ReturnList
        End Function


        ''' <summary>
        ''' The id list goes to the procedure as a single string, and any parsing of it happens
        ''' there. Errors are logged and not reported to the caller.
        ''' </summary>
        Public Overrides Sub RetryFailed(ByVal messageIdList As String)

            Dim Conn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim Comm As New SqlCommand("DigitalPostReceivedMessage_RetryFailed", Conn)
            Try
                Comm.Parameters.Add("@MessageIdList", SqlDbType.NVarChar).Value = messageIdList
                Comm.CommandType = CommandType.StoredProcedure
                Conn.Open()
                Comm.ExecuteNonQuery()
            Catch ex As Exception
                GartaNia.Fundamentals.Model.Log.LogException.LogFromServer(DatabaseProvider, ex, True)
            Finally
                Conn.Close()
            End Try

        End Sub


        ''' <summary>
        ''' Opens the connection before the reader exists. If the open fails there is nothing to
        ''' release, so it sits outside the Try.
        ''' </summary>
        Private Function LoadBySystemId_DR(ByVal systemId As Integer, ByVal status As Model.DigitalPost.DigitalPostReceivedMessage.ReceivedMessageStatus, ByVal loadNotReadyForRetry As Boolean, ByVal numberOfItems As Integer, ByVal useAscSorting As Boolean, ByVal loadRetryItems As Boolean) As SqlDataReader
            Dim Conn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim Comm As New SqlCommand("DigitalPostReceivedMessage_LoadMessageListBySystemId", Conn)

            Comm.Parameters.Add("@SystemId", SqlDbType.Int).Value = systemId
            ' The enum goes into a TinyInt parameter, so the procedure receives the status's
            ' underlying number.
            Comm.Parameters.Add("@Status", SqlDbType.TinyInt).Value = status
            Comm.Parameters.Add("@LoadNotReadyForRetry", SqlDbType.Bit).Value = loadNotReadyForRetry
            Comm.Parameters.Add("@NumberOfItems", SqlDbType.Int).Value = numberOfItems
            Comm.Parameters.Add("@UseAscSorting", SqlDbType.Bit).Value = useAscSorting
            Comm.Parameters.Add("@LoadRetryItems", SqlDbType.Bit).Value = loadRetryItems

            Comm.CommandType = CommandType.StoredProcedure
            Conn.Open()

            Try
                ' CommandBehavior.CloseConnection ties the connection's life to the reader, so the
                ' caller owns both once this returns.
                Return Comm.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                ' If ExecuteReader fails there is no reader to close the connection, so it is
                ' closed here before rethrowing.
                Conn.Close()
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Inserts or updates one message through a single procedure. For a new message the
        ''' procedure's return value becomes its Id. Failures are logged and not rethrown, so a
        ''' failed insert leaves Id at 0.
        ''' </summary>
        Public Overrides Sub Save(ByVal message As Model.DigitalPost.DigitalPostReceivedMessage, importOnly As Boolean)
            Dim Conn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim Comm As New SqlCommand("DigitalPostReceivedMessage_Save", Conn)

            Try
                With message

                    Comm.Parameters.Add("@Id", SqlDbType.Int).Value = .Id
                    Comm.Parameters.Add("@MessageUUId", SqlDbType.NVarChar, 100).Value = .MessageUUId
                    Comm.Parameters.Add("@Processed", SqlDbType.Bit).Value = .Processed
                    Comm.Parameters.Add("@ReceiverSystemId", SqlDbType.Int).Value = .ReceivingSystemId
                    Comm.Parameters.Add("@DocumentId", SqlDbType.Int).Value = .DocumentId
                    Comm.Parameters.Add("@LastError", SqlDbType.NVarChar).Value = .LastError
                    Comm.Parameters.Add("@Status", SqlDbType.TinyInt).Value = .Status
                    Comm.Parameters.Add("@RetryCount", SqlDbType.Int).Value = .RetryCount
                    ' Nothing is DateTime's default value here, so an unset LastRetry is sent as
                    ' SQL NULL and is not passed through the date correction.
                    If .LastRetry <> Nothing Then
                        Comm.Parameters.Add("@LastRetry", SqlDbType.DateTime).Value = Functions.DateTime.CorrectDateForSql(.LastRetry)
                    Else
                        Comm.Parameters.Add("@LastRetry", SqlDbType.DateTime).Value = DBNull.Value
                    End If
                    Comm.Parameters.Add("@ImportOnly", SqlDbType.Bit).Value = importOnly
                    ' Reads the procedure's RETURN status, which Save then treats as the row's id.
                    Comm.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
                End With

                Comm.CommandType = CommandType.StoredProcedure
                Conn.Open()
                Comm.ExecuteNonQuery()
                Dim Returnvalue As Integer = CInt(Comm.Parameters("@ReturnId").Value)
                ' Only a message that has no id yet takes the returned value. For example, Id 0
                ' with a returned 57 becomes 57, while an existing Id 12 stays 12 whatever the
                ' procedure returns.
                If message.Id = 0 Then
                    message.Id = Returnvalue
                End If

                ' Leaving from inside Try still runs Finally, so the connection is closed on
                ' success as well.
                Return
            Catch ex As Exception
                GartaNia.Fundamentals.Model.Log.LogException.LogFromServer(DatabaseProvider, ex, True)
            Finally
                Conn.Close()
            End Try
        End Sub


        ''' <summary>
        ''' Wraps the procedure's reader. Its fields hold column positions, not values, and each
        ''' public property reads the matching column of the reader's current row through the
        ''' GartaNiaDB helpers.
        ''' </summary>
        Private Class DigitalPostReceivedMessageRecord
            Inherits Provider.StoredProcedureWrapperBase

            ''' <summary>
            ''' Each of these integers is a column ordinal filled in by GetOrdinal, which is why
            ''' even text and date columns are held as Integer here.
            ''' </summary>
            Private __Id As Integer
            Private __MessageUUId As Integer
            Private __Processed As Integer
            Private __DocumentId As Integer
            Private __Status As Integer
            Private __LastError As Integer
            Private __ReceiverSystemId As Integer
            Private __RetryCount As Integer
            Private __LastRetry As Integer
            Private __ReceivedDate As Integer


            Public Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub
            Private Property _Id As Integer
                Get
                    Return __Id
                End Get
                Set(ByVal value As Integer)
                    __Id = value
                End Set
            End Property
            Private Property _MessageUUId As Integer
                Get
                    Return __MessageUUId
                End Get
                Set(ByVal value As Integer)
                    __MessageUUId = value
                End Set
            End Property
            Private Property _Processed As Integer
                Get
                    Return __Processed
                End Get
                Set(ByVal value As Integer)
                    __Processed = value
                End Set
            End Property
            Private Property _DocumentId As Integer
                Get
                    Return __DocumentId
                End Get
                Set(ByVal value As Integer)
                    __DocumentId = value
                End Set
            End Property
            Private Property _Status As Integer
                Get
                    Return __Status
                End Get
                Set(ByVal value As Integer)
                    __Status = value
                End Set
            End Property
            Private Property _LastError As Integer
                Get
                    Return __LastError
                End Get
                Set(ByVal value As Integer)
                    __LastError = value
                End Set
            End Property
            Private Property _ReceiverSystemId As Integer
                Get
                    Return __ReceiverSystemId
                End Get
                Set(ByVal value As Integer)
                    __ReceiverSystemId = value
                End Set
            End Property
            Private Property _RetryCount As Integer
                Get
                    Return __RetryCount
                End Get
                Set(ByVal value As Integer)
                    __RetryCount = value
                End Set
            End Property
            Private Property _LastRetry As Integer
                Get
                    Return __LastRetry
                End Get
                Set(ByVal value As Integer)
                    __LastRetry = value
                End Set
            End Property
            Private Property _ReceivedDate As Integer
                Get
                    Return __ReceivedDate
                End Get
                Set(ByVal value As Integer)
                    __ReceivedDate = value
                End Set
            End Property

            ''' <summary>
            ''' Looks up every column's position by name once, so the properties index the reader by
            ''' position. The names must match the columns the procedure returns, for example
            ''' "MessageUUID" for the _MessageUUId ordinal.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _Id = GartaNiaDB.SQLDataReader.GetOrdinal("Id")

                _DocumentId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentId")
                _Status = GartaNiaDB.SQLDataReader.GetOrdinal("Status")
                _LastError = GartaNiaDB.SQLDataReader.GetOrdinal("LastError")
                _MessageUUId = GartaNiaDB.SQLDataReader.GetOrdinal("MessageUUID")
                _ReceiverSystemId = GartaNiaDB.SQLDataReader.GetOrdinal("ReceiverSystemId")
                _Processed = GartaNiaDB.SQLDataReader.GetOrdinal("Processed")
                _RetryCount = GartaNiaDB.SQLDataReader.GetOrdinal("RetryCount")
                _LastRetry = GartaNiaDB.SQLDataReader.GetOrdinal("LastRetry")
                _ReceivedDate = GartaNiaDB.SQLDataReader.GetOrdinal("ReceivedDate")
            End Sub

            Public ReadOnly Property Id As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Id)
                End Get
            End Property
            Public ReadOnly Property DocumentId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DocumentId)
                End Get
            End Property
            ''' <summary>
            ''' GetInteger returns an Integer that is converted implicitly to ReceivedMessageStatus,
            ''' so stored numbers map to enum members by value.
            ''' </summary>
            Public ReadOnly Property Status As Model.DigitalPost.DigitalPostReceivedMessage.ReceivedMessageStatus
                Get
                    Return GartaNiaDB.GetInteger(_Status)
                End Get
            End Property
            Public ReadOnly Property LastError As String
                Get
                    Return GartaNiaDB.GetString(_LastError)
                End Get
            End Property
            Public ReadOnly Property MessageUUID As String
                Get
                    Return GartaNiaDB.GetString(_MessageUUId)
                End Get
            End Property
            Public ReadOnly Property Processed As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_Processed)
                End Get
            End Property
            Public ReadOnly Property ReceiverSystemId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ReceiverSystemId)
                End Get
            End Property
            Public ReadOnly Property RetryCount As Integer
                Get
                    Return GartaNiaDB.GetInteger(_RetryCount)
                End Get
            End Property

            ''' <summary>
            ''' Returns the column through GetDateTime; any handling of NULL values is up to that
            ''' helper.
            ''' </summary>
            Public ReadOnly Property LastRetry As DateTime
                Get
                    Return GartaNiaDB.GetDateTime(_LastRetry)
                End Get
            End Property

            Public ReadOnly Property ReceivedDate As DateTime
                Get
                    Return GartaNiaDB.GetDateTime(_ReceivedDate)
                End Get
            End Property

        End Class
    End Class
End Namespace
