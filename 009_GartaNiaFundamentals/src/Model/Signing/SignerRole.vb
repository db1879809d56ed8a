' Models a signer role: an id, a role type, a name, a signer kind, an optional linked picker field
' and two validation settings, with an XML round trip and persistence. The related SignerRoleType
' and Field objects are cached in fields. They are loaded through the Provider only when their
' indexed accessor is called with True. The id setters drop a cached object whose id no longer
' matches. Persistence and lookup calls check the provider and then forward to
' provider.SignerRole. Instances come only from Create or FromXml, because the constructor is
' private.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.MetaForms
Imports GartaNia.Fundamentals.Model.Setting

Namespace Model.Signing
  Public Class SignerRole
    Inherits GartaNiaObject
#Region " Properties "

    Private _RoleId As Int32
    Public Property RoleId() As Int32
      Get
        Return _RoleId
      End Get
      Set(ByVal value As Int32)
        _RoleId = value
      End Set
    End Property

    ''' <summary>
    ''' A role counts as new until Save stores a nonzero id, so a freshly created role with RoleId 0
    ''' reports True here.
    ''' </summary>
    Public Overrides ReadOnly Property IsNewObject() As Boolean
      Get
        Return Me.RoleId = 0
      End Get
    End Property

    ''' <summary>
    ''' True only for role ids 1 and 2; every other id, including 0 for an unsaved role, gives
    ''' False.
    ''' </summary>
    Public ReadOnly Property IsDefault() As Boolean
      Get
        Return ((Me.RoleId = 1) OrElse (Me.RoleId = 2))
      End Get
    End Property

    Private _RoleTypeId As Int32
    ''' <summary>
    ''' The setter keeps the cached role type consistent with the id: if the cache holds type 5 and
    ''' the id is set to 7, the cache is cleared and the next RoleType(True) loads type 7; setting 5
    ''' again keeps it.
    ''' </summary>
    Public Property RoleTypeId() As Int32
      Get
        Return _RoleTypeId
      End Get
      Set(ByVal value As Int32)
        _RoleTypeId = value
        If Me._RoleType IsNot Nothing Then
          If Me._RoleType.RoleTypeId <> _RoleTypeId Then
            Me._RoleType = Nothing
          End If
        End If
      End Set
    End Property

    Private _RoleType As SignerRoleType
    ''' <summary>
    ''' As the default property, it can be read as role(True). With False it never touches the
    ''' provider and returns only what is cached, possibly Nothing. With True it loads once when the
    ''' id is above 0 and caches the result. The setter stores the object without changing
    ''' RoleTypeId.
    ''' </summary>
    Default Public Property RoleType(ByVal loadIfNotLoaded As Boolean) As SignerRoleType
      Get
        If Me._RoleType Is Nothing Then
          If (Me.RoleTypeId > 0) Then
            If (loadIfNotLoaded) Then
              Me._RoleType = SignerRoleType.LoadById(Me.Provider, Me.RoleTypeId)
            End If
          End If
        End If

        Return Me._RoleType
      End Get
      Set(ByVal value As SignerRoleType)
        Me._RoleType = value
      End Set
    End Property

    ''' <summary>
    ''' Reading this name may trigger a provider load. The second RoleType(True) call reuses the
    ''' object cached by the first, so the type is loaded at most once when it exists. An id of 0 or
    ''' a failed lookup yields an empty string.
    ''' </summary>
    Public ReadOnly Property RoleTypeName() As String
      Get
        If (Me.RoleType(True) IsNot Nothing) Then
          Return Me.RoleType(True).DisplayName
        End If

        Return String.Empty
      End Get
    End Property

    ''' <summary>
    ''' Exposed for callers; the RoleName setter does not check it.
    ''' </summary>
    Public Const ROLE_NAME_MAX_LENGTH As Integer = 30

    Private _RoleName As String
    Public Property RoleName() As String
      Get
        ' A role read from XML without a roleName attribute, or never given a name, reports an
        ' empty string rather than Nothing.
        If _RoleName Is Nothing Then _RoleName = String.Empty
        Return _RoleName
      End Get
      Set(ByVal value As String)
        _RoleName = value
      End Set
    End Property

    Public ReadOnly Property DisplayName() As String
      Get
        ' The stored name is used as a label key and resolved through the provider, so the shown
        ' text can differ from RoleName.
        Return GartaNia.Fundamentals.Label.GetLabel(Me.RoleName, Me.Provider)
      End Get
    End Property

    Private _SignerType As SignerType
    Public Property SignerType() As SignerType
      Get
        Return Me._SignerType
      End Get
      Set(value As SignerType)
        Me._SignerType = value
      End Set
    End Property

    Public ReadOnly Property SignerTypeString As String
      Get
        Return EnumValueToLabel.EnumValueToString(Me.SignerType)
      End Get
    End Property

    Private _LinkedPickerId As Int32
    ''' <summary>
    ''' Follows the same rule as RoleTypeId: a cached picker whose FieldId differs from the new
    ''' value is discarded, so a later LinkedPicker(True) loads the matching field.
    ''' </summary>
    Public Property LinkedPickerId As Int32
      Get
        Return Me._LinkedPickerId
      End Get
      Set(value As Int32)
        Me._LinkedPickerId = value
        If Me._LinkedPicker IsNot Nothing Then
          If Me._LinkedPicker.FieldId <> _LinkedPickerId Then
            Me._LinkedPicker = Nothing
          End If
        End If
      End Set
    End Property

    Private _LinkedPicker As Field
    ''' <summary>
    ''' The lookup is skipped when the id is 0 or less. In that case, or when called with False, it
    ''' returns only the cached field.
    ''' </summary>
    Public Property LinkedPicker(ByVal loadIfNotLoaded As Boolean) As Field
      Get
        If Me._LinkedPicker Is Nothing Then
          If loadIfNotLoaded AndAlso (Me.LinkedPickerId > 0) Then
            Me._LinkedPicker = Field.LoadByFieldId(Me.Provider, Me.LinkedPickerId)
          End If
        End If

        Return Me._LinkedPicker
      End Get
      Set(value As Field)
        Me._LinkedPicker = value
      End Set
    End Property

    ''' <summary>
    ''' Like RoleTypeName, it may load the field on first read; the second call uses the cache
    ''' filled by the first.
    ''' </summary>
    Public ReadOnly Property LinkedPickerName As String
      Get
        If Me.LinkedPicker(True) IsNot Nothing Then
          Return Me.LinkedPicker(True).DisplayName
        End If

        Return String.Empty
      End Get
    End Property

    Private _ImageIndex As Int32 = 0
    Public Property ImageIndex() As Int32
      Get
        Return _ImageIndex
      End Get
      Set(ByVal value As Int32)
        _ImageIndex = value
      End Set
    End Property

    Private _SignerRole As SigningEnums.SignerRole = SigningEnums.SignerRole.Undefined
    ''' <summary>
    ''' Starts as Undefined until set or read from XML.
    ''' </summary>
    Public Property SignerRoleCP() As SigningEnums.SignerRole
      Get
        Return _SignerRole
      End Get
      Set(value As SigningEnums.SignerRole)
        _SignerRole = value
      End Set
    End Property

    ''' <summary>
    ''' Reads and writes the same backing value as SignerRoleCP, so both names always agree.
    ''' </summary>
    Public Property cpi() As SigningEnums.SignerRole
      Get
        Return SignerRoleCP
      End Get
      Set(value As SigningEnums.SignerRole)
        SignerRoleCP = value
      End Set
    End Property

    Public ReadOnly Property SignerRoleString() As String
      Get
        Return EnumValueToLabel.EnumValueToString(Me.SignerRoleCP)
      End Get
    End Property

    ''' <summary>
    ''' The value -1 is the default and is shown as the system-setting label; any other value is
    ''' treated as a SecurityLevelType.
    ''' </summary>
    Private _ValidationType As Integer = -1
    Public Property ValidationType() As Integer
      Get
        Return _ValidationType
      End Get
      Set(value As Integer)
        _ValidationType = value
      End Set
    End Property

    Public ReadOnly Property ValidationTypeString() As String
      Get
        ' Only -1 takes this branch. Every other number, including ones with no named enum member,
        ' is cast and turned into text.
        If ValidationType = -1 Then
          Return GartaNia.Fundamentals.Label.GetLabel("@General_UseSystemSetting")
        Else
          Return EnumValueToLabel.EnumValueToString(CType(ValidationType, SigningEnums.SecurityLevelType))
        End If

      End Get
    End Property

    ''' <summary>
    ''' Also defaults to -1 for the system setting, but non-default values are interpreted through a
    ''' different enum than ValidationType.
    ''' </summary>
    Private _DigitalValidationType As Integer = -1
    Public Property DigitalValidationType() As Integer
      Get
        Return _DigitalValidationType
      End Get
      Set(value As Integer)
        _DigitalValidationType = value
      End Set
    End Property

    Public ReadOnly Property DigitalValidationTypeString() As String
      Get
        If DigitalValidationType = -1 Then
          Return GartaNia.Fundamentals.Label.GetLabel("@General_UseSystemSetting")
        Else
          ' Two steps: the enum value becomes a label key through EnumValueToStringNew, then that
          ' key is resolved by GetLabel.
          Return GartaNia.Fundamentals.Label.GetLabel(EnumValueToLabel.EnumValueToStringNew(CType(DigitalValidationType, SettingDropDownItemNew), True))
        End If
      End Get
    End Property

#End Region

#Region " Constructor / Create / Clone "

    Private Sub New(provider As Model.Provider)
      MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' The only public way to build an empty role. Unlike FromXml, it rejects a missing provider up
    ''' front.
    ''' </summary>
    Public Shared Function Create(ByVal provider As Provider) As SignerRole
      If (provider Is Nothing) Then Throw New ArgumentNullException("provider")
      Return New SignerRole(provider)
    End Function

    ''' <summary>
    ''' Writes the same attributes as ToXml but never nests the role type or linked picker objects,
    ''' so only the role's own values take part in the comparison.
    ''' </summary>
    Public Overrides Function ToXmlForObjectAlteredCheck(parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
      Dim element = MyBase.ToXml(parentElement)
      SetAttribute(element, "roleId", Me.RoleId)
      SetAttribute(element, "roleTypeId", Me.RoleTypeId)
      If Not String.IsNullOrEmpty(Me.RoleName) Then SetAttribute(element, "roleName", Me.RoleName)
      SetAttribute(element, "signerType", Me.SignerType)
      SetAttribute(element, "linkedPickerId", Me.LinkedPickerId)
      SetAttribute(element, "signerRole", Me.SignerRoleCP)
      SetAttribute(element, "validationType", Me.ValidationType)
      SetAttribute(element, "digitalValidationType", Me.DigitalValidationType)
      Return element
    End Function

    Public Overrides Function ToXml(parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
      Dim element = MyBase.ToXml(parentElement)
      SetAttribute(element, "roleId", Me.RoleId)
      SetAttribute(element, "roleTypeId", Me.RoleTypeId)

      ' False is passed so that serializing never loads the type; it is nested only when it is
      ' already cached.
      If (Me.RoleType(False) IsNot Nothing) Then
        Me.RoleType(False).ToXml(element, "roleType")
      End If

      If Not String.IsNullOrEmpty(Me.RoleName) Then SetAttribute(element, "roleName", Me.RoleName)
      SetAttribute(element, "signerType", Me.SignerType)
      SetAttribute(element, "linkedPickerId", Me.LinkedPickerId)

      ' The picker is likewise nested only if already cached, with no provider call.
      If (Me.LinkedPicker(False) IsNot Nothing) Then
        Me.LinkedPicker(False).ToXml(element, "linkedPicker")
      End If

      SetAttribute(element, "signerRole", Me.SignerRoleCP)
      SetAttribute(element, "validationType", Me.ValidationType)
      SetAttribute(element, "digitalValidationType", Me.DigitalValidationType)
      Return element
    End Function

    ''' <summary>
    ''' Returns the role parsed from the first child of the first child element whose name matches,
    ''' or Nothing when no such element or child exists. It is used for both nested roleType and
    ''' linkedPicker blocks and for direct lookups.
    ''' </summary>
    Public Overloads Shared Function FromXml(provider As Provider, parentElement As System.Xml.XmlElement, name As String) As SignerRole
      If (parentElement.HasChildNodes) Then
        For Each element As System.Xml.XmlNode In parentElement.ChildNodes
          If element.Name = name Then
            Dim el = TryCast(element, System.Xml.XmlElement)
            If (el IsNot Nothing) Then
              If el.FirstChild IsNot Nothing Then
                Dim ell = TryCast(el.FirstChild, System.Xml.XmlElement)
                Return FromXml(provider, ell)
              End If
            End If
          End If
        Next
      End If

      Return Nothing
    End Function

    ''' <summary>
    ''' Rejects any element not named SignerRole. The provider is not validated here.
    ''' </summary>
    Public Overloads Shared Function FromXml(provider As Provider, currentElement As System.Xml.XmlElement) As SignerRole
      If (currentElement.Name <> GetType(SignerRole).Name) Then
        Throw New ArgumentException(String.Format("The tag name of the current element " & _
          "in the XML is not correct. Expected: {0}. Was {1}.", GetType(SignerRole).Name, currentElement.Name))
      End If

      Dim result As New SignerRole(provider)
      With result
        .RoleId = GetInteger(currentElement, "roleId")
        ' The id must be set before the nested role type is assigned. The setter clears a cached
        ' object whose id differs, and assigning the object first with a mismatched id would lose
        ' it.
        .RoleTypeId = GetInteger(currentElement, "roleTypeId")

        If (currentElement("roleType") IsNot Nothing) Then
          .RoleType(False) = SignerRoleType.FromXml(provider, currentElement, "roleType")
        End If

        ' roleName and linkedPickerId are optional attributes; when absent, the name stays empty
        ' and the picker id stays 0.
        If currentElement.Attributes("roleName") IsNot Nothing Then .RoleName = GetString(currentElement, "roleName")
        .SignerType = CType(GetInteger(currentElement, "signerType"), SignerType)

        If currentElement.Attributes("linkedPickerId") IsNot Nothing Then
          .LinkedPickerId = GetInteger(currentElement, "linkedPickerId")
        End If

        ' Assigned after LinkedPickerId for the same reason as the role type, so the setter cannot
        ' discard it.
        If (currentElement("linkedPicker") IsNot Nothing) Then
          .LinkedPicker(False) = Field.FromXml(provider, currentElement, "linkedPicker")
        End If

        .SignerRoleCP = CType(GetInteger(currentElement, "signerRole"), SigningEnums.SignerRole)
        .ValidationType = GetInteger(currentElement, "validationType")
        .DigitalValidationType = GetInteger(currentElement, "digitalValidationType")
      End With
      Return result
    End Function

#End Region

#Region " Instance Methods "

    ''' <summary>
    ''' Stores the id returned by the provider, so a new role becomes a saved one: RoleId 0 becomes,
    ''' for example, 12, and IsNewObject turns False.
    ''' </summary>
    Public Function Save() As Int32
      Me.RoleId = Save(Me.Provider, Me)
      Return Me.RoleId
    End Function

    Public Sub Delete()
      Delete(Me.Provider, Me.RoleId)
    End Sub

    ''' <summary>
    ''' Hides the base Clone only to return the typed result.
    ''' </summary>
    Public Shadows Function Clone() As SignerRole
      Return CType(MyBase.Clone(), SignerRole)
    End Function

    ''' <summary>
    ''' For NoSigning it returns the raw ValidationType, possibly -1, and leaves the ByRef argument
    ''' untouched. For password or security-level signing it writes the raw DigitalValidationType
    ''' into the ByRef argument and returns that setting converted by Signer for the given signing
    ''' type.
    ''' </summary>
    Public Function GetAccountValidationType(SigningType As SigningEnums.SigningType, ByRef AccountValidationSetting As Integer) As Integer
      Select Case SigningType
        Case SigningEnums.SigningType.NoSigning
          Return Me.ValidationType
        Case SigningEnums.SigningType.SigningByPassword, SigningEnums.SigningType.SigningBySecurityLevel
          AccountValidationSetting = Me.DigitalValidationType

          Return Signer.ConvertSettingToSecurityLevelType(Me.DigitalValidationType, SigningType)
      End Select
    End Function

