' Represents one upgrade booked against a license. It records who booked it and when, the
' technical contacts, the chosen time slot, the services and extras ordered, the cost and the
' stage. Most members are plain fields. UpgradeTimeSlot and License are loaded through the
' object's provider, from UpgradeTimeSlotId and LicenseId, the first time they are read. Create
' and the shared loaders check the provider for Nothing, while Save uses the provider given at
' construction. LoadAvailableApplicationTypes returns the application types the provider reports
' for an account string.
Imports GartaNia.Fundamentals.Enums


Namespace Model.LicenseManager

''' <summary>
''' Represents a CustomerUpgrade with booking information and the selected services for customer with installation on a specific license
''' </summary>
Public Class CustomerUpgrade
    Inherits GartaNiaObject

    #Region "Constructor"
    Friend Sub New(provider As Provider)
        MyBase.New(provider)
    End Sub
    #End Region

    #Region "Properties"
    Private _CustomerUpgradeId As Integer
    Public Property CustomerUpgradeId() As Integer
        Get
            Return _CustomerUpgradeId
        End Get
        Set(ByVal value As Integer)
            _CustomerUpgradeId = value
        End Set
    End Property

    Private _Application As ApplicationType
    Public Property Application() As ApplicationType
        Get
            Return _Application
        End Get
        Set(ByVal value As ApplicationType)
            _Application = value
        End Set
    End Property

    ''' <summary>
    ''' The string fields start as String.Empty, so a newly created upgrade reads empty text rather
    ''' than Nothing until a value is assigned.
    ''' </summary>
    Private _MaconomyAccount As String = String.Empty
    Public Property MaconomyAccount() As String
        Get
            Return _MaconomyAccount
        End Get
        Set(ByVal value As String)
            _MaconomyAccount = value
        End Set
    End Property

    Private _UpgradeTimeSlotId As Integer
    Public Property UpgradeTimeSlotId() As Integer
        Get
            Return _UpgradeTimeSlotId
        End Get
        Set(ByVal value As Integer)
            _UpgradeTimeSlotId = value
        End Set
    End Property

    Private _BookedDate As Date
    Public Property BookedDate() As DateTime
        Get
            Return _BookedDate
        End Get
        Set(ByVal value As DateTime)
            _BookedDate = value
        End Set
    End Property

    Private _BookedByName As String = String.Empty
    Public Property BookedByName() As String
        Get
            Return _BookedByName
        End Get
        Set(ByVal value As String)
            _BookedByName = value
        End Set
    End Property

    Private _BookedByPhone As String = String.Empty
    Public Property BookedByPhone() As String
        Get
            Return _BookedByPhone
        End Get
        Set(ByVal value As String)
            _BookedByPhone = value
        End Set
    End Property

    Private _BookedByEmail As String = String.Empty
    Public Property BookedByEmail() As String
        Get
            Return _BookedByEmail
        End Get
        Set(ByVal value As String)
            _BookedByEmail = value
        End Set
    End Property

    Private _TechContactName As String = String.Empty
    Public Property TechContactName() As String
        Get
            Return _TechContactName
        End Get
        Set(ByVal value As String)
            _TechContactName = value
        End Set
    End Property

    Private _TechContactPhone As String = String.Empty
    Public Property TechContactPhone() As String
        Get
            Return _TechContactPhone
        End Get
        Set(ByVal value As String)
            _TechContactPhone = value
        End Set
    End Property

    Private _TechContactEmail As String = String.Empty
    Public Property TechContactEmail() As String
        Get
            Return _TechContactEmail
        End Get
        Set(ByVal value As String)
            _TechContactEmail = value
        End Set
    End Property

    Private _UpgradeOrdered As Boolean
    Public Property UpgradeOrdered() As Boolean
        Get
            Return _UpgradeOrdered
        End Get
        Set(ByVal value As Boolean)
            _UpgradeOrdered = value
        End Set
    End Property

    Private _ExtraIISSites As Integer
    Public Property ExtraIISSites() As Integer
        Get
            Return _ExtraIISSites
        End Get
        Set(ByVal value As Integer)
            _ExtraIISSites = value
        End Set
    End Property

    Private _PDFService As Boolean
    Public Property PDFService() As Boolean
        Get
            Return _PDFService
        End Get
        Set(ByVal value As Boolean)
            _PDFService = value
        End Set
    End Property

    Private _MobileService As Boolean
    Public Property MobileService() As Boolean
        Get
            Return _MobileService
        End Get
        Set(ByVal value As Boolean)
            _MobileService = value
        End Set
    End Property

    Private _VideoService As Boolean
    Public Property VideoService() As Boolean
        Get
            Return _VideoService
        End Get
        Set(ByVal value As Boolean)
            _VideoService = value
        End Set
    End Property

    Private _WorkflowService As Boolean
    Public Property WorkflowService() As Boolean
        Get
            Return _WorkflowService
        End Get
        Set(ByVal value As Boolean)
            _WorkflowService = value
        End Set
    End Property

    Private _GartaNiaPortalServer As Boolean
    Public Property GartaNiaPortalServer() As Boolean
        Get
            Return _GartaNiaPortalServer
        End Get
        Set(ByVal value As Boolean)
            _GartaNiaPortalServer = value
        End Set
    End Property

    Private _MoveServiceOrdered As Boolean
    Public Property MoveServiceOrdered() As Boolean
        Get
            Return _MoveServiceOrdered
        End Get
        Set(ByVal value As Boolean)
            _MoveServiceOrdered = value
        End Set
    End Property

    ''' <summary>
    ''' The setters do not enforce this limit or CustomerComment_MaxLength; longer text is stored as
    ''' given.
    ''' </summary>
    Public Const MoveServiceDescription_MaxLength As Integer = 255
    Private _MoveServiceDescription As String = String.Empty
    Public Property MoveServiceDescription() As String
        Get
            Return _MoveServiceDescription
        End Get
        Set(ByVal value As String)
            _MoveServiceDescription = value
        End Set
    End Property

    Public Const CustomerComment_MaxLength As Integer = 255
    Private _CustomerComment As String = String.Empty
    Public Property CustomerComment() As String
        Get
            Return _CustomerComment
        End Get
        Set(ByVal value As String)
            _CustomerComment = value
        End Set
    End Property

    Private _Booked As Boolean
    Public Property Booked() As Boolean
        Get
            Return _Booked
        End Get
        Set(ByVal value As Boolean)
            _Booked = value
        End Set
    End Property

    Private _LicenseId As Integer
    Public Property LicenseId() As Integer
        Get
            Return _LicenseId
        End Get
        Set(ByVal value As Integer)
            _LicenseId = value
        End Set
    End Property

    Private _UpgradeTimeSlot As UpgradeTimeSlot
    Public Property UpgradeTimeSlot() As UpgradeTimeSlot
        Get
            ' While the field is Nothing, the getter loads every time slot from the provider and
            ' keeps the first whose id equals UpgradeTimeSlotId. If none matches, FirstOrDefault
            ' gives Nothing, so each later read repeats the full load. Once a slot is found it is
            ' kept even if UpgradeTimeSlotId changes; assigning Nothing forces a new lookup.
            If _UpgradeTimeSlot Is Nothing Then
                _UpgradeTimeSlot = (From s In Provider.UpgradeTimeSlot.LoadAll()
                                    Where s.UpgradeTimeSlotId = UpgradeTimeSlotId).FirstOrDefault()
            End If
            Return _UpgradeTimeSlot
        End Get
        Set(ByVal value As UpgradeTimeSlot)
            _UpgradeTimeSlot = value
        End Set
    End Property

    Private _Stage As CustomerUpgradeStage
    Public Property Stage() As CustomerUpgradeStage
        Get
            Return _Stage
        End Get
        Set(ByVal value As CustomerUpgradeStage)
            _Stage = value
        End Set
    End Property

    Private _License As License
    Public Property License() As License
        Get
            ' Loaded from LicenseId through the provider on first read, then kept. Changing
            ' LicenseId afterwards does not replace it unless License is first set to Nothing.
            If _License Is Nothing Then
                _License = Provider.License.LoadById(LicenseId)
            End If
            Return _License
        End Get
        Set(ByVal value As License)
            _License = value
        End Set
    End Property

    Private _UpgradeCost As Integer
    Public Property UpgradeCost() As Integer
        Get
            Return _UpgradeCost
        End Get
        Set(ByVal value As Integer)
            _UpgradeCost = value
        End Set
    End Property

    Public Property Patch() As Boolean
        Get
            Return _Patch
        End Get
        Set(ByVal value As Boolean)
            _Patch = value
        End Set
    End Property
    Private _Patch As Boolean

    Public Const FreshDeskTicket_MaxLength As Integer = 50
    Private _FreshDeskTicket As String = String.Empty
    Public Property FreshDeskTicket() As String
        Get
            Return _FreshDeskTicket
        End Get
        Set
            _FreshDeskTicket = Value
        End Set
    End Property
    #End Region

    #Region "Database functions"
    Public Shared Function Create(provider As Provider) As CustomerUpgrade
        If provider Is Nothing Then
            Throw New System.ArgumentNullException("provider")
        End If

        Return New CustomerUpgrade(provider)
    End Function

    ''' <summary>
    ''' Relies on the provider given at construction, which Create has already checked. The
    ''' provider's result is returned as it is, and CustomerUpgradeId is not updated from it.
    ''' </summary>
    Public Function Save() As Integer
        Return Provider.CustomerUpgrade.Save(Me)
    End Function

    ''' <summary>
    ''' Each call goes to the provider; unlike the lazily loaded properties, nothing is cached here.
    ''' </summary>
    Public Shared Function LoadAll(provider As Provider) As GartaNiaObjectList(Of CustomerUpgrade)
        If provider Is Nothing Then
            Throw New System.ArgumentNullException("provider")
        End If

        Return provider.CustomerUpgrade.LoadAll()
    End Function

    Public Shared Function LoadById(provider As Provider, customerUpgradeId As Integer) As CustomerUpgrade
        If provider Is Nothing Then
            Throw New System.ArgumentNullException("provider")
        End If

        Return provider.CustomerUpgrade.LoadById(customerUpgradeId)
    End Function
    #End Region

    #Region "Database functions"

    ''' <summary>
    ''' The account string is handed to the provider unchanged; only the provider argument is
    ''' validated here.
    ''' </summary>
    Public Shared Function LoadAvailableApplicationTypes(provider As Provider, maconomyAccount As String) As GartaNiaObjectList(Of ApplicationType)
        If provider Is Nothing Then
            Throw New System.ArgumentNullException("provider")
        End If

        Return provider.CustomerUpgrade.LoadAvailableApplicationTypes(maconomyAccount)
    End Function

    Public Overrides Sub Reload()
    End Sub
    #End Region

End Class
End Namespace
