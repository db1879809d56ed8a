' Loads the status history rows of one file from the database and turns each row into a
' FileStatusTracking model object. LoadByFileId gets an open reader from
' FileStatusTrackingLoadByFileId_DR, which runs a stored procedure. It wraps that reader in the
' nested typed class, which looks up column positions by name. It then copies each row into a new
' model object through FillProperties. The database connection's lifetime is tied to the reader,
' so closing the reader ends the connection.
Imports Microsoft.Data.SqlClient
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Users

Namespace Model.Providers.Database
    Public Class FileStatusTracking
        Inherits Providers.FileStatusTracking

#Region " Constructor "
        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub
#End Region

#Region " Provider "
        ''' <summary>
        ''' CType on this reference type throws InvalidCastException if the provider given to the
        ''' constructor is not the database Provider.
        ''' </summary>
        Private ReadOnly Property DatabaseProvider As Provider
            Get
                Return CType(Me.Provider, Provider)
            End Get
        End Property
#End Region

#Region " Methods "
        Public Overrides Function LoadByFileId(fileId As Integer) As Model.GartaNiaObjectList(Of Fundamentals.Model.FileStatusTracking)
            ' Stays empty and is returned as is when the procedure yields no rows.
            Dim result As New Model.GartaNiaObjectList(Of Fundamentals.Model.FileStatusTracking)

            Dim dr As FileStatusTrackingLoadByFileId = Nothing
            Dim reader As SqlDataReader = Nothing
            Try

                reader = FileStatusTrackingLoadByFileId_DR(fileId)
                dr = New FileStatusTrackingLoadByFileId(reader)
                Do While dr.Read()
                    Dim objectData As New Fundamentals.Model.FileStatusTracking(DatabaseProvider)
                    FillProperties(objectData, dr)
                    result.Add(objectData)
                Loop

            Finally
                ' The wrapper is closed when it exists; otherwise the raw reader is closed
                ' directly, which also closes the connection because it was opened with
                ' CloseConnection.
                If Not dr Is Nothing Then dr.Close()
                If dr Is Nothing AndAlso Not reader Is Nothing Then reader.Close()
            End Try

            Return result
        End Function

        Private Sub FillProperties(ByVal objectData As Fundamentals.Model.FileStatusTracking, ByVal dr As FileStatusTrackingLoadByFileId)
            objectData.FileId = dr.FileId
            objectData.StatusId = dr.StatusId
            objectData.NativeStatusId = dr.NativeStatusId
            objectData.Changed = dr.Changed
            objectData.ChangedById = dr.ChangedBy
            ' Runs one user lookup per row, passing the id and the name column, and stores the
            ' display name that lookup returns rather than the raw column.
            objectData.ChangedBy_Name = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Me.Provider, dr.ChangedBy, dr.ChangedBy_Name).DisplayName
        End Sub

        ''' <summary>
        ''' Returns an open reader whose connection stays open; the caller owns it and must close
        ''' it.
        ''' </summary>
        Private Function FileStatusTrackingLoadByFileId_DR(fileId As Integer) As SqlDataReader
            Dim db As New SqlConnection(DatabaseProvider.ConnectionString)

            Dim dbCommand As New SqlCommand("FileStatusTracking_LoadByFileId", db)
            dbCommand.Parameters.Add("@fileId", SqlDbType.Int).Value = fileId

            dbCommand.CommandType = System.Data.CommandType.StoredProcedure

            Try
                db.Open()
                ' CloseConnection makes closing the reader also close the connection, since this
                ' method never closes it on success.
                Return dbCommand.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                db.Close()
                Throw
            End Try
        End Function

        Private Class FileStatusTrackingLoadByFileId
            Inherits Provider.StoredProcedureWrapperBase

            Public Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' These hold column positions, not values, so every field is Int32, including the one
            ''' for the DateTime column.
            ''' </summary>
            Private _FileId As Int32
            Private _StatusId As Int32
            Private _NativeStatusId As Int32
            Private _Changed As Int32
            Private _ChangedBy As Int32
            Private _ChangedBy_Name As Int32

            ''' <summary>
            ''' Resolves each position once by column name; a missing or renamed column makes
            ''' SqlDataReader.GetOrdinal throw IndexOutOfRangeException.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _FileId = GartaNiaDB.SQLDataReader.GetOrdinal("FileId")
                _StatusId = GartaNiaDB.SQLDataReader.GetOrdinal("StatusId")
                _NativeStatusId = GartaNiaDB.SQLDataReader.GetOrdinal("NativeStatusId")
                _Changed = GartaNiaDB.SQLDataReader.GetOrdinal("Changed")
                _ChangedBy = GartaNiaDB.SQLDataReader.GetOrdinal("ChangedBy")
                _ChangedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("ChangedBy_Name")
            End Sub

            Public ReadOnly Property FileId() As Int32
                Get
                    Return GartaNiaDB.GetInteger(_FileId)
                End Get
            End Property

            Public ReadOnly Property StatusId() As Int32
                Get
                    Return GartaNiaDB.GetInteger(_StatusId)
                End Get
            End Property

            Public ReadOnly Property NativeStatusId() As Int32
                Get
                    Return GartaNiaDB.GetInteger(_NativeStatusId)
                End Get
            End Property

            ''' <summary>
            ''' Reads the current row's value at the stored Changed position as a DateTime.
            ''' </summary>
            Public ReadOnly Property Changed() As DateTime
                Get
                    Return GartaNiaDB.GetDateTime(_Changed)
                End Get
            End Property

            Public ReadOnly Property ChangedBy() As Int32
                Get
                    Return GartaNiaDB.GetInteger(_ChangedBy)
                End Get
            End Property

            Public ReadOnly Property ChangedBy_Name() As String
                Get
                    Return GartaNiaDB.GetString(_ChangedBy_Name)
                End Get
            End Property

        End Class

#End Region

    End Class
End Namespace
