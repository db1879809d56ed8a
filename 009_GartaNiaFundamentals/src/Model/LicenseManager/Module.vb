' Represents a licensable module record and maps module ids to license types and count categories.
' Instances come from Create or from the shared Load methods, which forward to provider.[Module].
' Save, Delete and InUse use the Provider the instance was built with. LoadAll removes two ids
' from the provider's list before returning it. SortWeight is computed from ModuleId on first read
' and then cached. GetTypeCountModule first turns a module id into a LicenseType with
' GetLicenseTypeByModuleId and then classifies that type.
Option Explicit On
Option Compare Binary

Namespace Model.LicenseManager

    Public Class [Module]
        Inherits GartaNiaObject

        ''' <summary>
        ''' The constructor is Friend, so code outside the assembly gets new instances through
        ''' Create.
        ''' </summary>
        Friend Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

#Region "fields"
        ';	Gets or sets the ModuleId. 
        Public Property ModuleId() As Integer
            Get
                Return _ModuleId
            End Get

            Set(ByVal Value As Integer)
                _ModuleId = Value
            End Set
        End Property
        Private _ModuleId As Integer


        ''' <summary>
        ''' Public limit for callers to check; the Name setter, like CreatedBy's, accepts any
        ''' length.
        ''' </summary>
        Public Const NameMaxLength As Int32 = 200

        ';	Gets or sets the Name. 
        Public Property Name() As String
            Get
                Return _Name
            End Get

            Set(ByVal value As String)
                _Name = value
            End Set
        End Property
        Private _Name As String
        ';	Gets or sets the Description. 
        Public Property Description() As String
            Get
                Return _Description
            End Get

            Set(ByVal value As String)
                _Description = value
            End Set
        End Property
        Private _Description As String

        Public Const CreatedByMaxLength As Int32 = 50

        ';	Gets or sets the CreatedBy. 
        Public Property CreatedBy() As String
            Get
                Return _CreatedBy
            End Get

            Set(ByVal value As String)
                _CreatedBy = value
            End Set
        End Property
        Private _CreatedBy As String


        ';	Gets or sets the Created. 
        Public Property Created() As System.DateTime
            Get
                Return _Created
            End Get

            Set(ByVal value As System.DateTime)
                _Created = value
            End Set
        End Property
        Private _Created As System.DateTime

        ''' <summary>
        ''' Presents the stored Created value in local time and stores assignments back as UTC. When
        ''' DateTime.Kind is Unspecified, ToLocalTime treats the value as UTC and ToUniversalTime
        ''' treats it as local.
        ''' </summary>
        Public Property Created_LocalTime() As System.DateTime
            Get
                Return Created.ToLocalTime()
            End Get

            Set(ByVal value As System.DateTime)
                Created = value.ToUniversalTime()
            End Set
        End Property

        ';	Gets or sets the IsCountModule. 
        Public Property IsCountModule() As Boolean
            Get
                Return _IsCountModule
            End Get

            Set(ByVal value As Boolean)
                _IsCountModule = value
            End Set
        End Property
        Private _IsCountModule As Boolean


        ''' <summary>
        ''' Combines name and id. For example, Name "Export" with ModuleId 12 gives "Export (12)",
        ''' and a Nothing name leaves just " (12)".
        ''' </summary>
        Public ReadOnly Property DebugName As String
            Get
                Return $"{Name} ({ModuleId})"
            End Get
        End Property

        ''' <summary>
        ''' Three-way result of GetTypeCountModule. NotDefined keeps unknown license types apart
        ''' from types known not to be count modules.
        ''' </summary>
        Public Enum TypeCountModule
            NotDefined = 0
            IsCountModule = 1
            NotIsCountModule = 2
        End Enum


        ''' <summary>
        ''' The value -1 means "not yet computed", and the getter replaces it on first read.
        ''' </summary>
        Private _SortWeight As Integer = -1

        ''' <summary>
        ''' On first read, a ModuleId that is a defined LicenseType value takes its weight from
        ''' License.GetSortWeightLicenseType, and any other id gets 0. The result is cached, so a
        ''' later change to ModuleId does not refresh it. Setting the property to -1 makes the next
        ''' read compute it again.
        ''' </summary>
        Public Property SortWeight() As Integer
            Get
                If _SortWeight = -1 Then
                    ' IsDefined checks the exact value against the named members of LicenseType,
                    ' so an id falling in a gap between member values gets weight 0.
                    If [Enum].IsDefined(GetType(GartaNia.Fundamentals.Model.License.LicenseType), DirectCast(ModuleId, Integer)) Then
                        Dim licenseType As GartaNia.Fundamentals.Model.License.LicenseType = CType(ModuleId, GartaNia.Fundamentals.Model.License.LicenseType)
                        _SortWeight = GartaNia.Fundamentals.Model.License.License.GetSortWeightLicenseType(licenseType)
                    Else
                        _SortWeight = 0
                    End If
                End If

                Return _SortWeight
            End Get
            Set(ByVal value As Integer)
                _SortWeight = value
            End Set
        End Property

