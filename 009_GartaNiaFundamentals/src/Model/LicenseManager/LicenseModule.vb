' Represents one module row of a licence: its column values, a lazily loaded Module, XML output,
' and shared load, save, delete and create helpers that hand the work to provider.LicenseModule.
' Instances come from Create or Clone, and the provider stored at construction is what Save,
' Delete and the Module property later use through Me.Provider. Clone copies a row onto another
' licence id, and PackXml writes a row under a parent XML element. IsCorrectInteger checks a
' proposed Count against hardcoded rules looked up by module id, without reading any instance
' field.
Namespace Model.LicenseManager

    ''' <summary>
    ''' One module entry of a licence, with its own expiry and an optional user count.
    ''' </summary>
    Public Class LicenseModule

        Inherits GartaNiaObject

#Region " Variables "

#Region " Column variables "

        ''' <summary>
        ''' Row key passed to Delete. Clone leaves it at its default of 0.
        ''' </summary>
        Private _LicenseModuleId As Integer
        Private _LicenseId As Integer
        Private _ModuleId As Integer
        Private _Expire As Date
        Public Const CreatedByMaxLength As Integer = 50
        Private _CreatedBy As String
        Private _Created As Date
        ''' <summary>
        ''' Starts at 0. IsCorrectInteger accepts 0 for every count type except a mandatory count
        ''' module.
        ''' </summary>
        Private _Count As Integer = 0
        ''' <summary>
        ''' Stored, copied by Clone and written by PackXml. IsCorrectInteger does not read it.
        ''' </summary>
        Private _IsCountModule As Boolean

#End Region

#Region " Object variables "

        ''' <summary>
        ''' Backing cache for the Module property. It stays Nothing until that property is first
        ''' read.
        ''' </summary>
        Private _Module As [Module]

#End Region

#End Region

#Region " Constructors "

        ''' <summary>
        ''' Friend, so code outside the assembly must use Create, which rejects a Nothing provider.
        ''' This constructor does not check the provider itself.
        ''' </summary>
        Friend Sub New(ByVal provider As GartaNia.Fundamentals.Model.Provider)
            MyBase.New(provider)
        End Sub

#End Region

#Region " Properties "

#Region " Column properties "

        Public Property LicenseModuleId() As Integer
            Get
                Return _LicenseModuleId
            End Get
            Set(ByVal Value As Integer)
                _LicenseModuleId = Value
            End Set
        End Property

        Public Property LicenseId() As Integer
            Get
                Return _LicenseId
            End Get
            Set(ByVal Value As Integer)
                _LicenseId = Value
            End Set
        End Property

        Public Property ModuleId() As Integer
            Get
                Return _ModuleId
            End Get
            Set(ByVal Value As Integer)
                _ModuleId = Value
            End Set
        End Property

        Public Property Expire() As Date
            Get
                Return _Expire
            End Get
            Set(ByVal Value As Date)
                ' Date only, so time of day is discarded.
                _Expire = Value.Date
            End Set
        End Property

        Public Property CreatedBy() As String
            Get
                Return _CreatedBy
            End Get
            Set(ByVal Value As String)
                _CreatedBy = Value
            End Set
        End Property

        Public Property Created() As Date
            Get
                Return _Created
            End Get
            Set(ByVal Value As Date)
                _Created = Value
            End Set
        End Property

        Public Property Count() As Integer
            Get
                Return _Count
            End Get
            Set(ByVal Value As Integer)
                _Count = Value
            End Set
        End Property

#End Region

#Region " Object properties "

        Public ReadOnly Property [Module]() As [Module]
            Get
                ' Cached after the first load. Changing ModuleId later does not reload it.
                If _Module Is Nothing Then
                    _Module = [Module].LoadById(Me.Provider, ModuleId)
                End If

                Return _Module
            End Get
        End Property

#End Region

        Public Property IsCountModule() As Boolean
            Get
                Return _IsCountModule
            End Get
            Set(ByVal Value As Boolean)
                _IsCountModule = Value
            End Set
        End Property

#End Region

#Region " Methods "

#Region "XML"

        ''' <summary>
        ''' parentElement must belong to a document, because OwnerDocument creates the child. The
        ''' "id" attribute carries ModuleId, not LicenseModuleId. Expire, LicenseId, Created and
        ''' CreatedBy are not written, and each call appends another "module" element.
        ''' </summary>
        Public Sub PackXml(ByVal parentElement As System.Xml.XmlElement)

            Dim element As System.Xml.XmlElement

            element = parentElement.OwnerDocument.CreateElement("module")
            parentElement.AppendChild(element)

            'Write license module id
            SetAttribute(element, "id", Me.ModuleId)

            'Write count
            SetAttribute(element, "count", Me.Count)

            'Write is count module flag
            SetAttribute(element, "isCountModule", Me.IsCountModule)
        End Sub

