' Moves customer records between SQL Server stored procedures and the license-manager Customer
' model, as the database-backed form of the customer provider. Each read follows the same chain: a
' private function ending in _DR opens a connection and returns a reader for one named procedure,
' a private nested wrapper resolves that result set's column ordinals and exposes typed values,
' and a public method turns each row into a model object. The readers are opened with
' CloseConnection, so the connection lives as long as the reader, and each public read method
' closes its wrapper in a Finally block. Save and CheckName instead run a procedure directly and
' read back its integer return value.
Imports Microsoft.Data.SqlClient

Imports GartaNia
Imports GartaNiaDB
Imports GartaNia.Fundamentals.Model.LicenseManager
Imports GartaNia.Fundamentals.PseudoTuples

Namespace Model.Providers.Database

    ''' <summary>
    ''' Database implementation of the customer provider; every public member overrides a base
    ''' member and works through the connection string of the provider handed to the constructor.
    ''' </summary>
    Public Class Customer
        Inherits Providers.Customer

        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub


        ''' <summary>
        ''' Returns the inherited Provider typed as this namespace's Provider, so its
        ''' ConnectionString can be read and each created model object can be bound to the same
        ''' provider instance.
        ''' </summary>
        Private ReadOnly Property DatabaseProvider() As Provider
            Get
                Return Me.Provider
            End Get
        End Property

#Region "LoadAll"
        ''' <summary>
        ''' Returns every row of Customer_LoadAll as a model object, in the order the procedure
        ''' returns them; an empty result set gives an empty list, not Nothing.
        ''' </summary>
        Public Overrides Function LoadAll() As GartaNiaObjectList(Of Model.LicenseManager.Customer)
            Dim result As New GartaNiaObjectList(Of Model.LicenseManager.Customer)

            ' Left as Nothing until the wrapper is built, so if opening the connection or running
            ' the procedure throws, the Finally check skips Close.
            Dim dr As CustomerLoadAll
            Try
                dr = New CustomerLoadAll(CustomerLoadAll_DR)
                Do While dr.Read
                    ' Each customer is given the same database provider, so any later work the
                    ' model object does goes against the same database.
                    Dim itemObject As New Model.LicenseManager.Customer(DatabaseProvider)
                    FillProperties(itemObject, dr)

                    result.Add(itemObject)
                Loop
            Finally
                If dr IsNot Nothing Then dr.Close()
            End Try
            Return result
        End Function

        ''' <summary>
        ''' One of three FillProperties overloads; the compiler picks this one because the second
        ''' argument is a CustomerLoadAll wrapper, which is the only one that carries BlockText.
        ''' </summary>
        Private Sub FillProperties(ObjectData As Model.LicenseManager.Customer, dr As CustomerLoadAll)
            ObjectData.CustomerId = dr.ID
            ObjectData.Name = dr.Name
            ObjectData.WebServers = dr.WebServers
            ObjectData.CreatedBy = dr.CreatedBy
            ObjectData.Created = dr.Created
            ' The stored integer is cast straight to the enum with no range check, so a value with
            ' no matching member still passes through as that number.
            ObjectData.Type = CType(dr.CustomerType, Model.LicenseManager.Customer.CustomerType)
            ObjectData.MaconomyAccount = dr.MaconomyAccount
            ObjectData.BlockText = dr.BlockText
            ObjectData.CountryId = dr.CountryId
        End Sub

        ''' <summary>
        ''' Typed view over the Customer_LoadAll result set; its property names match the columns
        ''' read in GetOrdinal.
        ''' </summary>
        Private Class CustomerLoadAll
            Inherits Provider.StoredProcedureWrapperBase

            ''' <summary>
            ''' These fields hold column positions in the result set, not column values; each
            ''' property below passes its position to a base getter.
            ''' </summary>
            Private _ID As Integer
            Private _Name As Integer
            Private _WebServers As Integer
            Private _CreatedBy As Integer
            Private _Created As Integer
            Private _CustomerType As Integer
            Private _MaconomyAccount As Integer
            Private _BlockText As Integer
            Private _CountryId As Integer

            Sub New(dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' Looks up each column by name once so the property getters read by index; if the
            ''' procedure stops returning one of these names, SqlDataReader.GetOrdinal throws
            ''' IndexOutOfRangeException.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _ID = SQLDataReader.GetOrdinal("ID")
                _Name = SQLDataReader.GetOrdinal("Name")
                _WebServers = SQLDataReader.GetOrdinal("WebServers")
                _CreatedBy = SQLDataReader.GetOrdinal("CreatedBy")
                _Created = SQLDataReader.GetOrdinal("Created")
                _CustomerType = SQLDataReader.GetOrdinal("CustomerType")
                _MaconomyAccount = SQLDataReader.GetOrdinal("MaconomyAccount")
                _BlockText = SQLDataReader.GetOrdinal("BlockText")
                _CountryId = SQLDataReader.GetOrdinal("CountryId")
            End Sub

            ReadOnly Property ID As Integer
                Get
                    Return GetInteger(_ID)
                End Get
            End Property

            ReadOnly Property Name As String
                Get
                    Return GetString(_Name)
                End Get
            End Property

            ReadOnly Property WebServers As Integer
                Get
                    Return GetInteger(_WebServers)
                End Get
            End Property

            ReadOnly Property CreatedBy As String
                Get
                    Return GetString(_CreatedBy)
                End Get
            End Property

            ReadOnly Property Created As DateTime
                Get
                    Return GetDateTime(_Created)
                End Get
            End Property

            ReadOnly Property CustomerType As Integer
                Get
                    Return GetInteger(_CustomerType)
                End Get
            End Property

            ReadOnly Property MaconomyAccount As String
                Get
                    Return GetString(_MaconomyAccount)
                End Get
            End Property

            ReadOnly Property BlockText As String
                Get
                    Return GetString(_BlockText)
                End Get
            End Property

            ReadOnly Property CountryId As Integer
                Get
                    Return GetInteger(_CountryId)
                End Get
            End Property

        End Class

        ''' <summary>
        ''' Opens a new connection and runs Customer_LoadAll with no parameters; the caller owns the
        ''' returned reader.
        ''' </summary>
        Private Function CustomerLoadAll_DR() As SqlDataReader
            Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cm As New SqlCommand("Customer_LoadAll", cn)

            cm.CommandType = CommandType.StoredProcedure

            cn.Open()
            ' CloseConnection ties the connection's life to the reader, since nothing else in this
            ' function keeps a handle to close it.
            Return cm.ExecuteReader(CommandBehavior.CloseConnection)
        End Function
#End Region

#Region "LoadCustomerById"
        ''' <summary>
        ''' Returns Nothing when the procedure yields no row, because result is assigned only inside
        ''' the If; if several rows come back, only the first is used.
        ''' </summary>
        Public Overrides Function LoadById(customerId As Integer) As Model.LicenseManager.Customer
            Dim result As Model.LicenseManager.Customer

            Dim dr As CustomerLoadById
            Try
                dr = New CustomerLoadById(CustomerLoadById_DR(customerId))
                If dr.Read Then
                    result = New Model.LicenseManager.Customer(DatabaseProvider)
                    FillProperties(result, dr)
                End If
            Finally
                If dr IsNot Nothing Then dr.Close()
            End Try
            Return result
        End Function

        ''' <summary>
        ''' Same mapping as the LoadAll overload except BlockText, which this result set does not
        ''' carry, so BlockText keeps whatever the new Customer object starts with.
        ''' </summary>
        Private Sub FillProperties(ObjectData As Model.LicenseManager.Customer, dr As CustomerLoadById)
            ObjectData.CustomerId = dr.ID
            ObjectData.Name = dr.Name
            ObjectData.WebServers = dr.WebServers
            ObjectData.CreatedBy = dr.CreatedBy
            ObjectData.Created = dr.Created
            ObjectData.Type = CType(dr.CustomerType, Model.LicenseManager.Customer.CustomerType)
            ObjectData.MaconomyAccount = dr.MaconomyAccount
            ObjectData.CountryId = dr.CountryId
        End Sub

        ''' <summary>
        ''' Typed view over the Customer_LoadById result set; it matches the LoadAll wrapper without
        ''' the BlockText column.
        ''' </summary>
        Private Class CustomerLoadById
            Inherits Provider.StoredProcedureWrapperBase

            Private _ID As Integer
            Private _Name As Integer
            Private _WebServers As Integer
            Private _CreatedBy As Integer
            Private _Created As Integer
            Private _CustomerType As Integer
            Private _MaconomyAccount As Integer
            Private _CountryId As Integer

            Sub New(dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' A missing column name here throws before any row is read, so a change to the
            ''' procedure's column list shows up on the first call.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _ID = SQLDataReader.GetOrdinal("ID")
                _Name = SQLDataReader.GetOrdinal("Name")
                _WebServers = SQLDataReader.GetOrdinal("WebServers")
                _CreatedBy = SQLDataReader.GetOrdinal("CreatedBy")
                _Created = SQLDataReader.GetOrdinal("Created")
                _CustomerType = SQLDataReader.GetOrdinal("CustomerType")
                _MaconomyAccount = SQLDataReader.GetOrdinal("MaconomyAccount")
                _CountryId = SQLDataReader.GetOrdinal("CountryId")
            End Sub

            ReadOnly Property ID As Integer
                Get
                    Return GetInteger(_ID)
                End Get
            End Property

            ReadOnly Property Name As String
                Get
                    Return GetString(_Name)
                End Get
            End Property

            ReadOnly Property WebServers As Integer
                Get
                    Return GetInteger(_WebServers)
                End Get
            End Property

            ReadOnly Property CreatedBy As String
                Get
                    Return GetString(_CreatedBy)
                End Get
            End Property

            ReadOnly Property Created As DateTime
                Get
                    Return GetDateTime(_Created)
                End Get
            End Property

            ReadOnly Property CustomerType As Integer
                Get
                    Return GetInteger(_CustomerType)
                End Get
            End Property

            ReadOnly Property MaconomyAccount As String
                Get
                    Return GetString(_MaconomyAccount)
                End Get
            End Property

            ReadOnly Property CountryId As Integer
                Get
                    Return GetInteger(_CountryId)
                End Get
            End Property

        End Class

        ''' <summary>
        ''' Sends the id as an Int parameter; the procedure is expected to return at most the one
        ''' matching customer.
        ''' </summary>
        Private Function CustomerLoadById_DR(customerId As Integer) As SqlDataReader
            Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cm As New SqlCommand("Customer_LoadById", cn)

            cm.Parameters.Add("@CustomerId", SqlDbType.Int).Value = customerId
            cm.CommandType = CommandType.StoredProcedure

            cn.Open()
            Return cm.ExecuteReader(CommandBehavior.CloseConnection)
        End Function
