' Represents a customer row with lazily loaded installations and web servers, and keeps a Shared
' cache of all customers sorted by Name. LoadAll always queries the provider and replaces the
' cache whenever a list comes back. CustomersInCache loads only while the cache is Nothing, and
' CustomerInCacheByCustomerId and GetAllItemsTupleListFromCache read through it. Create, Save and
' ClearInstallations set the cache to Nothing, so the next cached read goes back to the provider.
' Statistics and monthly report queries return a CustomersStatisticsList and a list of
' CloudMontlyReportItem.
Imports System.Runtime.Serialization
Imports GartaNia.DateFunctions
Imports GartaNia.Fundamentals.PseudoTuples
Imports GartaNia.DataContractSerializedList(Of GartaNia.Fundamentals.PseudoTuples.PseudoTuple(Of Integer, String, String, Integer, Date, String), GartaNia.Fundamentals.Model.LicenseManager.Customer.CustomersStatisticsList)

Namespace Model.LicenseManager
Public Class Customer
    Inherits GartaNiaObject

    Friend Sub New(provider As Provider)
        MyBase.New(provider)
    End Sub

    Private _CustomerId As Integer
    Public Property CustomerId() As Integer
        Get
            Return _CustomerId
        End Get
        Set(ByVal value As Integer)
            _CustomerId = value
        End Set
    End Property

    Public Const NameMaxLength As Integer = 200
    Private _Name As String
    Public Property Name() As String
        Get
            Return _Name
        End Get
        Set(ByVal value As String)
            _Name = value
        End Set
    End Property

    Private _WebServers As Integer
    Public Property WebServers() As Integer
        Get
            Return _WebServers
        End Get
        Set(ByVal value As Integer)
            _WebServers = value
        End Set
    End Property

    Public Const CreatedByMaxLength As Integer = 50
    Private _CreatedBy As String
    Public Property CreatedBy() As String
        Get
            Return _CreatedBy
        End Get
        Set(ByVal value As String)
            _CreatedBy = value
        End Set
    End Property
    Private _Created As DateTime
    Public Property Created() As DateTime
        Get
            Return _Created
        End Get
        Set(ByVal value As DateTime)
            _Created = value
        End Set
    End Property

    ''' <summary>
    ''' Wraps Created for local-time callers. Reading converts the stored value with ToLocalTime,
    ''' and writing converts with ToUniversalTime, so values written through here are stored in
    ''' Created as UTC.
    ''' </summary>
    Public Property Created_LocalTime() As DateTime
        Get
            Return Created.ToLocalTime()
        End Get
        Set(ByVal value As DateTime)
            Created = value.ToUniversalTime()
        End Set
    End Property

    Private _Type As CustomerType
    Public Property Type() As CustomerType
        Get
            Return _Type
        End Get
        Set(ByVal value As CustomerType)
            _Type = value
        End Set
    End Property

    Private _Installations As GartaNiaObjectList(Of Installation)
    Public Property Installations() As GartaNiaObjectList(Of Installation)
        Get
            ' The list is loaded once per instance, on first read, using the CustomerId current at
            ' that moment; changing CustomerId later does not reload it. Assigning Nothing forces
            ' a reload on the next read, and if the loader returns Nothing the load is retried on
            ' every read.
            If _Installations Is Nothing Then
                _Installations = Installation.LoadByCustomerId(Provider, CustomerId)
            End If
            Return _Installations
        End Get
        Set(ByVal value As GartaNiaObjectList(Of Installation))
            _Installations = value
        End Set
    End Property

    Private _WebServerList As GartaNiaObjectList(Of WebServer)
    Public Property WebServerList() As GartaNiaObjectList(Of WebServer)
        Get
            ' Follows the same lazy pattern as Installations. The first read loads the web servers
            ' for the current CustomerId, and assigning Nothing makes the next read load them
            ' again.
            If _WebServerList Is Nothing Then
                _WebServerList = WebServer.LoadByCustomerId(Provider, CustomerId)
            End If
            Return _WebServerList
        End Get
        Set(ByVal value As GartaNiaObjectList(Of WebServer))
            _WebServerList = value
        End Set
    End Property


    ''' <summary>
    ''' Never returns Nothing, because a missing name becomes empty. Name "Alpha" with id 12 gives
    ''' "Alpha (12)", and no name with id 0 gives " (0)".
    ''' </summary>
    Public ReadOnly Property NameAndId() As String
        Get
            Dim s_Customer_Name = Name
            If String.IsNullOrEmpty(s_Customer_Name) Then
                s_Customer_Name = String.Empty
            End If
            Dim s_Cust_Id = CustomerId.ToString()
            Return $"{s_Customer_Name} ({s_Cust_Id})"
        End Get
    End Property

    Public Const MaconomyAccountMaxLength As Integer = 50
    Private _MaconomyAccount As String
    Public Property MaconomyAccount() As String
        Get
            Return _MaconomyAccount
        End Get
        Set(ByVal value As String)
            _MaconomyAccount = value
        End Set
    End Property

    Private _BlockText As String
    Public Property BlockText() As String
        Get
            Return _BlockText
        End Get
        Set(ByVal value As String)
            _BlockText = value
        End Set
    End Property

    ''' <summary>
    ''' Holds -1 until a value is assigned.
    ''' </summary>
    Private _CountryId As Integer = -1
    Public Property CountryId() As Integer
        Get
            Return _CountryId
        End Get
        Set(ByVal value As Integer)
            _CountryId = value
        End Set
    End Property

    ''' <summary>
    ''' Generates a new list of all Customers
    ''' </summary>
    ''' <param name="provider">The current provider for the LicenseManager database</param>
    ''' <returns>Each time this LoadAll function is called a database round-trip is made in order to be sure that the returning list is updated.</returns>
    Public Shared Function LoadAll(provider As Provider) As GartaNiaObjectList(Of Customer)
        If provider Is Nothing Then Throw New ArgumentNullException("provider")

        Dim customerList = provider.Customer.LoadAll()
        ' A Nothing result keeps the old cache. The list is stored here and sorted by Name in
        ' place, so the cache stays in Name order.
        If customerList IsNot Nothing Then
            _CustomersInCache = customerList
            If customerList.Count > 0 Then customerList.Sort("Name", System.ComponentModel.ListSortDirection.Ascending)
        End If

        Return customerList

    End Function

    ' Static "factory" load methods
    Public Shared Function LoadById(provider As Provider, customerId As Integer) As Customer
        If provider Is Nothing Then Throw New ArgumentNullException("provider")

        Return provider.Customer.LoadById(customerId)
    End Function

    Public Shared Function LoadByType(provider As Provider, customerType As CustomerType) As GartaNiaObjectList(Of Customer)
        If provider Is Nothing Then Throw New ArgumentNullException("provider")

        Return provider.Customer.LoadByType(customerType)
    End Function

    ' Save
    Public Function Save() As Integer
        ' The cache is dropped before the provider call, so even a save that throws leaves the
        ' next CustomersInCache read to reload. The provider's return value is passed back
        ' unchanged; unlike AdsMessage.Save, nothing is written back onto this object.
        _CustomersInCache = Nothing
        Return Provider.Customer.Save(Me)
    End Function

    Public Sub ClearInstallations()
        ' Assigning Nothing and then reading Count makes the Installations getter load the list
        ' again from the provider. After this call the object therefore holds freshly loaded
        ' installations for its CustomerId, and the shared customer cache is dropped too.
        Installations = Nothing
        Dim i = Installations.Count
        _CustomersInCache = Nothing

    End Sub

    Public Overrides Sub Reload()
    End Sub

    Public Shared Function Create(provider As Provider) As Customer
        If provider Is Nothing Then Throw New ArgumentNullException("provider")

        Dim newCustomer As New Customer(provider)
        _CustomersInCache = Nothing  'Because of the new Customer can not exist in the cache
        Return newCustomer

    End Function

    Public Shared Function CheckName(provider As Provider, id As Integer, name As String) As Boolean
        If provider Is Nothing Then Throw New ArgumentNullException("provider")

        Return provider.Customer.CheckName(id, name)
    End Function

    Public Enum CustomerType
        Unknown = -1
        Active = 0 'Is used for update history
        [New] = 2 'Is used for update history
        All = 3
    End Enum




    ''' <summary>
    ''' Get status of all customers from the db and returns Serialized List of customers with status information to the webserver
    ''' The xml is serialized to a string
    ''' </summary>
    ''' <param name="provider"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetCustomersStatistics(provider As Provider) As CustomersStatisticsList
        ' An empty or missing XML string gives Nothing rather than an empty list. Any other string
        ' is turned into a CustomersStatisticsList by Deserialize.
        CheckProvider(provider, "GetCustomersStatistics")

        Dim statisticsXml As String = provider.Customer.GetCustomersStatistics()

        If String.IsNullOrEmpty(statisticsXml) Then
            Return Nothing
        Else
            Return Deserialize(statisticsXml)
        End If

    End Function
    ''' <summary>
    ''' A serializable collection of six-field PseudoTuple entries, which GetCustomersStatistics
    ''' returns.
    ''' </summary>
    <Serializable()>
    <CollectionDataContract>
    Public Class CustomersStatisticsList
        Inherits DataContractSerializedList(Of GartaNia.Fundamentals.PseudoTuples.PseudoTuple(Of Integer, String, String, Integer, Date, String), Customer.CustomersStatisticsList)
        Public Sub New()
            MyBase.New()
        End Sub
    End Class

    ''' <summary>
    ''' Generates a list of all customers with installatins as CustomerMontlyReportItems to be used in the cloud report 
    ''' </summary>
    ''' <param name="provider">The Licensemanager provider</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetCustomersGetInfoForMonthlyReport(provider As Provider) As GartaNiaObjectList(Of CloudMontlyReportItem)
        ' The provider builds the report items itself; this wrapper only validates the provider.
        CheckProvider(provider, "GetCustomersGetInfoForMonthlyReport")
        Return provider.Customer.GetCustomersInfoForMonthlyReport()

    End Function

    ''' <summary>
    ''' Calls the database if there is no list in memory. Then loads the customers into _customersInCache which is shared.
    ''' </summary>
    ''' <returns>A list of all customers in the LicenceManager database. The list is sorted by customer Name.</returns>
    ''' <param name="provider">The current provider for the LicenseManager database.</param>
    ''' <remarks>If the database is changed you need to either call the LoadAll directly or set _CustomersInCache to nothing to be sure to get the latest version</remarks>
    Private Shared _CustomersInCache As GartaNiaObjectList(Of Customer)
    Public Shared ReadOnly Property CustomersInCache(provider As Provider) As GartaNiaObjectList(Of Customer)
        Get
            ' LoadAll already stores any non-Nothing result in _CustomersInCache, sorted by Name,
            ' so after this assignment the field and LoadAll's list are the same object. An empty
            ' list is kept and is not reloaded. A Nothing result leaves the field Nothing, so the
            ' next read queries the provider again.
            If _CustomersInCache Is Nothing Then
                CheckProvider(provider, "CustomersInCache")
                _CustomersInCache = LoadAll(provider)
                If _CustomersInCache IsNot Nothing AndAlso _CustomersInCache.Count > 0 Then _CustomersInCache.Sort("Name", System.ComponentModel.ListSortDirection.Ascending)
            End If
            Return _CustomersInCache
        End Get

    End Property

    Public Shared ReadOnly Property CustomerInCacheByCustomerId(provider As Provider, customerId As Integer) As Customer
        Get
            ' Both operands of And are evaluated, so the cache is filled even when customerId is 0
            ' or negative; such ids then return Nothing without a search. Otherwise the cached
            ' list is scanned in Name order, and the first customer with a matching id is
            ' returned, or Nothing if none matches.
            If CustomersInCache(provider) IsNot Nothing And customerId > 0 Then

                For Each c In CustomersInCache(provider)
                    If c IsNot Nothing AndAlso c.CustomerId = customerId Then
                        Return c
                    End If
                Next
            End If
            Return Nothing

        End Get
    End Property

    Public Shared Function GetAllItemsTupleListFromCache(provider As Provider) As DisplayNameAndIdTupleList
        ' Returns an empty list tagged with Enums.TableId.Customer, rather than Nothing, when the
        ' cache is missing or empty. Each non-Nothing customer becomes (CustomerId, Name, False)
        ' in cache order. For example, Beta with id 5 and Alpha with id 9 come out as (9, Alpha,
        ' False) then (5, Beta, False).
        Dim TupleList As DisplayNameAndIdTupleList = New DisplayNameAndIdTupleList(Enums.TableId.Customer)

        If CustomersInCache(provider) Is Nothing OrElse CustomersInCache(provider).Count = 0 Then Return TupleList

        For Each _customer In CustomersInCache(provider)
            If _customer IsNot Nothing Then
                Dim tuple As GartaNia.Fundamentals.PseudoTuples.PseudoTuple(Of Integer, String, Boolean) = New GartaNia.Fundamentals.PseudoTuples.PseudoTuple(Of Integer, String, Boolean) With {
                    .T1Prop = _customer.CustomerId,
                    .T2Prop = _customer.Name,
                    .T3Prop = False
                }
                TupleList.Add(tuple)
            End If
        Next

        Return TupleList
    End Function

    ''' <summary>
    ''' Puts the calling member's name into the ArgumentNullException text. GetCustomersStatistics,
    ''' GetCustomersGetInfoForMonthlyReport and CustomersInCache all call it first.
    ''' </summary>
    Private Shared Sub CheckProvider(provider As Provider, nameOfMethod As String)
        If provider Is Nothing Then Throw New ArgumentNullException("provider is empty in " & nameOfMethod)
    End Sub

    ''' <summary>
    ''' A data row returned by GetCustomersGetInfoForMonthlyReport. It carries customer and
    ''' installation ids and names, a user count, document and database sizes, and two dates, and it
    ''' has no load or save of its own.
    ''' </summary>
    Public Class CloudMontlyReportItem
        Inherits GartaNiaObject

        Public Overrides Sub Reload()
        End Sub

        Friend Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        Private _CustomerId As Integer
        Public Property CustomerId() As Integer
            Get
                Return _CustomerId
            End Get
            Set(ByVal value As Integer)
                _CustomerId = value
            End Set
        End Property

        Private _CustomerName As String
        Public Property CustomerName() As String
            Get
                Return _CustomerName
            End Get
            Set(ByVal value As String)
                _CustomerName = value
            End Set
        End Property

        Private _InstallationID As Integer
        Public Property InstallationID() As Integer
            Get
                Return _InstallationID
            End Get
            Set(ByVal value As Integer)
                _InstallationID = value
            End Set
        End Property

        Private _InstallationDescription As String
        Public Property InstallationDescription() As String
            Get
                Return _InstallationDescription
            End Get
            Set(ByVal value As String)
                _InstallationDescription = value
            End Set
        End Property

        Private _CountOfUsers As Integer
        Public Property CountOfUsers() As Integer
            Get
                Return _CountOfUsers
            End Get
            Set(ByVal value As Integer)
                _CountOfUsers = value
            End Set
        End Property

        Private _ExistsOutlookModule As Boolean
        Public Property ExistsOutlookModule() As Boolean
            Get
                Return _ExistsOutlookModule
            End Get
            Set(ByVal value As Boolean)
                _ExistsOutlookModule = value
            End Set
        End Property

        Private _SizeAllDocuments As Long
        Public Property SizeAllDocuments() As Long
            Get
                Return _SizeAllDocuments
            End Get
            Set(ByVal value As Long)
                _SizeAllDocuments = value
            End Set
        End Property

        Private _DatabaseSize As Long
        Public Property DatabaseSize() As Long
            Get
                Return _DatabaseSize
            End Get
            Set(ByVal value As Long)
                _DatabaseSize = value
            End Set
        End Property
        Private _SubscriptionEndDate As DateTime
        Public Property SubscriptionEndDate() As DateTime
            Get
                Return _SubscriptionEndDate
            End Get
            Set(ByVal value As DateTime)
                _SubscriptionEndDate = value
            End Set
        End Property

        ''' <summary>
        ''' CountExpire starts at License.MAX_DATE, rather than the DateTime default, until a value
        ''' is assigned.
        ''' </summary>
        Private _CountExpire As DateTime = License.MAX_DATE
        Public Property CountExpire() As DateTime
            Get
                Return _CountExpire
            End Get
            Set(ByVal value As DateTime)
                _CountExpire = value
            End Set
        End Property

    End Class
End Class
End Namespace