#End Region

#Region " Shared "

        ''' <summary>
        ''' Rejects a Nothing provider, then returns whatever list provider.LicenseModule gives for
        ''' that licence id.
        ''' </summary>
        Public Shared Function LoadByLicenseId(ByVal provider As GartaNia.Fundamentals.Model.Provider, ByVal licenseId As Integer) As GartaNiaObjectList(Of LicenseModule)

            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            Return provider.LicenseModule.LoadByLicenseId(licenseId)
        End Function

        ''' <summary>
        ''' Looks up the single row for a licence and module pair. What comes back when no row
        ''' matches is decided by the provider.
        ''' </summary>
        Public Shared Function LoadByLicenseIdModuleId(ByVal provider As GartaNia.Fundamentals.Model.Provider, ByVal licenseId As Integer, ByVal moduleId As Integer) As LicenseModule

            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            Return provider.LicenseModule.LoadByLicenseIdModuleId(licenseId, moduleId)
        End Function

        ''' <summary>
        ''' Instance method that takes its provider as an argument instead of using Me.Provider.
        ''' </summary>
        Public Function LoadAllowedModules(ByVal provider As GartaNia.Fundamentals.Model.Provider) As GartaNiaObjectList(Of [Module])
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            ' Uses the provider passed in together with this instance's LicenseId and ModuleId.
            Return provider.LicenseModule.LoadAllowedModules(LicenseId, ModuleId)
        End Function

#End Region

#Region " Save "

        ''' <summary>
        ''' Saves through the provider this instance was created with.
        ''' </summary>
        Public Sub Save()
            Me.Provider.LicenseModule.Save(Me)
        End Sub

        ''' <summary>
        ''' The provider is checked before the list, so a Nothing provider throws even when the list
        ''' is empty.
        ''' </summary>
        Public Shared Sub SaveList(ByVal provider As GartaNia.Fundamentals.Model.Provider, ByVal licenseModuleList As GartaNiaObjectList(Of LicenseModule))

            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            ' A Nothing or empty list returns without calling the provider.
            If licenseModuleList Is Nothing OrElse licenseModuleList.Count = 0 Then
                Exit Sub
            End If
            provider.LicenseModule.SaveList(licenseModuleList)

        End Sub

#End Region

#Region " Delete "

        ''' <summary>
        ''' Passes the current LicenseModuleId, which is still 0 on a fresh or cloned instance.
        ''' </summary>
        Public Sub Delete()
            Me.Provider.LicenseModule.Delete(Me.LicenseModuleId)
        End Sub

        ''' <summary>
        ''' Unlike the other shared helpers, it does not check provider, so Nothing fails with a
        ''' NullReferenceException.
        ''' </summary>
        Public Shared Sub Delete(ByVal provider As GartaNia.Fundamentals.Model.Provider, ByVal licenseModuleId As Integer)
            provider.LicenseModule.Delete(licenseModuleId)
        End Sub

#End Region

#Region " Reload "

        ''' <summary>
        ''' Empty, so calling it leaves every field and the cached Module unchanged.
        ''' </summary>
        Public Overrides Sub Reload()
        End Sub

#End Region

#Region " Create "

        ''' <summary>
        ''' Only public way to get a new instance. All fields keep their defaults, for example Count
        ''' 0 and ModuleId 0.
        ''' </summary>
        Public Shared Function Create(ByVal provider As GartaNia.Fundamentals.Model.Provider) As LicenseModule
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            Return New LicenseModule(provider)
        End Function

#End Region