#End Region

#Region "LoadByType"
        ''' <summary>
        ''' Returns the customers of one type; an empty result set gives an empty list.
        ''' </summary>
        Public Overrides Function LoadByType(customerType As Model.LicenseManager.Customer.CustomerType) As GartaNiaObjectList(Of Model.LicenseManager.Customer)
            Dim result As New GartaNiaObjectList(Of Model.LicenseManager.Customer)

            Dim dr As CustomerLoadByType
            Try
                dr = New CustomerLoadByType(CustomerLoadByType_DR(customerType))
                Do While dr.Read
                    Dim itemObject As New Model.LicenseManager.Customer(DatabaseProvider)
                    FillProperties(itemObject, dr)
                    ' The LoadByType result set has no CustomerType column, so the type is copied
                    ' from the argument; every item in the list therefore carries the requested
                    ' type.
                    itemObject.Type = customerType

                    result.Add(itemObject)
                Loop
            Finally
                If dr IsNot Nothing Then dr.Close()
            End Try
            Return result
        End Function

        ''' <summary>
        ''' Maps the columns the by-type result set carries; Type is set by the caller afterwards,
        ''' and BlockText is not mapped.
        ''' </summary>
        Private Sub FillProperties(ObjectData As Model.LicenseManager.Customer, dr As CustomerLoadByType)
            ObjectData.CustomerId = dr.ID
            ObjectData.Name = dr.Name
            ObjectData.WebServers = dr.WebServers
            ObjectData.CreatedBy = dr.CreatedBy
            ObjectData.Created = dr.Created
            ObjectData.MaconomyAccount = dr.MaconomyAccount
            ObjectData.CountryId = dr.CountryId
        End Sub

        ''' <summary>
        ''' Typed view over Customer_LoadByType; it has no CustomerType or BlockText column, unlike
        ''' the LoadAll wrapper.
        ''' </summary>
        Private Class CustomerLoadByType
            Inherits Provider.StoredProcedureWrapperBase

            Private _ID As Integer
            Private _Name As Integer
            Private _WebServers As Integer
            Private _CreatedBy As Integer
            Private _Created As Integer
            Private _MaconomyAccount As Integer
            Private _CountryId As Integer

            Sub New(dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            Protected Overrides Sub GetOrdinal()
                _ID = SQLDataReader.GetOrdinal("ID")
                _Name = SQLDataReader.GetOrdinal("Name")
                _WebServers = SQLDataReader.GetOrdinal("WebServers")
                _CreatedBy = SQLDataReader.GetOrdinal("CreatedBy")
                _Created = SQLDataReader.GetOrdinal("Created")
                _MaconomyAccount = SQLDataReader.GetOrdinal("MaconomyAccount")
                _CountryId = SQLDataReader.GetOrdinal("CountryId")
            End Sub

            ReadOnly Property ID As Integer
                Get
                    Return GetInteger(_ID)
                End Get
            End Property

            ReadOnly Property Name As String
                Get
                    Return GetString(_Name)
                End Get
            End Property

            ReadOnly Property WebServers As Integer
                Get
                    Return GetInteger(_WebServers)
                End Get
            End Property

            ReadOnly Property CreatedBy As String
                Get
                    Return GetString(_CreatedBy)
                End Get
            End Property

            ReadOnly Property Created As DateTime
                Get
                    Return GetDateTime(_Created)
                End Get
            End Property

            ReadOnly Property MaconomyAccount As String
                Get
                    Return GetString(_MaconomyAccount)
                End Get
            End Property

            ReadOnly Property CountryId As Integer
                Get
                    Return GetInteger(_CountryId)
                End Get
            End Property

        End Class

        ''' <summary>
        ''' Runs Customer_LoadByType with the enum sent as its underlying integer.
        ''' </summary>
        Private Function CustomerLoadByType_DR(customerType As Model.LicenseManager.Customer.CustomerType) As SqlDataReader
            Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cm As New SqlCommand("Customer_LoadByType", cn)

            cm.Parameters.Add("@CustomerType ", SqlDbType.Int).Value = CInt(customerType)
            cm.CommandType = CommandType.StoredProcedure

            cn.Open()
            Return cm.ExecuteReader(CommandBehavior.CloseConnection)
        End Function