#End Region


#Region "methods"
        ''' <summary>
        ''' Throws ArgumentNullException for a missing provider, as the other shared loaders, Create
        ''' and CheckName do. It returns whatever the provider gives for that id.
        ''' </summary>
        Public Shared Function LoadById(ByVal provider As Provider, ByVal moduleId As Integer) As [Module]
            If (provider Is Nothing) Then
                Throw New ArgumentNullException("provider")
            End If

            Return provider.[Module].LoadById(moduleId)
        End Function

        Public Shared Function LoadAll(ByVal provider As Provider) As GartaNiaObjectList(Of [Module])
            If (provider Is Nothing) Then
                Throw New ArgumentNullException("provider")
            End If

            Dim modules = provider.[Module].LoadAll()
            ' A Nothing or empty list is returned exactly as received.
            If Not modules Is Nothing AndAlso modules.Count > 0 Then
                ' The loop walks the list from the end so that RemoveAt does not shift entries
                ' still to be visited. Walking forward would skip the element after each removal.
                For ix As Integer = modules.Count - 1 To 0 Step -1
                    Dim module1 As [Module] = modules(ix)

                    ' Modules with ids 20 and 45 are left out of the result even when the provider
                    ' returns them.
                    If module1.ModuleId = 20 Or module1.ModuleId = 45 Then
                        modules.RemoveAt(ix)
                    End If
                Next
            End If

            Return modules
        End Function


        Public Shared Function LoadByLicenseId(ByVal provider As Provider, ByVal licenseId As Integer) As GartaNiaObjectList(Of [Module])
            If (provider Is Nothing) Then
                Throw New ArgumentNullException("provider")
            End If

            ' Forwards to the provider unchanged; unlike LoadAll, this method filters out no ids.
            Return provider.[Module].LoadByLicenseId(licenseId)
        End Function

        ''' <summary>
        ''' Saves through the Provider this instance was created with and returns the provider's
        ''' integer result.
        ''' </summary>
        Public Function Save() As Integer
            Return Provider.[Module].Save(Me)
        End Function

        Public Sub Delete()
            ' Deletes by the current ModuleId only. The instance keeps its property values after
            ' the call.
            Provider.[Module].Delete(ModuleId)
        End Sub

        ''' <summary>
        ''' Shared variant that takes only an id, for callers that have not loaded an instance.
        ''' </summary>
        Public Shared Sub Delete(ByVal provider As Provider, ByVal moduleId As Integer)
            provider.[Module].Delete(moduleId)
        End Sub


        Public Function InUse() As Boolean
            ' An id of zero or below is treated as never stored, so no provider call is made and
            ' the module counts as unused.
            If ModuleId <= 0 Then
                Return False
            End If

            Return Provider.[Module].InUse(ModuleId)
        End Function

        Public Overrides Sub Reload()
            'No function to reload Module object inmemory.
        End Sub

        ''' <summary>
        ''' Returns a new instance bound to provider, with ModuleId 0 and SortWeight -1. Nothing is
        ''' stored until Save is called.
        ''' </summary>
        Public Shared Function Create(ByVal provider As Provider) As [Module]
            If (provider Is Nothing) Then
                Throw New ArgumentNullException("provider")
            End If

            Return New [Module](provider)
        End Function

        Public Shared Function CheckName(ByVal provider As Provider, ByVal moduleId As Integer, ByVal name As String) As Boolean

            If (provider Is Nothing) Then
                Throw New ArgumentNullException("provider")
            End If

            ' Passes both moduleId and name to provider.[Module].CheckName and returns its Boolean
            ' unchanged.
            Return provider.[Module].CheckName(moduleId, name)
        End Function

        ''' <summary>
        ''' For example, moduleId 0 or a negative id becomes LicenseType.NotDefined and therefore
        ''' TypeCountModule.NotDefined. An id inside the enum's range is cast and then classified by
        ''' the overload below.
        ''' </summary>
        Public Shared Function GetTypeCountModule(ByVal moduleId As Integer) As TypeCountModule
            Dim licenseType As GartaNia.Fundamentals.Model.License.LicenseType = GetLicenseTypeByModuleId(moduleId)

            Return GetTypeCountModule(licenseType)
        End Function

        ''' <summary>
        ''' Fixed table from license type to count category. Each named case returns IsCountModule
        ''' or NotIsCountModule, and NotDefined maps to NotDefined.
        ''' </summary>
        Public Shared Function GetTypeCountModule(ByVal licneseType As GartaNia.Fundamentals.Model.License.LicenseType) As TypeCountModule
            Select Case licneseType
                Case GartaNia.Fundamentals.Model.License.LicenseType.NotDefined
                    Return TypeCountModule.NotDefined
                Case GartaNia.Fundamentals.Model.License.LicenseType.InitialNotesTimeEntry
                    Return TypeCountModule.IsCountModule
                Case GartaNia.Fundamentals.Model.License.LicenseType.MobileScanInbox
                    Return TypeCountModule.IsCountModule
                Case GartaNia.Fundamentals.Model.License.LicenseType.MyOfficeNow
                    Return TypeCountModule.IsCountModule
                Case GartaNia.Fundamentals.Model.License.LicenseType.Concordance
                    Return TypeCountModule.NotIsCountModule
                Case GartaNia.Fundamentals.Model.License.LicenseType.Endorsement
                    Return TypeCountModule.NotIsCountModule
                Case GartaNia.Fundamentals.Model.License.LicenseType.LoginStation
                    Return TypeCountModule.NotIsCountModule
                Case GartaNia.Fundamentals.Model.License.LicenseType.LoginStationSitepack
                    Return TypeCountModule.IsCountModule
                Case GartaNia.Fundamentals.Model.License.LicenseType.NotesLimit
                    Return TypeCountModule.NotIsCountModule
                Case GartaNia.Fundamentals.Model.License.LicenseType.Profiling
                    Return TypeCountModule.NotIsCountModule
                Case GartaNia.Fundamentals.Model.License.LicenseType.Redaction
                    Return TypeCountModule.NotIsCountModule
                Case GartaNia.Fundamentals.Model.License.LicenseType.SitepackAddRemove
                    Return TypeCountModule.NotIsCountModule
                Case GartaNia.Fundamentals.Model.License.LicenseType.CaseLink
                    Return TypeCountModule.NotIsCountModule
                Case GartaNia.Fundamentals.Model.License.LicenseType.CaseLinkDetails
                    Return TypeCountModule.NotIsCountModule
                Case GartaNia.Fundamentals.Model.License.LicenseType.CasePoint
                    Return TypeCountModule.NotIsCountModule
                Case GartaNia.Fundamentals.Model.License.LicenseType.Laserfiche
                    Return TypeCountModule.NotIsCountModule
                Case GartaNia.Fundamentals.Model.License.LicenseType.WebTimeEntries
                    Return TypeCountModule.NotIsCountModule
                Case GartaNia.Fundamentals.Model.License.LicenseType.MinimunBase
                    Return TypeCountModule.NotIsCountModule
                Case GartaNia.Fundamentals.Model.License.LicenseType.OCR
                    Return TypeCountModule.IsCountModule
                Case GartaNia.Fundamentals.Model.License.LicenseType.Advolution
                    Return TypeCountModule.IsCountModule
                Case GartaNia.Fundamentals.Model.License.LicenseType.Export
                    Return TypeCountModule.NotIsCountModule
                Case GartaNia.Fundamentals.Model.License.LicenseType.AutoMail
                    Return TypeCountModule.NotIsCountModule
                Case GartaNia.Fundamentals.Model.License.LicenseType.MobileExhibits4like
                    Return TypeCountModule.NotIsCountModule
                Case GartaNia.Fundamentals.Model.License.LicenseType.PhoenixFD
                    Return TypeCountModule.NotIsCountModule
                Case GartaNia.Fundamentals.Model.License.LicenseType.FoldersAutoImport
                    Return TypeCountModule.IsCountModule
                Case GartaNia.Fundamentals.Model.License.LicenseType.FoldersMetadataAutoImport
                    Return TypeCountModule.NotIsCountModule
                Case GartaNia.Fundamentals.Model.License.LicenseType.CashTimeEntries
                    Return TypeCountModule.NotIsCountModule
                Case GartaNia.Fundamentals.Model.License.LicenseType.CashAccountingPostfinance
                    Return TypeCountModule.NotIsCountModule
                Case GartaNia.Fundamentals.Model.License.LicenseType.UploadCustDB
                    Return TypeCountModule.NotIsCountModule
                Case GartaNia.Fundamentals.Model.License.LicenseType.OutlookClient
                    Return TypeCountModule.NotIsCountModule
                Case GartaNia.Fundamentals.Model.License.LicenseType.VersionControl
                    Return TypeCountModule.NotIsCountModule
                Case GartaNia.Fundamentals.Model.License.LicenseType.DMS
                    Return TypeCountModule.NotIsCountModule
                Case GartaNia.Fundamentals.Model.License.LicenseType.RelativityRip
                    Return TypeCountModule.NotIsCountModule
                Case GartaNia.Fundamentals.Model.License.LicenseType.Bexio
                    Return TypeCountModule.IsCountModule
                ' These numeric values have no named case above, and each of them is classified as
                ' NotIsCountModule by its number.
                Case CType(39, GartaNia.Fundamentals.Model.License.LicenseType), CType(41, GartaNia.Fundamentals.Model.License.LicenseType), CType(42, GartaNia.Fundamentals.Model.License.LicenseType), CType(43, GartaNia.Fundamentals.Model.License.LicenseType), CType(44, GartaNia.Fundamentals.Model.License.LicenseType), CType(45, GartaNia.Fundamentals.Model.License.LicenseType), CType(46, GartaNia.Fundamentals.Model.License.LicenseType), CType(47, GartaNia.Fundamentals.Model.License.LicenseType), CType(49, GartaNia.Fundamentals.Model.License.LicenseType), CType(52, GartaNia.Fundamentals.Model.License.LicenseType)
                    Return TypeCountModule.NotIsCountModule
                Case CType(50, GartaNia.Fundamentals.Model.License.LicenseType)
                    Return TypeCountModule.NotIsCountModule
                ' Any value not listed yields NotDefined, including an in-range id that
                ' GetLicenseTypeByModuleId cast without a matching member.
                Case Else
                    Return TypeCountModule.NotDefined
            End Select
        End Function

        ''' <summary>
        ''' Accepts ids from 1 up to the largest value reported by Enums.Convert.GetMaxEnumValue for
        ''' LicenseType and casts them directly, without checking that the value is a defined
        ''' member. For example, 0, a negative id or an id above that maximum returns NotDefined.
        ''' </summary>
        Public Shared Function GetLicenseTypeByModuleId(ByVal moduleId As Integer) As GartaNia.Fundamentals.Model.License.LicenseType
            If moduleId > 0 And moduleId <= Enums.Convert.GetMaxEnumValue(GetType(GartaNia.Fundamentals.Model.License.LicenseType)) Then
                Return CType(moduleId, GartaNia.Fundamentals.Model.License.LicenseType)
            End If

            Return GartaNia.Fundamentals.Model.License.LicenseType.NotDefined
        End Function

#End Region

    End Class
End Namespace
