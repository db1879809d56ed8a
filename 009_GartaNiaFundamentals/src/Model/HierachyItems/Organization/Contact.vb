' Contact entry in the organisation hierarchy that answers the base class's created and
' last-edited members from its own local times and user names. It also carries synchronisation,
' type and state data. Its icon is loaded on first read through the database provider and then
' cached.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Interfaces
Imports GartaNia.Fundamentals.Model.Icon
Imports GartaNia.Fundamentals.Model.Providers.Database

Namespace Model.HierachyItems.Organization
    Public Class Contact
        Inherits OrganizationItem

#Region "Properties & Variables"

        ''' <summary>
        ''' The base class's abstract time and name members are answered from the local-time and
        ''' name fields.
        ''' </summary>
        Public Overrides ReadOnly Property Created_Time As Date
            Get
                Return Created_LocalTime
            End Get
        End Property

        Public Overrides ReadOnly Property Created_Name As String
            Get
                Return CreatedBy_Name
            End Get
        End Property

        Public Overrides ReadOnly Property LastEdited_Time As Date
            Get
                Return LastEdited_LocalTime
            End Get
        End Property
        Public Overrides ReadOnly Property LastEdited_Name As String
            Get
                Return LastEditedBy_Name
            End Get
        End Property

        Public Property SynchronizeSource As Integer

        Public Property SynchronizeIdentifier As String

        Public Property CustomData As String

        Public Property TableId As TableId

        Public Property ContactTypeId As Integer

        Public Property IsPrimary As Boolean

        Public Property Disabled As Boolean

        ''' <summary>
        ''' An IconId of 0 or less means no icon is loaded.
        ''' </summary>
        Public Property IconId As Integer = 0

        Private _Icon As Global.GartaNia.Fundamentals.Model.Icon.Icon
        ''' <summary>
        ''' Loads only when IconId is positive. If the provider is not the database provider,
        ''' TryCast passes Nothing to LoadById. When loading finds nothing, a new empty Icon is
        ''' cached so later reads do not load again. With no positive IconId, every read returns
        ''' Nothing.
        ''' </summary>
        Public ReadOnly Property Icon As Global.GartaNia.Fundamentals.Model.Icon.Icon
            Get
                If (_Icon Is Nothing AndAlso IconId > 0) Then
                    Dim databaseProvider As Provider = TryCast(Me.Provider, Global.GartaNia.Fundamentals.Model.Providers.Database.Provider)
                    _Icon = Global.GartaNia.Fundamentals.Model.Icon.Icon.LoadById(databaseProvider, IconId, True)
                    If (_Icon Is Nothing) Then
                        _Icon = Global.GartaNia.Fundamentals.Model.Icon.Icon.Create(Me.Provider)
                    End If
                End If
                Return _Icon
            End Get
        End Property

#End Region

#Region "Constructors & Destructors"

        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

#End Region

#Region "Methods"

        ''' <summary>
        ''' Unlike the constructor, this factory rejects a missing provider with
        ''' ArgumentNullException.
        ''' </summary>
        Public Shared Function Create(provider As Provider) As Contact
            If (provider Is Nothing) Then
                Throw New ArgumentNullException(NameOf(provider))
            End If
            Return New Contact(provider)
        End Function


#End Region

    End Class
End Namespace