#End Region

#Region "Save"
        ''' <summary>
        ''' Writes one customer through Customer_Save and returns the procedure's integer return
        ''' value; Type, Created and BlockText are not sent.
        ''' </summary>
        Public Overrides Function Save(customer As Model.LicenseManager.Customer) As Integer
            Dim result As Integer

            Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cm As New SqlCommand("Customer_Save", cn)

            Try
                With customer
                    ' The model's CustomerId is sent as @ID, so the procedure receives the current
                    ' id of the object being saved.
                    cm.Parameters.Add("@ID", SqlDbType.Int).Value = .CustomerId
                    cm.Parameters.Add("@Name", SqlDbType.NVarChar, 200).Value = .Name
                    cm.Parameters.Add("@WebServers", SqlDbType.Int).Value = .WebServers
                    cm.Parameters.Add("@CreatedBy", SqlDbType.NVarChar, 50).Value = .CreatedBy
                    cm.Parameters.Add("@MaconomyAccount", SqlDbType.NVarChar, 50).Value = .MaconomyAccount
                    ' A CountryId of zero or below is sent as database NULL; for example 0 becomes
                    ' NULL while 7 is sent as 7.
                    If .CountryId > 0 Then
                        cm.Parameters.Add("@CountryId", SqlDbType.Int).Value = .CountryId
                    Else
                        cm.Parameters.Add("@CountryId", SqlDbType.Int).Value = DBNull.Value
                    End If
                End With

                ' Declared as ReturnValue, so this parameter receives the integer from the
                ' procedure's RETURN statement rather than a column or output value.
                cm.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
                cm.CommandType = CommandType.StoredProcedure

                cn.Open()
                cm.ExecuteNonQuery()

                ' The Object value is converted implicitly to Integer; ExecuteNonQuery must have
                ' completed for the return value to be filled in.
                result = cm.Parameters("@ReturnId").Value
            Finally
                ' Runs whether or not the procedure fails, so the connection opened above is
                ' closed on both paths.
                cn.Close()
            End Try

            Return result
        End Function
