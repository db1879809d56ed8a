' Represents one temporary license row tied to a customer and a consultant, with a pin code, a
' ticket, a state, a creator and an activator, and a created, start and end date. The _Local
' properties treat the date backing fields as UTC, converting on the way in and out, so both views
' share one stored value. Loading, saving and deleting go through the TemporaryLicense part of a
' Provider. This happens either through shared methods that take the provider as an argument or
' through instance methods that use the object's own provider. Only the instance Save writes the
' returned key back into TemporaryLicenseId.
Imports System

Namespace Model.LicenseManager

    ''' <summary>
    ''' Generated entity class for the table 'TemporaryLicense'
    ''' </summary>
    Public Class TemporaryLicense
        Inherits GartaNiaObject

        ''' <summary>
        ''' Creates a new instance of the TemporaryLicense class.
        ''' </summary>
        Friend Sub New(provider As Provider)
            MyBase.New(provider)
            ' Dates start at SqlDateTime.MinValue, the lowest value SqlDateTime allows.
            ' DateTime.MinValue lies below that range and would not fit a SQL Server datetime
            ' column.
            _CreatedDate = System.Data.SqlTypes.SqlDateTime.MinValue.Value
            _StartDate = System.Data.SqlTypes.SqlDateTime.MinValue.Value
            _EndDate = System.Data.SqlTypes.SqlDateTime.MinValue.Value
            ' CreatedBy and ActivatedBy start as empty strings rather than Nothing; PinCode and
            ' Ticket are left as Nothing.
            _CreatedBy = ""
            _ActivatedBy = ""
        End Sub