#End Region

#Region " Methods "

    ''' <summary>
    ''' Throws ArgumentException for a missing provider, as do Delete, LoadById, LoadAll and
    ''' LoadByRoleType, while Create and the Check methods throw ArgumentNullException.
    ''' </summary>
    Public Shared Function Save(provider As Provider, signerRole As SignerRole) As Int32
      If (provider Is Nothing) Then Throw New ArgumentException("provider is nothing")
      Return provider.SignerRole.Save(signerRole)
    End Function

    Public Shared Sub Delete(provider As Provider, ByVal signerRoleId As Int32)
      If (provider Is Nothing) Then Throw New ArgumentException("provider is nothing")
      provider.SignerRole.Delete(signerRoleId)
    End Sub

    Public Shared Function LoadById(provider As Provider, ByVal signerRoleId As Int32) As SignerRole
      If (provider Is Nothing) Then Throw New ArgumentException("provider is nothing")
      Return provider.SignerRole.LoadById(signerRoleId)
    End Function

    Public Shared Function LoadAll(provider As Provider) As GartaNiaObjectList(Of SignerRole)
      If (provider Is Nothing) Then Throw New ArgumentException("provider is nothing")
      Return provider.SignerRole.LoadAll()
    End Function

    ''' <summary>
    ''' Loads all signer roles for a specified signer role type
    ''' </summary>
    ''' <param name="provider">The provider for the call</param>
    ''' <param name="roleTypeId">The parent signer role type</param>
    ''' <param name="loadOnlySigners">True to load only signer roles, false to load signer roles and proxy roles.</param>
    Public Shared Function LoadByRoleType(provider As Provider, roleTypeId As Int32, ByVal loadOnlySigners As Boolean) As GartaNiaObjectList(Of SignerRole)
      If (provider Is Nothing) Then Throw New ArgumentException("provider is nothing")
      Return provider.SignerRole.LoadByRoleType(roleTypeId, loadOnlySigners)
    End Function

    ''' <summary>
    ''' The role id and role type id are passed through with the name, so the provider's check can
    ''' take the role itself and its type into account.
    ''' </summary>
    Public Shared Function CheckName(provider As Provider, ByVal signerRoleId As Int32, ByVal signerRoleTypeId As Int32, ByVal name As String) As Boolean
      If (provider Is Nothing) Then Throw New ArgumentNullException("provider")
      Return provider.SignerRole.CheckName(signerRoleId, signerRoleTypeId, name)
    End Function

    Public Shared Function CheckLinkedPicker(provider As Provider, ByVal signerRoleId As Int32, ByVal signerRoleTypeId As Int32, ByVal linkedPickerId As Int32) As Boolean
      If (provider Is Nothing) Then Throw New ArgumentNullException("provider")
      Return provider.SignerRole.CheckLinkedPicker(signerRoleId, signerRoleTypeId, linkedPickerId)
    End Function

    Public Shared Function CheckRole(provider As Provider,
                                     ByVal signerRoleId As Int32,
                                     ByVal signerRoleTypeId As Int32,
                                     ByVal signerRole As SigningEnums.SignerRole) As Boolean

      If (provider Is Nothing) Then Throw New ArgumentNullException("provider")
      Return provider.SignerRole.CheckRole(signerRoleId, signerRoleTypeId, signerRole)
    End Function

#End Region

  End Class
End Namespace
