' Models a signer role type: an id, a name used as a label key, two skip flags, a language and a
' signing message id, plus XML round trip and persistence. SignerRole nests this type in its XML
' and loads it by id on demand. Serialization writes only the id when the name is empty, so a type
' can appear as a bare reference. Shared methods validate the provider and forward to
' provider.SignerRoleType.
Namespace Model.Signing
  Public Class SignerRoleType
    Inherits GartaNiaObject

#Region " Properties "

    Private _RoleTypeId As Int32
    Public Property RoleTypeId() As Int32
      Get
        Return _RoleTypeId
      End Get
      Set(ByVal value As Int32)
        _RoleTypeId = value
      End Set
    End Property

    ''' <summary>
    ''' The object is new until Save assigns a nonzero id.
    ''' </summary>
    Public Overrides ReadOnly Property IsNewObject() As Boolean
      Get
        Return Me.RoleTypeId = 0
      End Get
    End Property

    Public ReadOnly Property IsDefault() As Boolean
      Get
        ' Only type id 1 counts as the default type.
        Return (Me.RoleTypeId = 1)
      End Get
    End Property

    Public Const ROLE_TYPE_NAME_MAX_LENGTH As Integer = 30

    ''' <summary>
    ''' Unlike SignerRole.RoleName, this auto-property is not defaulted and can be Nothing.
    ''' </summary>
    Public Property RoleTypeName() As String
    Public ReadOnly Property DisplayName() As String
      Get
        Return GartaNia.Fundamentals.Label.GetLabel(Me.RoleTypeName, Me.Provider)
      End Get
    End Property

    Public Property SkipRequestSigningForm As Boolean = False
    Public Property SkipSigningMarkerEditor As Boolean = False
    Public Property LanguageId As Integer
    Public Property SigningMessageId As Integer

#End Region


#Region " Constructor / Create / Clone "

    Private Sub New(provider As Model.Provider)
      MyBase.New(provider)
    End Sub

    Public Shared Function Create(provider As Provider) As SignerRoleType
      If (provider Is Nothing) Then Throw New ArgumentNullException("provider")
      Return New SignerRoleType(provider)
    End Function

    Public Overrides Function ToXml(parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
      Dim element = MyBase.ToXml(parentElement)
      SetAttribute(element, "roleTypeId", Me.RoleTypeId)
      ' When the name is empty or Nothing, only roleTypeId is written. The flags and ids are then
      ' left out, and reading them back falls to whatever GetBoolean and GetInteger return for a
      ' missing attribute.
      If Not String.IsNullOrEmpty(Me.RoleTypeName) Then
        SetAttribute(element, "roleTypeName", Me.RoleTypeName)
        SetAttribute(element, "skipRequestSigningForm", Me.SkipRequestSigningForm)
        SetAttribute(element, "skipSigningMarkerEditor", Me.SkipSigningMarkerEditor)
        SetAttribute(element, "languageId", Me.LanguageId)
        SetAttribute(element, "signingMessageId", Me.SigningMessageId)
      End If
      Return element
    End Function

    ''' <summary>
    ''' Finds the first child element with the given name and parses its first child. It returns
    ''' Nothing if there is no match or the match has no children.
    ''' </summary>
    Public Overloads Shared Function FromXml(provider As Provider, parentElement As System.Xml.XmlElement, name As String) As SignerRoleType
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
    ''' Throws ArgumentException unless the element is named SignerRoleType.
    ''' </summary>
    Public Overloads Shared Function FromXml(provider As Provider, currentElement As System.Xml.XmlElement) As SignerRoleType
      If (currentElement.Name <> GetType(SignerRoleType).Name) Then
        Throw New ArgumentException(String.Format("The tag name of the current element " & _
          "in the XML is not correct. Expected: {0}. Was {1}.", GetType(SignerRoleType).Name, currentElement.Name))
      End If

      Dim result As New SignerRoleType(provider)
      With result
        .RoleTypeId = GetInteger(currentElement, "roleTypeId")
        ' The name is read only when the attribute exists. Without it, RoleTypeName stays Nothing
        ' and the object carries just the id and defaults.
        If currentElement.Attributes("roleTypeName") IsNot Nothing Then
          .RoleTypeName = GetString(currentElement, "roleTypeName")
        End If
        .SkipRequestSigningForm = GetBoolean(currentElement, "skipRequestSigningForm")
        .SkipSigningMarkerEditor = GetBoolean(currentElement, "skipSigningMarkerEditor")
        .LanguageId = GetInteger(currentElement, "languageId")
        .SigningMessageId = GetInteger(currentElement, "signingMessageId")
      End With
      Return result
    End Function

#End Region


#Region " Instance Methods "

    ''' <summary>
    ''' Writes the provider's returned id back, so IsNewObject becomes False after a save that
    ''' returns a nonzero id.
    ''' </summary>
    Public Function Save() As Int32
      Me.RoleTypeId = Save(Me.Provider, Me)
      Return Me.RoleTypeId
    End Function

    Public Sub Delete()
      Delete(Me.Provider, Me.RoleTypeId)
    End Sub

    Public Shadows Function Clone() As SignerRoleType
      Return CType(MyBase.Clone(), SignerRoleType)
    End Function

#End Region

#Region " Methods "

    Public Shared Function Save(provider As Provider, signerRoleType As SignerRoleType) As Int32
      If (provider Is Nothing) Then Throw New ArgumentException("provider is nothing")
      Return provider.SignerRoleType.Save(signerRoleType)
    End Function

    Public Shared Sub Delete(provider As Provider, ByVal signerRoleTypeId As Int32)
      If (provider Is Nothing) Then Throw New ArgumentException("provider is nothing")
      provider.SignerRoleType.Delete(signerRoleTypeId)
    End Sub

    Public Shared Function LoadById(provider As Provider, ByVal signerRoleTypeId As Int32) As SignerRoleType
      If (provider Is Nothing) Then Throw New ArgumentException("provider is nothing")
      Return provider.SignerRoleType.LoadById(signerRoleTypeId)
    End Function

    Public Shared Function LoadAll(provider As Provider) As GartaNiaObjectList(Of SignerRoleType)
      If (provider Is Nothing) Then Throw New ArgumentException("provider is nothing")
      Return provider.SignerRoleType.LoadAll()
    End Function

    ''' <summary>
    ''' Forwards to the provider; the class itself does not block Delete based on this result.
    ''' </summary>
    Public Shared Function InUse(provider As Provider, ByVal signerRoleTypeId As Int32) As Boolean
      If (provider Is Nothing) Then Throw New ArgumentNullException("provider")
      Return provider.SignerRoleType.InUse(signerRoleTypeId)
    End Function

    Public Shared Function CheckName(provider As Provider, ByVal signerRoleTypeId As Int32, ByVal name As String) As Boolean
      If (provider Is Nothing) Then Throw New ArgumentNullException("provider")
      Return provider.SignerRoleType.CheckName(signerRoleTypeId, name)
    End Function

    ''' <summary>
    ''' Lists and text output show the resolved label instead of the raw name.
    ''' </summary>
    Public Overrides Function ToString() As String
      Return Me.DisplayName
    End Function

#End Region

  End Class
End Namespace