#End Region

#Region "CheckName"
        ''' <summary>
        ''' Asks Customer_CheckName about a name together with a customer id and turns the
        ''' procedure's integer return value into a Boolean.
        ''' </summary>
        Public Overrides Function CheckName(id As Integer, name As String) As Boolean
            Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cm As New SqlCommand("Customer_CheckName", cn)

            cm.Parameters.Add("@ID", SqlDbType.Int).Value = id
            cm.Parameters.Add("@Name", SqlDbType.NVarChar, 200).Value = name
            ' The procedure's RETURN value arrives in this parameter; no rows are read.
            cm.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
            cm.CommandType = CommandType.StoredProcedure

            cn.Open()
            cm.ExecuteNonQuery()
            ' Closing first is harmless because a return value is held in the parameter object
            ' once ExecuteNonQuery has completed.
            cn.Close()
            ' The Integer is converted to Boolean, so a return of 0 gives False and any other
            ' value, such as 1 or 5, gives True.
            CheckName = cm.Parameters("@ReturnId").Value
            cn.Dispose()
        End Function
#End Region

#Region "GetCustomersStatistics"
        ''' <summary>
        ''' Builds a list of per-customer statistic tuples from Customer_GetStatistics and returns
        ''' it serialized as a string; an empty list, or a failure before the first row, gives
        ''' String.Empty.
        ''' </summary>
        Public Overrides Function GetCustomersStatistics() As String
            Dim dr As Customer_GetStatistics
            Dim result As New Model.LicenseManager.Customer.CustomersStatisticsList

            Try
                ' If this or any row read throws, the empty Catch below swallows it and the rows
                ' read so far are still serialized.
                dr = New Customer_GetStatistics(GetCustomersStatistics_DR)
                Do While dr.Read()
                    ' Tuple positions are customer id, customer name, installation description,
                    ' user count, expiry date and version; the expiry date passes through
                    ' CorrectDateToDBDate before it is stored.
                    Dim pt As New PseudoTuple(Of Integer, String, String, Integer, Date, String)(dr.CustomerId, dr.CustomerName, dr.InstallationDescription, dr.CountOfUsers, Model.LicenseManager.License.CorrectDateToDBDate(dr.CountExpire), dr.Version)

                    result.Add(pt)
                Loop
            Catch ex As Exception
                ' nothing
            Finally
                ' Closing here releases the connection even after a swallowed exception, because
                ' the reader was opened with CloseConnection.
                If dr IsNot Nothing Then dr.Close()
            End Try

            Dim serializedResult As String = String.Empty

            ' Result is created with New above and is never reassigned, so in practice only the
            ' Count test decides whether to serialize.
            If result IsNot Nothing AndAlso result.Count > 0 Then
                ' Serialization goes through a data contract serializer typed by both the tuple
                ' and the list type, so a change to the tuple's type arguments must be made here
                ' and at the construction line together.
                serializedResult = GartaNia.DataContractSerializedList(Of PseudoTuple(Of Integer, String, String, Integer, Date, String), GartaNia.Fundamentals.Model.LicenseManager.Customer.CustomersStatisticsList).Serialize(result)
            End If

            Return serializedResult

        End Function

        ''' <summary>
        ''' Runs Customer_GetStatistics with no parameters and hands the open reader to the caller.
        ''' </summary>
        Private Function GetCustomersStatistics_DR() As SqlDataReader
            Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cm As New SqlCommand("Customer_GetStatistics", cn)

            cm.CommandType = CommandType.StoredProcedure

            cn.Open()
            Return cm.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

        ''' <summary>
        ''' Typed view over the Customer_GetStatistics result set, one property per tuple position.
        ''' </summary>
        Private Class Customer_GetStatistics
            Inherits Provider.StoredProcedureWrapperBase

            Private _CustomerId As Integer
            Private _CustomerName As Integer
            Private _InstallationDescription As Integer
            Private _CountOfUsers As Integer
            ''' <summary>
            ''' Holds the position of the CountExpire column, which is read as a DateTime.
            ''' </summary>
            Private _CountExpire As Integer
            Private _Version As Integer

            Sub New(dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            Protected Overrides Sub GetOrdinal()
                _CustomerId = SQLDataReader.GetOrdinal("CustomerId")
                _CustomerName = SQLDataReader.GetOrdinal("CustomerName")
                _InstallationDescription = SQLDataReader.GetOrdinal("InstallationDescription")
                _CountOfUsers = SQLDataReader.GetOrdinal("CountOfUsers")
                _CountExpire = SQLDataReader.GetOrdinal("CountExpire")
                _Version = SQLDataReader.GetOrdinal("Version")
            End Sub

            ReadOnly Property CustomerId As Integer
                Get
                    Return GetInteger(_CustomerId)
                End Get
            End Property
            ReadOnly Property CustomerName As String
                Get
                    Return GetString(_CustomerName)
                End Get
            End Property
            ReadOnly Property InstallationDescription As String
                Get
                    Return GetString(_InstallationDescription)
                End Get
            End Property
            ReadOnly Property CountOfUsers As Integer
                Get
                    Return GetInteger(_CountOfUsers)
                End Get
            End Property
            ReadOnly Property CountExpire As Date
                Get
                    Return GetDateTime(_CountExpire)
                End Get
            End Property
            ReadOnly Property Version As String
                Get
                    Return GetString(_Version)
                End Get
            End Property
        End Class

#End Region

#Region "GetCustomersInfoForMonthlyReport"
        ''' <summary>
        ''' Returns one report item per row of Customer_GetInfoForMonthlyReport; any exception while
        ''' reading is swallowed, so the caller may get a partial or empty list with no sign of the
        ''' failure.
        ''' </summary>
        Public Overrides Function GetCustomersInfoForMonthlyReport() As GartaNiaObjectList(Of Model.LicenseManager.Customer.CloudMontlyReportItem)
            Dim result As New GartaNiaObjectList(Of Model.LicenseManager.Customer.CloudMontlyReportItem)

            Dim dr As Customer_GetInfoForMonthlyReport
            Try
                dr = New Customer_GetInfoForMonthlyReport(GetCustomersInfoForMonthlyReport_DR)
                Do While dr.Read()
                    ' Each report item is bound to the same database provider as the customers
                    ' loaded by this class.
                    Dim itemObject As New Model.LicenseManager.Customer.CloudMontlyReportItem(DatabaseProvider)
                    itemObject.CustomerId = dr.CustomerId
                    itemObject.CustomerName = dr.CustomerName
                    itemObject.InstallationID = dr.InstallationID
                    itemObject.InstallationDescription = dr.InstallationDescription
                    itemObject.CountOfUsers = dr.CountOfUsers
                    itemObject.ExistsOutlookModule = dr.ExistsOutlookModule
                    itemObject.SizeAllDocuments = dr.SizeAllDocuments
                    itemObject.DatabaseSize = dr.DatabaseSize
                    itemObject.SubscriptionEndDate = dr.SubscriptionEndDate
                    itemObject.CountExpire = dr.CountExpire

                    ' An item is added only after all its fields are copied, so a failure while
                    ' reading a row leaves that row out.
                    result.Add(itemObject)
                Loop
            Catch ex As Exception
                ' nothing
            Finally
                If dr IsNot Nothing Then dr.Close()
            End Try

            ' Reached after the Finally has closed the reader, whether the loop ended normally or
            ' by a swallowed exception.
            Return result

        End Function

        ''' <summary>
        ''' Opens a connection for the monthly report procedure; the connection closes when the
        ''' caller closes the reader.
        ''' </summary>
        Private Function GetCustomersInfoForMonthlyReport_DR() As SqlDataReader
            Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cm As New SqlCommand("Customer_GetInfoForMonthlyReport", cn)

            cm.CommandType = CommandType.StoredProcedure

            cn.Open()
            Return cm.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

        ''' <summary>
        ''' Typed view over the monthly report result set, including installation, size and date
        ''' columns not found in the customer result sets.
        ''' </summary>
        Private Class Customer_GetInfoForMonthlyReport
            Inherits Provider.StoredProcedureWrapperBase

            Private _CustomerId As Integer
            Private _CustomerName As Integer
            Private _InstallationID As Integer
            Private _InstallationDescription As Integer
            Private _CountOfUsers As Integer
            Private _ExistsOutlookModule As Integer
            Private _SizeAllDocuments As Integer
            Private _DatabaseSize As Integer
            Private _SubscriptionEndDate As Integer
            Private _CountExpire As Integer

            Sub New(dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            Protected Overrides Sub GetOrdinal()
                _CustomerId = SQLDataReader.GetOrdinal("CustomerId")
                _CustomerName = SQLDataReader.GetOrdinal("CustomerName")
                _InstallationID = SQLDataReader.GetOrdinal("InstallationID")
                _InstallationDescription = SQLDataReader.GetOrdinal("InstallationDescription")
                _CountOfUsers = SQLDataReader.GetOrdinal("CountOfUsers")
                _ExistsOutlookModule = SQLDataReader.GetOrdinal("ExistsOutlookModule")
                _SizeAllDocuments = SQLDataReader.GetOrdinal("SizeAllDocuments")
                _DatabaseSize = SQLDataReader.GetOrdinal("DatabaseSize")
                _SubscriptionEndDate = SQLDataReader.GetOrdinal("SubscriptionEndDate")
                _CountExpire = SQLDataReader.GetOrdinal("CountExpire")
            End Sub

            ReadOnly Property CustomerId As Integer
                Get
                    Return GetInteger(_CustomerId)
                End Get
            End Property
            ReadOnly Property CustomerName As String
                Get
                    Return GetString(_CustomerName)
                End Get
            End Property
            ReadOnly Property InstallationID As Integer
                Get
                    Return GetInteger(_InstallationID)
                End Get
            End Property
            ReadOnly Property InstallationDescription As String
                Get
                    Return GetString(_InstallationDescription)
                End Get
            End Property
            ReadOnly Property CountOfUsers As Integer
                Get
                    Return GetInteger(_CountOfUsers)
                End Get
            End Property
            ''' <summary>
            ''' The column is read through the base class's Boolean getter, so the procedure must
            ''' return it in a form that getter accepts.
            ''' </summary>
            ReadOnly Property ExistsOutlookModule As Boolean
                Get
                    Return GetBoolean(_ExistsOutlookModule)
                End Get
            End Property
            ''' <summary>
            ''' Document and database sizes are read as Long, so values beyond the Integer range
            ''' fit.
            ''' </summary>
            ReadOnly Property SizeAllDocuments As Long
                Get
                    Return GetLong(_SizeAllDocuments)
                End Get
            End Property
            ReadOnly Property DatabaseSize As Long
                Get
                    Return GetLong(_DatabaseSize)
                End Get
            End Property
            ''' <summary>
            ''' SubscriptionEndDate and CountExpire both come back as Date values and are copied to
            ''' the report item without the date correction used in the statistics path.
            ''' </summary>
            ReadOnly Property SubscriptionEndDate As Date
                Get
                    Return GetDateTime(_SubscriptionEndDate)
                End Get
            End Property
            ReadOnly Property CountExpire As Date
                Get
                    Return GetDateTime(_CountExpire)
                End Get
            End Property

        End Class

#End Region

    End Class
End Namespace
