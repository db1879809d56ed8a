Imports System.Data
Imports Microsoft.Data.SqlClient
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Providers.Database.Provider
Imports GartaNia.Fundamentals.Model.LicenseManager

Namespace Model.Providers.Database
Public Class Consultant
    Inherits GartaNia.Fundamentals.Model.Providers.Consultant

    ''' <summary>
    ''' The provider is handed to the base class; DatabaseProvider later recovers it as the database
    ''' Provider type to reach ConnectionString.
    ''' </summary>
    Public Sub New(ByVal provider As Provider)
        MyBase.New(provider)
    End Sub

    Private ReadOnly Property DatabaseProvider() As Provider
        Get
            ' DirectCast throws InvalidCastException rather than returning Nothing if the base
            ' Provider is not a database Provider.
            Return DirectCast(Provider, Provider)
        End Get
    End Property

    ''' <summary>
    ''' Runs Consultant_CheckName with the id and account and returns the procedure's RETURN value
    ''' as a Boolean: a return of 0 gives False and any other integer gives True, so a return of 1
    ''' becomes True.
    ''' </summary>
    Public Overrides Function CheckName(ByVal consultantId As Integer, ByVal account As String) As Boolean
        Dim Conn As New SqlConnection(DatabaseProvider.ConnectionString)
        Dim Cmd As New SqlCommand("Consultant_CheckName", Conn)

        Cmd.Parameters.Add("@ConsultantId", SqlDbType.Int).Value = consultantId
        Cmd.Parameters.Add("@Account", SqlDbType.NVarChar, Size:=20).Value = account
        ' A ReturnValue parameter receives the procedure's RETURN status rather than a result set;
        ' its name only matters for reading it back below.
        Cmd.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue

        Cmd.CommandType = CommandType.StoredProcedure

        Try
            Conn.Open()
            Cmd.ExecuteNonQuery()
        Finally
            ' The return value stays readable on Cmd after the connection is closed, which is why
            ' the cast can happen after the Finally block.
            Conn.Close()
        End Try

        'handle return value

        'return
        CheckName = CType(Cmd.Parameters("@ReturnId").Value, Boolean)
        Conn.Dispose()
    End Function

    ''' <summary>
    ''' Streams every row of Consultant_LoadAll into a new list; an empty result set yields an empty
    ''' list rather than Nothing.
    ''' </summary>
    Public Overrides Function LoadAll() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.LicenseManager.Consultant)
        Dim Result As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.LicenseManager.Consultant)

        Dim DataReader As ConsultantLoadAll

        Try

            ' If opening the connection or running the procedure throws, DataReader stays Nothing
            ' and the Finally block skips Close.
            DataReader = New ConsultantLoadAll(ConsultantLoadAll_DR)

            While DataReader.Read
                Dim ObjectData As New GartaNia.Fundamentals.Model.LicenseManager.Consultant(DatabaseProvider)
                FillProperties(ObjectData, DataReader)

                Result.Add(ObjectData)
            End While
        Finally
            If DataReader IsNot Nothing Then
                DataReader.Close()
            End If
        End Try

        Return Result
    End Function
    ''' <summary>
    ''' Overload chosen for ConsultantLoadAll rows; the ConsultantLoadById overload below copies the
    ''' same four columns, so a column added to one must be added to both.
    ''' </summary>
    Private Sub FillProperties(ByVal ObjectData As GartaNia.Fundamentals.Model.LicenseManager.Consultant, ByVal dr As ConsultantLoadAll)
        ObjectData.ConsultantId = dr.ConsultantId
        ObjectData.Account = dr.Account
        ObjectData.DisplayName = dr.DisplayName
        ObjectData.EmailAddress = dr.EmailAddress
    End Sub
    Private Function ConsultantLoadAll_DR() As SqlDataReader
        Dim conn As New SqlConnection(DatabaseProvider.ConnectionString)
        Dim cmd As New SqlCommand("Consultant_LoadAll", conn)

        cmd.CommandType = CommandType.StoredProcedure

        conn.Open()
        ' CloseConnection passes the connection to the reader. Closing the reader closes the
        ' connection, so conn is closed here only when no reader is returned.
        Try
            Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
        Catch
            conn.Close()
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Returns the first row of Consultant_LoadById for the id, or Nothing when the procedure
    ''' returns no row, since ObjectData is only assigned inside the If; any further rows are
    ''' ignored.
    ''' </summary>
    Public Overrides Function LoadById(ByVal consultantId As Integer) As GartaNia.Fundamentals.Model.LicenseManager.Consultant
        Dim ObjectData As GartaNia.Fundamentals.Model.LicenseManager.Consultant
        Dim DataReader As ConsultantLoadById

        Try

            DataReader = New ConsultantLoadById(ConsultantLoadById_DR(consultantId))

            If DataReader.Read Then


                ObjectData = New GartaNia.Fundamentals.Model.LicenseManager.Consultant(DatabaseProvider)
                FillProperties(ObjectData, DataReader)
            End If

        Finally
            If DataReader IsNot Nothing Then
                DataReader.Close()
            End If
        End Try

        Return ObjectData
    End Function
    Private Sub FillProperties(ByVal ObjectData As GartaNia.Fundamentals.Model.LicenseManager.Consultant, ByVal dr As ConsultantLoadById)
        ObjectData.ConsultantId = dr.ConsultantId
        ObjectData.Account = dr.Account
        ObjectData.DisplayName = dr.DisplayName
        ObjectData.EmailAddress = dr.EmailAddress
    End Sub
    ''' <summary>
    ''' Same ownership rule as ConsultantLoadAll_DR: the returned reader owns the open connection,
    ''' and the connection is closed here only if ExecuteReader fails.
    ''' </summary>
    Private Function ConsultantLoadById_DR(ByVal consultantId As Integer) As SqlDataReader
        Dim conn As New SqlConnection(DatabaseProvider.ConnectionString)
        Dim cmd As New SqlCommand("Consultant_LoadById", conn)

        cmd.Parameters.Add("@ConsultantId", SqlDbType.Int).Value = consultantId
        cmd.CommandType = CommandType.StoredProcedure

        conn.Open()
        Try
            Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
        Catch
            conn.Close()
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Sends all four consultant fields to Consultant_Save and returns the procedure's RETURN value
    ''' as an Integer; what that number means is decided by the procedure.
    ''' </summary>
    Public Overrides Function Save(ByVal consultant As GartaNia.Fundamentals.Model.LicenseManager.Consultant) As Integer
        Dim Conn As New SqlConnection(DatabaseProvider.ConnectionString)
        Dim Cmd As New SqlCommand("Consultant_Save", Conn)

        Try
            With consultant
                Cmd.Parameters.Add("@ConsultantId", SqlDbType.Int).Value = .ConsultantId
                Cmd.Parameters.Add("@Account", SqlDbType.NVarChar, Size:=20).Value = .Account
                Cmd.Parameters.Add("@DisplayName", SqlDbType.NVarChar, Size:=255).Value = .DisplayName
                Cmd.Parameters.Add("@EmailAddress", SqlDbType.NVarChar, Size:=100).Value = .EmailAddress
            End With

            ' With CommandType.StoredProcedure, SqlClient passes parameters by name, so their
            ' order here need not follow the procedure's declaration.
            Cmd.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = Data.ParameterDirection.ReturnValue

            Cmd.CommandType = CommandType.StoredProcedure

            Conn.Open()
            Cmd.ExecuteNonQuery()

            'handle return value

            'return
            Save = CType(Cmd.Parameters("@ReturnId").Value, Integer)

        Finally

            ' Closing in Finally releases the connection even when Open, the procedure or the cast
            ' throws; the exception still reaches the caller.
            Conn.Close()

        End Try
    End Function

    ''' <summary>
    ''' Runs Consultant_Delete for the id and reads no result or return value, so the caller learns
    ''' of a failure only through an exception.
    ''' </summary>
    Public Overrides Sub Delete(ByVal consultantId As Integer)
        Dim Conn As New SqlConnection(DatabaseProvider.ConnectionString)
        Dim Cmd As New SqlCommand("Consultant_Delete", Conn)

        Cmd.Parameters.Add("@ConsultantId", SqlDbType.Int).Value = consultantId
        Cmd.CommandType = CommandType.StoredProcedure

        Try
            Conn.Open()
            Cmd.ExecuteNonQuery()
        Finally
            Conn.Close()
        End Try
    End Sub


    ''' <summary>
    ''' Typed view over the Consultant_LoadAll reader: the Int32 fields hold column ordinals, not
    ''' data, filled by GetOrdinal so each property reads its column by index instead of by name.
    ''' </summary>
    Private Class ConsultantLoadAll
        Inherits Provider.StoredProcedureWrapperBase

        Private _ConsultantId As Int32

        Private _Account As Int32
        Private _DisplayName As Int32
        Private _EmailAddress As Int32

        Public Sub New(ByVal dataReader As SqlDataReader)
            MyBase.New(dataReader)
        End Sub
        Protected Overrides Sub GetOrdinal()
            _ConsultantId = GartaNiaDB.SQLDataReader.GetOrdinal("ConsultantId")

            _Account = GartaNiaDB.SQLDataReader.GetOrdinal("Account")
            _DisplayName = GartaNiaDB.SQLDataReader.GetOrdinal("DisplayName")
            _EmailAddress = GartaNiaDB.SQLDataReader.GetOrdinal("EmailAddress")

        End Sub

        Public ReadOnly Property ConsultantId() As Integer
            Get
                Return GartaNiaDB.GetInteger(_ConsultantId)
            End Get
        End Property

        Public ReadOnly Property Account() As String
            Get
                Return GartaNiaDB.GetString(_Account)
            End Get
        End Property
        Public ReadOnly Property DisplayName() As String
            Get
                Return GartaNiaDB.GetString(_DisplayName)
            End Get
        End Property
        Public ReadOnly Property EmailAddress() As String
            Get
                Return GartaNiaDB.GetString(_EmailAddress)
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Same layout as ConsultantLoadAll, kept as its own type so the two procedures' column
    ''' mappings can change independently.
    ''' </summary>
    Private Class ConsultantLoadById
        Inherits Provider.StoredProcedureWrapperBase

        Private _ConsultantId As Int32

        Private _Account As Int32
        Private _DisplayName As Int32
        Private _EmailAddress As Int32

        Public Sub New(ByVal dataReader As SqlDataReader)
            MyBase.New(dataReader)
        End Sub
        Protected Overrides Sub GetOrdinal()
            _ConsultantId = GartaNiaDB.SQLDataReader.GetOrdinal("ConsultantId")

            _Account = GartaNiaDB.SQLDataReader.GetOrdinal("Account")
            _DisplayName = GartaNiaDB.SQLDataReader.GetOrdinal("DisplayName")
            _EmailAddress = GartaNiaDB.SQLDataReader.GetOrdinal("EmailAddress")

        End Sub

        Public ReadOnly Property ConsultantId() As Integer
            Get
                Return GartaNiaDB.GetInteger(_ConsultantId)
            End Get
        End Property

        Public ReadOnly Property Account() As String
            Get
                Return GartaNiaDB.GetString(_Account)
            End Get
        End Property
        Public ReadOnly Property DisplayName() As String
            Get
                Return GartaNiaDB.GetString(_DisplayName)
            End Get
        End Property
        Public ReadOnly Property EmailAddress() As String
            Get
                Return GartaNiaDB.GetString(_EmailAddress)
            End Get
        End Property

    End Class

End Class
End Namespace
