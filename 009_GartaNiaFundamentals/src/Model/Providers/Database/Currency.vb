' Reads and writes currency records in SQL Server through stored procedures, one procedure per
' operation. Each public method opens its own connection from DatabaseProvider.ConnectionString,
' runs a single command and closes the connection before returning or throwing. LoadAll and
' LoadById wrap the returned SqlDataReader in the nested CurrencyLoadAll class and copy each row
' into a new Model.Currency.Currency through FillProperties. Save, CodeExists and CheckCode return
' nothing from rows; they read the procedure's RETURN value through a ReturnValue parameter after
' the command finishes.
Imports Microsoft.Data.SqlClient
Imports GartaNia.Fundamentals.Model.Currency

Namespace Model.Providers.Database

    ''' <summary>
    ''' Every Model.Currency.Currency this class creates is constructed with DatabaseProvider, the
    ''' same provider instance this object was built with.
    ''' </summary>
    Public Class Currency
        Inherits Fundamentals.Model.Providers.Currency

        ''' <summary>
        ''' Only a Database.Provider is accepted here, which is what lets DatabaseProvider treat the
        ''' stored base Provider as that type.
        ''' </summary>
        Public Sub New(ByVal provider As Database.Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' Narrows the base class's Provider to Database.Provider so ConnectionString can be
        ''' reached; every method below builds its connection from it.
        ''' </summary>
        Private ReadOnly Property DatabaseProvider() As Database.Provider
            Get
                Return Me.Provider
            End Get
        End Property

        Public Overrides Sub Delete(ByVal currencyId As Integer)

            Dim oConn As New SqlConnection(DatabaseProvider.ConnectionString)
            Try
                Dim oCmd As New SqlCommand("Currency_Delete", oConn)

                oCmd.Parameters.Add("@CurrencyId", SqlDbType.Int).Value = currencyId

                oCmd.CommandType = CommandType.StoredProcedure
                ' The connection is opened only after the command and its parameter are set up, so
                ' a failure while building the command leaves nothing open, and the Close in
                ' Finally has no effect on a connection that never opened.
                oConn.Open()

                oCmd.ExecuteNonQuery()

            Finally
                If Not oConn Is Nothing Then
                    oConn.Close()
                End If
            End Try

        End Sub

        Public Overrides Sub Disable(ByVal currencyId As Integer)

            ' Same steps as Delete, differing only in the procedure name; the record is identified
            ' by id alone, and what disabling changes is decided inside Currency_Disable.
            Dim oConn As New SqlConnection(DatabaseProvider.ConnectionString)
            Try
                Dim oCmd As New SqlCommand("Currency_Disable", oConn)

                oCmd.Parameters.Add("@CurrencyId", SqlDbType.Int).Value = currencyId

                oCmd.CommandType = CommandType.StoredProcedure
                oConn.Open()

                oCmd.ExecuteNonQuery()

            Finally
                If Not oConn Is Nothing Then
                    oConn.Close()
                End If
            End Try

        End Sub


        ''' <summary>
        ''' ActualRate and HasCurrencyRate are only read here. Save sends neither, so this class
        ''' never writes them back.
        ''' </summary>
        Private Sub FillProperties(ByVal objectData As Model.Currency.Currency, ByVal dr As CurrencyLoadAll)

            ' Copies the row the wrapper is currently positioned on, so it must be called only
            ' after Read has returned True.
            objectData.CurrencyId = dr.CurrencyId
            objectData.CurrencyCode = dr.CurrencyCode
            objectData.CurrencyName = dr.CurrencyName
            objectData.Disabled = dr.Disabled
            objectData.SynchronizeIdentifier = dr.SynchronizeIdentifier
            objectData.SynchronizeSource = dr.SynchronizeSource
            objectData.IsQuoteCurrency = dr.IsQuoteCurrency
            objectData.ActualRate = dr.ActualRate
            objectData.HasCurrencyRate = dr.HasCurrencyRate
        End Sub

        ''' <summary>
        ''' Returns with the connection still open. It closes when the reader wrapping this result
        ''' is closed, because of CloseConnection.
        ''' </summary>
        Private Function CurrencyLoadAll_DR() As SqlDataReader
            Dim oConn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim oCmd As New SqlCommand("Currency_LoadAll", oConn)
            oCmd.CommandType = CommandType.StoredProcedure
            ' Open sits before the Try, so a failed Open throws straight to the caller; the Catch
            ' only covers ExecuteReader failing, where no reader exists yet to close the
            ' connection.
            oConn.Open()

            Try
                CurrencyLoadAll_DR = oCmd.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                oConn.Close()
                Throw
            End Try
        End Function

        Public Overrides Function LoadAll() As GartaNiaObjectList(Of Model.Currency.Currency)
            ' An empty result set leaves this list empty, so LoadAll returns an empty list rather
            ' than Nothing.
            Dim ret As New GartaNiaObjectList(Of Model.Currency.Currency)

            Dim currencyReader As CurrencyLoadAll

            Try
                ' If CurrencyLoadAll_DR throws, currencyReader stays Nothing and Finally skips
                ' Close; the connection was already closed by that function's Catch.
                currencyReader = New CurrencyLoadAll(CurrencyLoadAll_DR())

                Do While currencyReader.Read
                    ' A new object is created on every pass, so each list entry is a separate
                    ' instance filled from its own row.
                    Dim currencyItem As New Model.Currency.Currency(DatabaseProvider)
                    FillProperties(currencyItem, currencyReader)

                    ret.Add(currencyItem)
                Loop
            Finally
                If Not currencyReader Is Nothing Then
                    ' Closing the wrapper ends the reader and, through CloseConnection, the
                    ' connection opened in CurrencyLoadAll_DR.
                    currencyReader.Close()
                End If
            End Try

            Return ret
        End Function

        ''' <summary>
        ''' Returns Nothing when Currency_LoadById yields no row, and only the first row is read
        ''' when there are more.
        ''' </summary>
        Public Overrides Function LoadById(ByVal accountId As Integer) As Model.Currency.Currency
            Dim ret As Model.Currency.Currency

            Dim oConn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim oCmd As New SqlCommand("Currency_LoadById", oConn)

            oCmd.Parameters.Add("@CurrencyId", SqlDbType.Int).Value = accountId
            oCmd.CommandType = CommandType.StoredProcedure

            Dim currencyReader As CurrencyLoadAll

            Try
                oConn.Open()

                ' Reuses the CurrencyLoadAll wrapper, so Currency_LoadById must return the same nine
                ' columns as Currency_LoadAll.
                currencyReader = New CurrencyLoadAll(oCmd.ExecuteReader(CommandBehavior.CloseConnection))
                ' When Read returns False, ret is never assigned and the function returns Nothing.
                If currencyReader.Read Then
                    ret = New Model.Currency.Currency(DatabaseProvider)
                    FillProperties(ret, currencyReader)
                End If
            Finally
                If Not currencyReader Is Nothing Then
                    currencyReader.Close()
                End If
                ' This second Close covers the case where Open succeeded but ExecuteReader threw,
                ' leaving no reader to close the connection; after a normal reader close it has no
                ' further effect.
                oConn.Close()
            End Try

            Return ret
        End Function

        ''' <summary>
        ''' Returns the procedure's return value, which callers use as the currency id.
        ''' </summary>
        Public Overrides Function Save(ByVal currency As Model.Currency.Currency) As Integer
            Dim ret As Integer = 0

            Dim oConn As New SqlConnection(DatabaseProvider.ConnectionString)

            Try
                Dim oCmd As New SqlCommand("Currency_Save", oConn)

                ' The id is sent exactly as the object holds it; how Currency_Save treats that
                ' value is decided by the procedure.
                oCmd.Parameters.Add("@CurrencyId", SqlDbType.Int).Value = currency.CurrencyId
                ' With no explicit size, the parameter length is taken from the value being sent.
                oCmd.Parameters.Add("@CurrencyCode", SqlDbType.NVarChar).Value = currency.CurrencyCode
                oCmd.Parameters.Add("@CurrencyName", SqlDbType.NVarChar).Value = currency.CurrencyName
                oCmd.Parameters.Add("@Disabled", SqlDbType.Bit).Value = currency.Disabled
                oCmd.Parameters.Add("@SynchronizeSource", SqlDbType.Int).Value = currency.SynchronizeSource
                oCmd.Parameters.Add("@SynchronizeIdentifier", SqlDbType.NVarChar).Value = currency.SynchronizeIdentifier
                oCmd.Parameters.Add("@IsQuoteCurrency", SqlDbType.Bit).Value = currency.IsQuoteCurrency
                ' The name of a ReturnValue parameter is not passed to the procedure; it only
                ' labels where the RETURN value is stored, and the same name is used to read it
                ' back.
                oCmd.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue

                oCmd.CommandType = CommandType.StoredProcedure
                oConn.Open()

                oCmd.ExecuteNonQuery()
                ' The return value is filled only once execution completes, which is why it is
                ' read after ExecuteNonQuery; if the procedure ends with RETURN 42, Save returns
                ' 42.
                ret = oCmd.Parameters("@ReturnId").Value

            Finally
                If Not oConn Is Nothing Then
                    oConn.Close()
                End If
            End Try

            Return ret
        End Function

        ''' <summary>
        ''' The int return value converts to Boolean, so 0 gives False and any other value gives
        ''' True.
        ''' </summary>
        Public Overrides Function CodeExists(ByVal currencyCode As String) As Boolean
            Dim ret As Boolean = False

            Dim oConn As New SqlConnection(DatabaseProvider.ConnectionString)

            Try
                Dim oCmd As New SqlCommand("Currency_CodeExists", oConn)

                oCmd.Parameters.Add("@CurrencyCode", SqlDbType.NVarChar).Value = currencyCode
                ' Same return-value pattern as Save. If Open or ExecuteNonQuery throws, the
                ' exception propagates after Finally closes the connection, so the False default
                ' is never returned in that case.
                oCmd.Parameters.Add("@Exists", SqlDbType.Int).Direction = ParameterDirection.ReturnValue

                oCmd.CommandType = CommandType.StoredProcedure
                oConn.Open()

                oCmd.ExecuteNonQuery()
                ret = oCmd.Parameters("@Exists").Value

            Finally
                If Not oConn Is Nothing Then
                    oConn.Close()
                End If
            End Try

            Return ret
        End Function

        ''' <summary>
        ''' Sends both the id and the code to Currency_CheckCode and returns the procedure's return
        ''' value read as Boolean.
        ''' </summary>
        Public Overrides Function CheckCode(ByVal currencyId As Integer, ByVal currencyCode As String) As Boolean
            Dim oConn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim oCmd As New SqlCommand("Currency_CheckCode", oConn)

            Dim ret As Boolean

            Try
                oCmd.Parameters.Add("@currencyId", SqlDbType.Int).Value = currencyId
                ' Size 3 cuts longer input before it reaches the procedure, so "EURO" is sent as
                ' "EUR" and checked as that code.
                oCmd.Parameters.Add("@currencyCode", SqlDbType.NVarChar, 3).Value = currencyCode
                ' Like @ReturnId in Save, this is a ReturnValue parameter whose name only labels
                ' the slot, and it is read at the Return below once the command has run.
                oCmd.Parameters.Add("@ReturnResult", SqlDbType.Bit).Direction = ParameterDirection.ReturnValue

                oCmd.CommandType = CommandType.StoredProcedure
                oConn.Open()

                oCmd.ExecuteNonQuery()

                ret = oCmd.Parameters("@ReturnResult").Value
                ' Returning inside Try still runs Finally, so the connection is closed before the
                ' result reaches the caller.
                Return ret
            Finally
                oConn.Close()
            End Try
        End Function

#Region "class CurrencyWrapper"

        ''' <summary>
        ''' Maps the columns shared by Currency_LoadAll and Currency_LoadById. Ordinals are fetched
        ''' once by name in GetOrdinal.
        ''' </summary>
        Private Class CurrencyLoadAll
            Inherits GartaNia.Fundamentals.Model.Providers.Database.Provider.StoredProcedureWrapperBase

            ''' <summary>
            ''' Takes a reader from either load path: LoadAll passes the one opened by
            ''' CurrencyLoadAll_DR, and LoadById passes its own.
            ''' </summary>
            Public Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' Each field holds a column position in the result set, not a column value; the
            ''' properties below use these positions to read the current row.
            ''' </summary>
            Private _CurrencyId,
                    _CurrencyCode,
                    _CurrencyName,
                    _Disabled,
                    _SynchronizeSource,
                    _SynchronizeIdentifier,
                    _IsQuoteCurrency,
                    _ActualRate,
                    _HasCurrencyRate As Integer

            ''' <summary>
            ''' Columns are found by name, so their order in the procedure's output does not matter.
            ''' For example, if CurrencyName came first, _CurrencyName would be 0 and CurrencyName
            ''' would still read the right column. All nine names must appear in the result of both
            ''' procedures.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _CurrencyId = GartaNiaDB.SQLDataReader.GetOrdinal("CurrencyId")
                _CurrencyCode = GartaNiaDB.SQLDataReader.GetOrdinal("CurrencyCode")
                _CurrencyName = GartaNiaDB.SQLDataReader.GetOrdinal("CurrencyName")
                _Disabled = GartaNiaDB.SQLDataReader.GetOrdinal("Disabled")

                _SynchronizeSource = GartaNiaDB.SQLDataReader.GetOrdinal("SynchronizeSource")
                _SynchronizeIdentifier = GartaNiaDB.SQLDataReader.GetOrdinal("SynchronizeIdentifier")
                _IsQuoteCurrency = GartaNiaDB.SQLDataReader.GetOrdinal("IsQuoteCurrency")

                _ActualRate = GartaNiaDB.SQLDataReader.GetOrdinal("ActualRate")
                _HasCurrencyRate = GartaNiaDB.SQLDataReader.GetOrdinal("HasCurrencyRate")

            End Sub

            ''' <summary>
            ''' Like every property below, this reads the current row at a position cached by
            ''' GetOrdinal, so it gives a meaningful value only after Read has returned True.
            ''' </summary>
            Public ReadOnly Property CurrencyId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_CurrencyId)
                End Get
            End Property
            Public ReadOnly Property CurrencyCode() As String
                Get
                    Return GartaNiaDB.GetString(_CurrencyCode)
                End Get
            End Property
            Public ReadOnly Property CurrencyName() As String
                Get
                    Return GartaNiaDB.GetString(_CurrencyName)
                End Get
            End Property
            Public ReadOnly Property Disabled() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_Disabled)
                End Get
            End Property
            Public ReadOnly Property SynchronizeSource() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_SynchronizeSource)
                End Get
            End Property
            Public ReadOnly Property SynchronizeIdentifier() As String
                Get
                    Return GartaNiaDB.GetString(_SynchronizeIdentifier)
                End Get
            End Property
            Public ReadOnly Property IsQuoteCurrency() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_IsQuoteCurrency)
                End Get
            End Property
            Public ReadOnly Property ActualRate() As Decimal
                Get
                    Return GartaNiaDB.GetDecimal(_ActualRate)
                End Get
            End Property
            Public ReadOnly Property HasCurrencyRate() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_HasCurrencyRate)
                End Get
            End Property
        End Class
#End Region
    End Class
End Namespace
