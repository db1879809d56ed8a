' Stores and reads SMS confirmation records in SQL Server through stored procedures, overriding
' the web provider's delete, save and three load operations. Each operation builds its own
' SqlConnection from the database provider's connection string and keeps it open only for that
' call. The three loads share one pattern. A private _DR function opens the connection and returns
' a SqlDataReader created with CommandBehavior.CloseConnection. A private nested wrapper resolves
' column ordinals and exposes typed properties. A FillProperties overload then copies the eight
' values into a new model object. Because the connection lives as long as the reader, each load
' closes its wrapper in a Finally block.
Imports Microsoft.Data.SqlClient

Namespace Model.Providers.Database.Web
''' <summary>
''' Provider implementation for SQL Server, built with a database provider whose connection string
''' every method uses.
''' </summary>
Public Class SmsConfirmation
    Inherits Providers.Web.SmsConfirmation

    Public Sub New(ByVal provider As Providers.Database.Provider)
        MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' Narrows the inherited Provider to the database provider type. The constructor only accepts
    ''' that type, so the DirectCast matches what was passed in.
    ''' </summary>
    Private ReadOnly Property DatabaseProvider() As Providers.Database.Provider
        Get
            Return DirectCast(Provider, Providers.Database.Provider)
        End Get
    End Property


    ''' <summary>
    ''' Removes confirmations for the given user and account through SmsConfirmation_Delete. No row
    ''' count is checked, so deleting nothing raises no error.
    ''' </summary>
    Public Overrides Sub Delete(ByVal userId As Integer, account As String)
        Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
        Dim cmd As New SqlCommand("SmsConfirmation_Delete", connection)
        cmd.Parameters.Add("@UserId", SqlDbType.Int).Value = userId
        cmd.Parameters.Add("@Account", SqlDbType.NVarChar).Value = account
        cmd.CommandType = CommandType.StoredProcedure

        ' Open sits outside the Try, so if opening fails there is nothing to close. Once the
        ' connection is open, Finally closes it even when the procedure raises an error.
        connection.Open()
        Try
            cmd.ExecuteNonQuery()
        Finally
            connection.Close()
        End Try
    End Sub

    Public Overrides Function Save(ByVal smsConfirmation As GartaNia.Fundamentals.Model.Web.SmsConfirmation) As Integer
        Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
        Dim sc As New SqlCommand("SmsConfirmation_Save", connection)
        With sc.Parameters
            .Add("@ConfirmationId", SqlDbType.Int).Value = smsConfirmation.SmsConfirmationId
            .Add("@PinCode", SqlDbType.NVarChar).Value = smsConfirmation.PinCode
            .Add("@UserId", SqlDbType.Int).Value = smsConfirmation.UserId
            .Add("@Account", SqlDbType.NVarChar).Value = smsConfirmation.Account
            .Add("@IpAddress", SqlDbType.NVarChar).Value = smsConfirmation.IpAddress
            ' Receives the procedure's RETURN value. SQL Server returns 0 from a procedure that
            ' ends without an explicit RETURN.
            .Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
        End With
        sc.CommandType = CommandType.StoredProcedure

        connection.Open()
        Try
            sc.ExecuteNonQuery()
        Finally
            connection.Close()
        End Try
        ' set new Id created by Database into object
        smsConfirmation.SmsConfirmationId = CInt(sc.Parameters("@ReturnId").Value)
        connection.Dispose()
        ' The return-value parameter is filled once ExecuteNonQuery completes, so reading it after
        ' Close works. For example, if the procedure returns 57, the passed object now has
        ' SmsConfirmationId 57 and 57 is also returned.
        Return smsConfirmation.SmsConfirmationId
    End Function

    ''' <summary>
    ''' Finds the confirmation for a user id and pin, reading only the first row. It returns Nothing
    ''' when no row matches and also when anything in the lookup throws, because every exception is
    ''' caught and dropped. Callers cannot tell those two cases apart.
    ''' </summary>
    Public Overrides Function LoadByPin(ByVal userId As Integer, ByVal pinCode As String) As GartaNia.Fundamentals.Model.Web.SmsConfirmation
        Dim result As GartaNia.Fundamentals.Model.Web.SmsConfirmation = Nothing
        Dim dr As SmsConfirmationLoadByPin = Nothing

        Try
            ' The _DR helper opens the connection. Wrapping its reader here places it under the
            ' Finally below, which closes the reader and, through CloseConnection, the connection.
            dr = New SmsConfirmationLoadByPin(SmsConfirmationLoadByPin_DR(userId, pinCode))

            If dr.Read() Then
                result = New GartaNia.Fundamentals.Model.Web.SmsConfirmation(DatabaseProvider)
                FillProperties(result, dr)
            End If

        Catch ex As Exception
            ' NOT LOGGED. Called when Sms not found even when sms was correct. Sounds like attack.
        Finally
            ' dr stays Nothing if the helper threw before returning a reader, and then there is
            ' nothing to close.
            If dr IsNot Nothing Then
                dr.Close()
            End If

        End Try

        Return result

    End Function

    ''' <summary>
    ''' Copies the current row's eight column values into the model. One overload exists for each
    ''' nested wrapper class, since each wrapper is its own type.
    ''' </summary>
    Private Sub FillProperties(ByVal ObjectData As GartaNia.Fundamentals.Model.Web.SmsConfirmation, ByVal dr As SmsConfirmationLoadByPin)
        ObjectData.SmsConfirmationId = dr.SmsConfirmationId
        ObjectData.UserId = dr.UserId
        ObjectData.PinCode = dr.PinCode
        ObjectData.Created = dr.Created
        ObjectData.LastTried = dr.LastTried
        ObjectData.TryCount = dr.TryCount
        ObjectData.Account = dr.Account
        ObjectData.IpAddress = dr.IpAddress
    End Sub

    ''' <summary>
    ''' Returns an open reader that owns the connection: with CommandBehavior.CloseConnection,
    ''' closing the reader closes the connection. If ExecuteReader throws, no reader exists to do
    ''' that, so the Catch closes the connection itself and rethrows to LoadByPin.
    ''' </summary>
    Private Function SmsConfirmationLoadByPin_DR(ByVal userId As Integer, ByVal pinCode As String) As SqlDataReader
        Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
        Dim sc As New SqlCommand("SmsConfirmation_LoadByPin", connection) With
            {
                .CommandType = CommandType.StoredProcedure
            }
        With sc.Parameters
            .Add("@PinCode", SqlDbType.NVarChar).Value = pinCode
            .Add("@UserId", SqlDbType.Int).Value = userId
        End With

        connection.Open()
        Try
            Return sc.ExecuteReader(CommandBehavior.CloseConnection)
        Catch
            connection.Close()
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Typed view over the SmsConfirmation_LoadByPin result set.
    ''' </summary>
    Private Class SmsConfirmationLoadByPin
        Inherits Providers.Database.Provider.StoredProcedureWrapperBase
        Public Sub New(ByVal dataReader As SqlDataReader)
            MyBase.New(dataReader)
        End Sub

        ''' <summary>
        ''' These fields hold column ordinals, not values, which is why they are Integer even for
        ''' the string and date columns.
        ''' </summary>
        Private _SmsConfirmationId As Integer
        Private _UserId As Integer
        Private _PinCode As Integer
        Private _Created As Integer
        Private _TryCount As Integer
        Private _LastTried As Integer
        Private _Account As Integer
        Private _IpAddress As Integer


        ''' <summary>
        ''' Looks up each column position by name, so the names must match the procedure's result
        ''' set. SqlDataReader.GetOrdinal throws IndexOutOfRangeException for a missing name, and
        ''' the lookup order does not matter.
        ''' </summary>
        Protected Overrides Sub GetOrdinal()
            _SmsConfirmationId = GartaNiaDB.SQLDataReader.GetOrdinal("ConfirmationId")
            _UserId = GartaNiaDB.SQLDataReader.GetOrdinal("UserId")
            _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
            _PinCode = GartaNiaDB.SQLDataReader.GetOrdinal("PinCode")
            _TryCount = GartaNiaDB.SQLDataReader.GetOrdinal("TryCount")
            _LastTried = GartaNiaDB.SQLDataReader.GetOrdinal("LastTried")
            _Account = GartaNiaDB.SQLDataReader.GetOrdinal("Account")
            _IpAddress = GartaNiaDB.SQLDataReader.GetOrdinal("IpAddress")
        End Sub

        ''' <summary>
        ''' The result column ConfirmationId is exposed here under the name SmsConfirmationId.
        ''' </summary>
        Public ReadOnly Property SmsConfirmationId() As Integer
            Get
                Return GartaNiaDB.GetInteger(_SmsConfirmationId)
            End Get
        End Property

        Public ReadOnly Property UserId() As Integer
            Get
                Return GartaNiaDB.GetInteger(_UserId)
            End Get
        End Property

        ''' <summary>
        ''' _PinCode is the ordinal of the PinCode column, and the value comes back as a String.
        ''' </summary>
        Public ReadOnly Property PinCode() As String
            Get
                Return GartaNiaDB.GetString(_PinCode)
            End Get
        End Property

        Public ReadOnly Property Created() As Date
            Get
                Return GartaNiaDB.GetDateTime(_Created)
            End Get
        End Property


        Public ReadOnly Property TryCount() As Integer
            Get
                Return GartaNiaDB.GetInteger(_TryCount)
            End Get
        End Property

        Public ReadOnly Property LastTried() As Date
            Get
                Return GartaNiaDB.GetDateTime(_LastTried)
            End Get
        End Property

        Public ReadOnly Property Account() As String
            Get
                Return GartaNiaDB.GetString(_Account)
            End Get
        End Property

        Public ReadOnly Property IpAddress() As String
            Get
                Return GartaNiaDB.GetString(_IpAddress)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Reads every row of SmsConfirmation_LoadAll into a list, and an empty result gives an empty
    ''' list. There is no Catch here, unlike the pin lookups, so database errors reach the caller.
    ''' Finally still closes the reader.
    ''' </summary>
    Public Overrides Function LoadAll() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.SmsConfirmation)
        Dim result = New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.SmsConfirmation)
        Dim dr As SmsConfirmationLoadAll = Nothing

        Try
            dr = New SmsConfirmationLoadAll(SmsConfirmationLoadAll_DR())
            While dr.Read()
                ' A new model object is created for each row, so list entries never share state.
                Dim obj = New GartaNia.Fundamentals.Model.Web.SmsConfirmation(DatabaseProvider)
                FillProperties(obj, dr)
                result.Add(obj)
            End While
        Finally
            If dr IsNot Nothing Then
                dr.Close()
            End If
        End Try

        Return result
    End Function

    ''' <summary>
    ''' Same copy as the LoadByPin overload, bound to the LoadAll wrapper type.
    ''' </summary>
    Private Sub FillProperties(ByVal ObjectData As GartaNia.Fundamentals.Model.Web.SmsConfirmation, ByVal dr As SmsConfirmationLoadAll)
        ObjectData.SmsConfirmationId = dr.SmsConfirmationId
        ObjectData.UserId = dr.UserId
        ObjectData.PinCode = dr.PinCode
        ObjectData.Created = dr.Created
        ObjectData.LastTried = dr.LastTried
        ObjectData.TryCount = dr.TryCount
        ObjectData.Account = dr.Account
        ObjectData.IpAddress = dr.IpAddress
    End Sub

    ''' <summary>
    ''' Connection ownership passes to the returned reader through CloseConnection. The caller must
    ''' close the reader to release the connection.
    ''' </summary>
    Private Function SmsConfirmationLoadAll_DR() As SqlDataReader
        Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
        Dim sc As New SqlCommand("SmsConfirmation_LoadAll", connection)
        sc.CommandType = CommandType.StoredProcedure

        connection.Open()

        Return sc.ExecuteReader(CommandBehavior.CloseConnection)
    End Function

    ''' <summary>
    ''' Typed view over the SmsConfirmation_LoadAll result set, with the same ordinal-caching scheme
    ''' as the LoadByPin wrapper.
    ''' </summary>
    Private Class SmsConfirmationLoadAll
        Inherits Providers.Database.Provider.StoredProcedureWrapperBase

        Public Sub New(ByVal dataReader As SqlDataReader)
            MyBase.New(dataReader)
        End Sub

        Private _SmsConfirmationId As Integer
        Private _UserId As Integer
        Private _PinCode As Integer
        Private _Created As Integer
        Private _TryCount As Integer
        Private _LastTried As Integer
        Private _Account As Integer
        Private _IpAddress As Integer


        ''' <summary>
        ''' This copy of the column names must stay in step with the columns SmsConfirmation_LoadAll
        ''' returns, separately from the other wrappers.
        ''' </summary>
        Protected Overrides Sub GetOrdinal()
            _SmsConfirmationId = GartaNiaDB.SQLDataReader.GetOrdinal("ConfirmationId")
            _UserId = GartaNiaDB.SQLDataReader.GetOrdinal("UserId")
            _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
            _PinCode = GartaNiaDB.SQLDataReader.GetOrdinal("PinCode")
            _TryCount = GartaNiaDB.SQLDataReader.GetOrdinal("TryCount")
            _LastTried = GartaNiaDB.SQLDataReader.GetOrdinal("LastTried")
            _Account = GartaNiaDB.SQLDataReader.GetOrdinal("Account")
            _IpAddress = GartaNiaDB.SQLDataReader.GetOrdinal("IpAddress")
        End Sub

        Public ReadOnly Property SmsConfirmationId() As Integer
            Get
                Return GartaNiaDB.GetInteger(_SmsConfirmationId)
            End Get
        End Property

        Public ReadOnly Property UserId() As Integer
            Get
                Return GartaNiaDB.GetInteger(_UserId)
            End Get
        End Property

        Public ReadOnly Property PinCode() As String
            Get
                Return GartaNiaDB.GetString(_PinCode)
            End Get
        End Property

        Public ReadOnly Property Created() As Date
            Get
                Return GartaNiaDB.GetDateTime(_Created)
            End Get
        End Property


        Public ReadOnly Property TryCount() As Integer
            Get
                Return GartaNiaDB.GetInteger(_TryCount)
            End Get
        End Property

        Public ReadOnly Property LastTried() As Date
            Get
                Return GartaNiaDB.GetDateTime(_LastTried)
            End Get
        End Property

        Public ReadOnly Property Account() As String
            Get
                Return GartaNiaDB.GetString(_Account)
            End Get
        End Property

        Public ReadOnly Property IpAddress() As String
            Get
                Return GartaNiaDB.GetString(_IpAddress)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Works like LoadByPin but matches on account and pin instead of user id. Any exception is
    ''' again swallowed and the result stays Nothing.
    ''' </summary>
    Public Overrides Function LoadByPinAndAccount(ByVal account As String, ByVal pinCode As String) As GartaNia.Fundamentals.Model.Web.SmsConfirmation
        Dim result As GartaNia.Fundamentals.Model.Web.SmsConfirmation = Nothing
        Dim dr As SmsConfirmationLoadByPinAndAccount = Nothing

        Try
            ' If the helper throws before returning, dr is still Nothing and the Finally skips
            ' closing.
            dr = New SmsConfirmationLoadByPinAndAccount(SmsConfirmationLoadByPinAndAccount_DR(account, pinCode))

            If dr.Read() Then
                result = New GartaNia.Fundamentals.Model.Web.SmsConfirmation(DatabaseProvider)
                FillProperties(result, dr)
            End If

        Catch ex As Exception
            ' NOT LOGGED. Called when Sms not found even when sms was correct. Sounds like attack.
        Finally
            If dr IsNot Nothing Then
                dr.Close()
            End If

        End Try

        Return result

    End Function

    ''' <summary>
    ''' Same eight-field copy, bound to the LoadByPinAndAccount wrapper type.
    ''' </summary>
    Private Sub FillProperties(ByVal ObjectData As GartaNia.Fundamentals.Model.Web.SmsConfirmation, ByVal dr As SmsConfirmationLoadByPinAndAccount)
        ObjectData.SmsConfirmationId = dr.SmsConfirmationId
        ObjectData.UserId = dr.UserId
        ObjectData.PinCode = dr.PinCode
        ObjectData.Created = dr.Created
        ObjectData.LastTried = dr.LastTried
        ObjectData.TryCount = dr.TryCount
        ObjectData.Account = dr.Account
        ObjectData.IpAddress = dr.IpAddress
    End Sub

    ''' <summary>
    ''' Opens the connection before ExecuteReader and hands it to the reader through
    ''' CloseConnection. LoadByPinAndAccount closes it by closing the wrapper.
    ''' </summary>
    Private Function SmsConfirmationLoadByPinAndAccount_DR(ByVal account As String, ByVal pinCode As String) As SqlDataReader
        Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
        Dim sc As New SqlCommand("SmsConfirmation_LoadByPinAndAccount", connection) With
            {
                .CommandType = CommandType.StoredProcedure
            }
        With sc.Parameters
            .Add("@PinCode", SqlDbType.NVarChar).Value = pinCode
            .Add("@Account", SqlDbType.NVarChar).Value = account
        End With

        connection.Open()
        Return sc.ExecuteReader(CommandBehavior.CloseConnection)
    End Function

    ''' <summary>
    ''' Typed view over the SmsConfirmation_LoadByPinAndAccount result set, using the same column
    ''' names as the other two wrappers.
    ''' </summary>
    Private Class SmsConfirmationLoadByPinAndAccount
        Inherits Providers.Database.Provider.StoredProcedureWrapperBase
        Public Sub New(ByVal dataReader As SqlDataReader)
            MyBase.New(dataReader)
        End Sub

        Private _SmsConfirmationId As Integer
        Private _UserId As Integer
        Private _PinCode As Integer
        Private _Created As Integer
        Private _TryCount As Integer
        Private _LastTried As Integer
        Private _Account As Integer
        Private _IpAddress As Integer


        ''' <summary>
        ''' Resolves the same eight ordinals by name for this procedure's result set.
        ''' </summary>
        Protected Overrides Sub GetOrdinal()
            _SmsConfirmationId = GartaNiaDB.SQLDataReader.GetOrdinal("ConfirmationId")
            _UserId = GartaNiaDB.SQLDataReader.GetOrdinal("UserId")
            _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
            _PinCode = GartaNiaDB.SQLDataReader.GetOrdinal("PinCode")
            _TryCount = GartaNiaDB.SQLDataReader.GetOrdinal("TryCount")
            _LastTried = GartaNiaDB.SQLDataReader.GetOrdinal("LastTried")
            _Account = GartaNiaDB.SQLDataReader.GetOrdinal("Account")
            _IpAddress = GartaNiaDB.SQLDataReader.GetOrdinal("IpAddress")
        End Sub

        Public ReadOnly Property SmsConfirmationId() As Integer
            Get
                Return GartaNiaDB.GetInteger(_SmsConfirmationId)
            End Get
        End Property

        Public ReadOnly Property UserId() As Integer
            Get
                Return GartaNiaDB.GetInteger(_UserId)
            End Get
        End Property

        Public ReadOnly Property PinCode() As String
            Get
                Return GartaNiaDB.GetString(_PinCode)
            End Get
        End Property

        Public ReadOnly Property Created() As Date
            Get
                Return GartaNiaDB.GetDateTime(_Created)
            End Get
        End Property


        Public ReadOnly Property TryCount() As Integer
            Get
                Return GartaNiaDB.GetInteger(_TryCount)
            End Get
        End Property

        Public ReadOnly Property LastTried() As Date
            Get
                Return GartaNiaDB.GetDateTime(_LastTried)
            End Get
        End Property

        Public ReadOnly Property Account() As String
            Get
                Return GartaNiaDB.GetString(_Account)
            End Get
        End Property

        ''' <summary>
        ''' Each property reads through GartaNiaDB with the ordinal that GetOrdinal stored, so no
        ''' name lookup happens for each row.
        ''' </summary>
        Public ReadOnly Property IpAddress() As String
            Get
                Return GartaNiaDB.GetString(_IpAddress)
            End Get
        End Property
    End Class
End Class
End Namespace