#Region " Class Property Declarations "

        Private _TemporaryLicenseId As Integer

        Public Property TemporaryLicenseId() As Integer
            Get
                Return _TemporaryLicenseId
            End Get
            Set(value As Integer)
                _TemporaryLicenseId = value
            End Set
        End Property

        Private _CustomerId As Integer

        Public Property CustomerId() As Integer
            Get
                Return _CustomerId
            End Get
            Set(value As Integer)
                _CustomerId = value
            End Set
        End Property

        Private _ConsultantId As Integer

        Public Property ConsultantId() As Integer
            Get
                Return _ConsultantId
            End Get
            Set(value As Integer)
                _ConsultantId = value
            End Set
        End Property

        ''' <summary>
        ''' Like the other MaxLength constants here, PinCodeMaxLength is not applied anywhere in
        ''' this class.
        ''' </summary>
        Public Const PinCodeMaxLength As Integer = 20

        Private _PinCode As String

        Public Property PinCode() As String
            Get
                Return _PinCode
            End Get
            Set(value As String)
                _PinCode = value
            End Set
        End Property

        Public Const TicketMaxLength As Integer = 50

        Private _Ticket As String

        Public Property Ticket() As String
            Get
                Return _Ticket
            End Get
            Set(value As String)
                _Ticket = value
            End Set
        End Property

        Private _CreatedDate As DateTime

        Public Property CreatedDate() As DateTime
            Get
                Return _CreatedDate
            End Get
            Set(value As DateTime)
                _CreatedDate = value
            End Set
        End Property

        ''' <summary>
        ''' Property that automatically adjusts between the local and UTC time zones.
        ''' </summary>
        Public Property CreatedDate_Local() As DateTime
            Get
                ' ToLocalTime treats a value whose Kind is Unspecified as UTC, so a date loaded
                ' without a Kind is still shifted to local time here.
                Return _CreatedDate.ToLocalTime()
            End Get
            Set(value As DateTime)
                ' The setter stores UTC, and ToUniversalTime treats an Unspecified Kind as local.
                ' Example: in a zone at UTC+2, setting 10:00 stores 08:00, and reading
                ' CreatedDate_Local gives 10:00 back.
                _CreatedDate = value.ToUniversalTime()
            End Set
        End Property

        Private _StartDate As DateTime

        Public Property StartDate() As DateTime
            Get
                Return _StartDate
            End Get
            Set(value As DateTime)
                _StartDate = value
            End Set
        End Property

        ''' <summary>
        ''' Property that automatically adjusts between the local and UTC time zones.
        ''' </summary>
        Public Property StartDate_Local() As DateTime
            Get
                Return _StartDate.ToLocalTime()
            End Get
            Set(value As DateTime)
                ' StartDate stores its value as given, while this setter converts to UTC first;
                ' only this path keeps the UTC convention that the getter above relies on.
                _StartDate = value.ToUniversalTime()
            End Set
        End Property

        Private _EndDate As DateTime

        Public Property EndDate() As DateTime
            Get
                Return _EndDate
            End Get
            Set(value As DateTime)
                _EndDate = value
            End Set
        End Property

        ''' <summary>
        ''' Property that automatically adjusts between the local and UTC time zones.
        ''' </summary>
        Public Property EndDate_Local() As DateTime
            Get
                Return _EndDate.ToLocalTime()
            End Get
            Set(value As DateTime)
                ' Same rule as StartDate_Local: EndDate stores the raw value, while this setter
                ' converts it to UTC before storing.
                _EndDate = value.ToUniversalTime()
            End Set
        End Property

        Private _State As TemporaryLicenseState

        Public Property State() As TemporaryLicenseState
            Get
                Return _State
            End Get
            Set(value As TemporaryLicenseState)
                _State = value
            End Set
        End Property

        Public Const CreatedByMaxLength As Integer = 100

        Private _CreatedBy As String

        Public Property CreatedBy() As String
            Get
                Return _CreatedBy
            End Get
            Set(value As String)
                _CreatedBy = value
            End Set
        End Property

        Public Const ActivatedByMaxLength As Integer = 100

        Private _ActivatedBy As String

        Public Property ActivatedBy() As String
            Get
                Return _ActivatedBy
            End Get
            Set(value As String)
                _ActivatedBy = value
            End Set
        End Property

#End Region

#Region " LoadAll "

        Public Shared Function LoadAll(provider As Provider) As GartaNiaObjectList(Of TemporaryLicense)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.TemporaryLicense.LoadAll()
        End Function

#End Region

#Region " LoadBy... "

        Public Shared Function LoadById(provider As Provider, temporaryLicenseId As Integer) As TemporaryLicense
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.TemporaryLicense.LoadById(temporaryLicenseId)
        End Function

        Public Shared Function LoadActiveByTicket(provider As Provider, ticket As String) As TemporaryLicense
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            ' Returns whatever the provider finds for the ticket; what counts as active is decided
            ' by the provider, not here.
            Return provider.TemporaryLicense.LoadActiveByTicket(ticket)
        End Function

        Public Shared Function LoadRequested(provider As Provider, customerId As Integer, consultantId As Integer) As TemporaryLicense
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            ' The lookup uses the customer and consultant ids together.
            Return provider.TemporaryLicense.LoadRequested(customerId, consultantId)
        End Function

#End Region

#Region " Save "

        ''' <summary>
        ''' Saves the object to the database via the associated provider class.
        ''' </summary>
        ''' <returns>The primary key which was assigned to the object by the database.</returns>
        Public Shared Function Save(provider As Provider, temporaryLicense As TemporaryLicense) As Integer
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            ' The returned key goes back to the caller; this shared version does not itself copy
            ' it into temporaryLicense.
            Return provider.TemporaryLicense.Save(temporaryLicense)
        End Function

        ''' <summary>
        ''' Saves the object to the database.
        ''' </summary>
        ''' <returns>The primary key which was assigned to the object by the database.</returns>
        Public Function Save() As Integer
            ' Unlike the shared Save, this overwrites TemporaryLicenseId with the provider's
            ' result on every call, so the object carries its key after an insert.
            TemporaryLicenseId = Me.Provider.TemporaryLicense.Save(Me)
            Return TemporaryLicenseId
        End Function

#End Region

#Region " Delete "

        ''' <summary>
        ''' Deletes the object from the database.
        ''' </summary>
        Public Sub Delete()
            ' Deletion is by key alone, so TemporaryLicenseId must already hold the stored row's
            ' key, for example after Save or a load.
            Me.Provider.TemporaryLicense.Delete(Me.TemporaryLicenseId)
        End Sub

        ''' <summary>
        ''' Deletes an object from the database.
        ''' </summary>
        ''' <param name="temporaryLicenseId">The TemporaryLicenseId key property of the object to be deleted.</param>
        Public Shared Sub Delete(provider As Provider, temporaryLicenseId As Integer)
            provider.TemporaryLicense.Delete(temporaryLicenseId)
        End Sub

#End Region

#Region " Reload "

        ''' <summary>
        ''' Empty override; calling Reload changes nothing.
        ''' </summary>
        Public Overrides Sub Reload()
        End Sub

#End Region

#Region " Create method "

        ''' <summary>
        ''' Creates a new instance of the TemporaryLicense class.
        ''' </summary>
        Public Shared Function Create(provider As Provider) As TemporaryLicense
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return New TemporaryLicense(provider)
        End Function

#End Region

    End Class

End Namespace
