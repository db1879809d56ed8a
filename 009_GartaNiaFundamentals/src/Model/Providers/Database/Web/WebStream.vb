' Deletes, saves, updates by file folder and loads web streams through SQL Server stored
' procedures, using connections built from the database provider's connection string. To load, a
' private _DR function opens a connection and returns a reader bound to it with CloseConnection. A
' nested wrapper caches the column ordinals and exposes typed values, and an overloaded
' FillProperties copies them into a model made by WebStream.Create. Commands that return no rows
' open a connection, run once and close it in a Finally block, and Save takes the id from the
' procedure's return value.
Imports GartaNia.Fundamentals.Model.Web

Namespace Model.Providers.Database.Web
Public Class WebStream
    Inherits Providers.Web.WebStream

    Public Sub New(provider As Provider)
        MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' Casts the base Provider to the database Provider type to reach its ConnectionString. A
    ''' provider of another type makes CType throw InvalidCastException.
    ''' </summary>
    Private ReadOnly Property DatabaseProvider() As Provider
        Get
            Return CType(Provider, Provider)
        End Get
    End Property

    ''' <summary>
    ''' Open runs before the Try, so a failed Open throws straight out with nothing to close. Once
    ''' the connection is open, it is closed even if the procedure fails.
    ''' </summary>
    Public Overrides Sub Delete(webStreamId As Integer)
        Dim myConnection As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
        Dim myCommand As New Microsoft.Data.SqlClient.SqlCommand("WebStream_Delete", myConnection)
        myCommand.Parameters.Add("@WebStreamId", System.Data.SqlDbType.Int).Value = webStreamId
        myCommand.CommandType = System.Data.CommandType.StoredProcedure

        myConnection.Open()
        Try
            myCommand.ExecuteNonQuery()
        Finally
            myConnection.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Runs WebStream_UpdateByFileFolderId with the given folder id. Which rows change is left to
    ''' the procedure, and nothing is returned to the caller.
    ''' </summary>
    Public Overrides Sub UpdateByFileFolderId(fileFolderId As Integer)
        Dim myConnection As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
        Dim myCommand As New Microsoft.Data.SqlClient.SqlCommand("WebStream_UpdateByFileFolderId", myConnection)
        myCommand.Parameters.Add("@FileFolderId", System.Data.SqlDbType.Int).Value = fileFolderId
        myCommand.CommandType = System.Data.CommandType.StoredProcedure

        myConnection.Open()
        Try
            myCommand.ExecuteNonQuery()
        Finally
            myConnection.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Unlike the template Save, no value here depends on whether the id is 0, and every field is
    ''' sent as the object holds it. The procedure's return value becomes the object's WebStreamId
    ''' and the result.
    ''' </summary>
    Public Overrides Function Save(webStream As Fundamentals.Model.Web.WebStream) As Integer
        Dim myConnection As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
        'Create Instance of Connection and Command Object
        Dim myCommand As New Microsoft.Data.SqlClient.SqlCommand("WebStream_Save", myConnection)

        'Mark the Command as a SPROC
        With myCommand.Parameters
            .Add("@WebStreamId", System.Data.SqlDbType.Int).Value = webStream.WebStreamId
            .Add("@FileFolderId", System.Data.SqlDbType.Int).Value = webStream.FileFolderId
            ' SqlDbType.Date carries only the calendar date, so a LastActivityDate of 14:30 on a
            ' given day is sent as that day with no time.
            .Add("@LastActivityDate", System.Data.SqlDbType.Date).Value = webStream.LastActivityDate
            .Add("@RepliesCount", System.Data.SqlDbType.Int).Value = webStream.RepliesCount
            .Add("@ReturnId", System.Data.SqlDbType.Int).Direction = System.Data.ParameterDirection.ReturnValue
        End With
        myCommand.CommandType = System.Data.CommandType.StoredProcedure

        'Execute the Command
        Try
            myConnection.Open()
            myCommand.ExecuteNonQuery()
        Finally
            myConnection.Close()
        End Try

        ' The return parameter keeps its value after the connection is closed, so it is read here
        ' rather than inside the Try.
        webStream.WebStreamId = CType(myCommand.Parameters("@ReturnId").Value, Integer)
        myConnection.Dispose()
        Return webStream.WebStreamId
    End Function

    ''' <summary>
    ''' Returns Nothing if the id matches no row. Otherwise it maps the first row onto a model from
    ''' WebStream.Create.
    ''' </summary>
    Public Overrides Function LoadById(webStreamId As Integer) As Fundamentals.Model.Web.WebStream
        'Initialisation
        Dim objectData As Fundamentals.Model.Web.WebStream = Nothing
        Dim dr As WebStreamLoadById = Nothing
        Try
            dr = New WebStreamLoadById(WebStreamLoadById_DR(webStreamId))

            If dr.Read() Then
                objectData = Fundamentals.Model.Web.WebStream.Create(DatabaseProvider)
                'Populate the Properties of the Object
                Call FillProperties(objectData, dr)
            End If

        Finally
            ' dr is Nothing when WebStreamLoadById_DR threw, and in that case the function has
            ' already closed any connection it opened.
            If Not dr Is Nothing Then
                dr.Close()
            End If
        End Try

        Return objectData
    End Function

    ''' <summary>
    ''' Copies the four columns of the current row, so it may only be called after Read has returned
    ''' True. The LoadAll wrapper is a separate type and needs its own overload.
    ''' </summary>
    Private Overloads Sub FillProperties(ByVal objectData As Fundamentals.Model.Web.WebStream, ByVal dr As WebStreamLoadById)
        objectData.WebStreamId = dr.WebStreamId
        objectData.FileFolderId = dr.FileFolderId
        objectData.LastActivityDate = dr.LastActivityDate
        objectData.RepliesCount = dr.RepliesCount
    End Sub

    ''' <summary>
    ''' The underscore fields store column ordinals found by GetOrdinal, and each property reads the
    ''' current row at that ordinal through GartaNiaDB.
    ''' </summary>
    Private Class WebStreamLoadById
        Inherits Provider.StoredProcedureWrapperBase

        Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
            MyBase.New(dataReader)
        End Sub

        ''' <summary>
        ''' If the result lacks any of these column names, SqlDataReader.GetOrdinal throws
        ''' IndexOutOfRangeException.
        ''' </summary>
        Protected Overrides Sub GetOrdinal()
            _WebStreamId = GartaNiaDB.SQLDataReader.GetOrdinal("WebStreamId")
            _FileFolderId = GartaNiaDB.SQLDataReader.GetOrdinal("FileFolderId")
            _LastActivityDate = GartaNiaDB.SQLDataReader.GetOrdinal("LastActivityDate")
            _RepliesCount = GartaNiaDB.SQLDataReader.GetOrdinal("RepliesCount")
        End Sub

        Dim _WebStreamId As Integer
        Public ReadOnly Property WebStreamId() As Integer
            Get
                Return GartaNiaDB.GetInteger(_WebStreamId)
            End Get
        End Property

        Dim _FileFolderId As Integer
        Public ReadOnly Property FileFolderId() As Integer
            Get
                Return GartaNiaDB.GetInteger(_FileFolderId)
            End Get
        End Property

        Dim _LastActivityDate As Integer
        Public ReadOnly Property LastActivityDate() As Date
            Get
                Return GartaNiaDB.GetDateTime(_LastActivityDate)
            End Get
        End Property

        Dim _RepliesCount As Integer
        Public ReadOnly Property RepliesCount() As Integer
            Get
                Return GartaNiaDB.GetInteger(_RepliesCount)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' A result with no rows gives an empty list rather than Nothing. Each row becomes a new model
    ''' from WebStream.Create.
    ''' </summary>
    Public Overrides Function LoadAll() As GartaNiaObjectList(Of Fundamentals.Model.Web.WebStream)
        'Initialisation
        Dim objectDataList As GartaNiaObjectList(Of Fundamentals.Model.Web.WebStream) = New GartaNiaObjectList(Of Fundamentals.Model.Web.WebStream)
        Dim dr As WebStreamLoadAll = Nothing

        Try
            dr = New WebStreamLoadAll(WebStreamLoadAll_DR())

            Do While dr.Read()
                'Create Instance of Populate and Add Object
                Dim objectData = Fundamentals.Model.Web.WebStream.Create(DatabaseProvider)
                'Populate the Properties of the Object
                Call FillProperties(objectData, dr)
                'Add the Object to the Collection
                objectDataList.Add(objectData)
            Loop

        Finally
            If Not dr Is Nothing Then
                dr.Close()
            End If
        End Try

        Return objectDataList
    End Function

    Private Overloads Sub FillProperties(ByVal objectData As Fundamentals.Model.Web.WebStream, ByVal dr As WebStreamLoadAll)
        objectData.WebStreamId = dr.WebStreamId
        objectData.FileFolderId = dr.FileFolderId
        objectData.LastActivityDate = dr.LastActivityDate
        objectData.RepliesCount = dr.RepliesCount
    End Sub

    ''' <summary>
    ''' Copy of the LoadById wrapper for the LoadAll reader. A column change must be made in both
    ''' wrappers and in both FillProperties overloads.
    ''' </summary>
    Private Class WebStreamLoadAll
        Inherits Provider.StoredProcedureWrapperBase

        Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
            MyBase.New(dataReader)
        End Sub

        Protected Overrides Sub GetOrdinal()
            _WebStreamId = GartaNiaDB.SQLDataReader.GetOrdinal("WebStreamId")
            _FileFolderId = GartaNiaDB.SQLDataReader.GetOrdinal("FileFolderId")
            _LastActivityDate = GartaNiaDB.SQLDataReader.GetOrdinal("LastActivityDate")
            _RepliesCount = GartaNiaDB.SQLDataReader.GetOrdinal("RepliesCount")
        End Sub

        Dim _WebStreamId As Integer
        Public ReadOnly Property WebStreamId() As Integer
            Get
                Return GartaNiaDB.GetInteger(_WebStreamId)
            End Get
        End Property

        Dim _FileFolderId As Integer
        Public ReadOnly Property FileFolderId() As Integer
            Get
                Return GartaNiaDB.GetInteger(_FileFolderId)
            End Get
        End Property

        Dim _LastActivityDate As Integer
        Public ReadOnly Property LastActivityDate() As Date
            Get
                Return GartaNiaDB.GetDateTime(_LastActivityDate)
            End Get
        End Property

        Dim _RepliesCount As Integer
        Public ReadOnly Property RepliesCount() As Integer
            Get
                Return GartaNiaDB.GetInteger(_RepliesCount)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Returns an open reader whose connection closes along with it, so the caller owns the reader
    ''' and must close it.
    ''' </summary>
    Private Function WebStreamLoadById_DR(ByVal webStreamId As Integer) As Microsoft.Data.SqlClient.SqlDataReader
        Dim myConnection As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
        'Create Instance of Connection and Command Object
        Dim myCommand As New Microsoft.Data.SqlClient.SqlCommand("WebStream_LoadById", myConnection)
        'Mark the Command as a SPROC
        myCommand.CommandType = System.Data.CommandType.StoredProcedure
        myCommand.Parameters.Add("@WebStreamId", System.Data.SqlDbType.Int).Value = webStreamId

        'Execute the Command
        myConnection.Open()
        ' If ExecuteReader throws, there is no reader to close the connection, so it is closed
        ' here. The bare Throw then rethrows the same exception with its stack trace intact.
        Try
            Return myCommand.ExecuteReader(System.Data.CommandBehavior.CloseConnection)
        Catch
            myConnection.Close()
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Same pattern as WebStreamLoadById_DR, with no parameters.
    ''' </summary>
    Private Function WebStreamLoadAll_DR() As Microsoft.Data.SqlClient.SqlDataReader
        Dim myConnection As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
        'Create Instance of Connection and Command Object
        Dim myCommand As New Microsoft.Data.SqlClient.SqlCommand("WebStream_LoadAll", myConnection)
        'Mark the Command as a SPROC
        myCommand.CommandType = System.Data.CommandType.StoredProcedure
        'Execute the Command
        myConnection.Open()
        Try
            Return myCommand.ExecuteReader(System.Data.CommandBehavior.CloseConnection)
        Catch
            myConnection.Close()
            Throw
        End Try
    End Function
End Class
End Namespace