#Region " Clone "

        ''' <summary>
        ''' LicenseModuleId, Created and CreatedBy are not copied, so the copy has no row id of its
        ''' own.
        ''' </summary>
        Friend Function Clone(ByVal newLicenseId As Integer) As LicenseModule
            ' For example, Clone(7) on a row with ModuleId 3, Count 5 and IsCountModule True
            ' returns an unsaved object with LicenseId 7, ModuleId 3, Count 5 and IsCountModule
            ' True.
            Dim newLicenseModule As LicenseModule
            newLicenseModule = LicenseModule.Create(Me.Provider)
            With newLicenseModule
                .LicenseId = newLicenseId
                .ModuleId = Me.ModuleId
                ' Expire is already date-only, so passing it back through the setter changes
                ' nothing.
                .Expire = Me.Expire
                .Count = Me.Count
                .IsCountModule = Me.IsCountModule
            End With
            Return newLicenseModule
        End Function

#End Region

#Region " Error checking "

        ' Mandatory count for count modules.  if True then must be > 0 else can be 0 only
        Public Shared Function IsCorrectInteger(ByVal value As Integer, ByVal moduleId As Integer,
                                                typeProperty As TypeEditableProperty,
                                                Optional ByRef errorDescrType As TypeErrorDescr = TypeErrorDescr.NoError) As Boolean

            ' Only Count is accepted; any other property throws.
            If typeProperty <> TypeEditableProperty.Count Then
                ' typeProperty appears in the message as its enum value.
                Throw New Exception($"Not allow type property ""{typeProperty}"" in function IsCorrectInteger")
            End If

            ' The rule comes from the hardcoded info for the module id, not from this instance's
            ' IsCountModule.
            Dim hardcodedLicInfo As Model.License.License.HardcodedLicenseTypeInfo = Model.License.License.GetHardcodedLicenseTypeInfo(moduleId)

            ' errorDescrType is set on every matched branch, even when the result is True, so it
            ' names the rule that was applied rather than signalling a failure. For example, a
            ' mandatory count module with value 2 returns True, yet errorDescrType is NeedMore.
            Dim countModuleType As Model.License.License.TypeCountModule = hardcodedLicInfo.CountModuleType

            Select Case countModuleType
                Case Model.License.License.TypeCountModule.IsCountModule  'Is count module

                    Select Case typeProperty
                        Case TypeEditableProperty.Count
                            ' Mandatory count modules need at least 1, so 0 gives False with
                            ' NeedMore. Optional ones accept 0.
                            If hardcodedLicInfo.IsMandatoryCount Then
                                errorDescrType = TypeErrorDescr.NeedMore
                                Return value > 0
                            Else
                                errorDescrType = TypeErrorDescr.NeedMoreOrEqual
                                Return value >= 0
                            End If
                    End Select

                ' Module types without a defined count rule accept any non-negative count: 0 and
                ' 10 both return True, and -1 returns False.
                Case Model.License.License.TypeCountModule.NotDefined
                    errorDescrType = TypeErrorDescr.NeedMoreOrEqual
                    Return value >= 0
                ' Non-count modules must have exactly 0. A value of 1 returns False with
                ' NeedEqual.
                Case Model.License.License.TypeCountModule.NotIsCountModule
                    errorDescrType = TypeErrorDescr.NeedEqual
                    Return value = 0
            End Select

            ' Reached only for a count type not listed above. errorDescrType then keeps the
            ' caller's value.
            Return False

        End Function

#End Region

#Region "enums"
        ''' <summary>
        ''' Count is the only member, and IsCorrectInteger throws for any other value.
        ''' </summary>
        Public Enum TypeEditableProperty As Integer
            Count = 0
        End Enum
        ''' <summary>
        ''' NoError is the default for the optional ByRef in IsCorrectInteger.
        ''' </summary>
        Public Enum TypeErrorDescr As Integer
            ''' <summary>
            ''' -1 marks the state before any rule is applied. The other members tell a caller which
            ''' comparison a value failed, or would have had to meet.
            ''' </summary>
            NoError = -1
            NeedEqual = 0
            NeedMoreOrEqual = 1
            NeedMore = 2
        End Enum

#End Region

#End Region

    End Class

End Namespace
