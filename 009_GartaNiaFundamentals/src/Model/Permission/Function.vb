' Abstract base for permission functions, each identified by an Enums.Function value that also
' drives its display labels. The constructor looks up name, description and group aliases for that
' id. ToXml and FromXml round-trip an instance by writing the id as an integer attribute and
' rebuilding the matching subclass from the element name. Equality rests on the id alone. A single
' shared License, set through the License property or SetLicense, decides what HasLicense reports
' for every function.
Imports System.Xml
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.License

Namespace Model.Permission

  Public MustInherit Class [Function]
    Inherits GartaNiaObject

    ''' <summary>
    ''' Shared by every Function instance and subclass; Nothing means no license has been set, which
    ''' HasLicense treats as permitting all modules.
    ''' </summary>
    Private Shared _License As Model.License.License = Nothing

#Region " Constructors (Friend)"

    Friend Sub New(ByVal provider As Provider, ByVal functionId As Enums.Function)

      MyBase.New(provider)
      Me._FunctionId = functionId

      Dim displayNameAlias As String = EnumValueToLabel.EnumValueToNameAlias(functionId)
      Dim descriptionAlias As String = EnumValueToLabel.EnumValueToDescriptionAlias(functionId)
      Dim groupAlias As String = EnumValueToLabel.EnumValueToGroupAlias(functionId)

      ' All three aliases must be non-empty before any is copied: if only the group alias is
      ' empty, DisplayName, Description and FunctionGroup all stay Nothing.
      If Not String.IsNullOrEmpty(displayNameAlias) And Not String.IsNullOrEmpty(descriptionAlias) And Not String.IsNullOrEmpty(groupAlias) Then
        Me.DisplayName = displayNameAlias
        Me.Description = descriptionAlias
        Me.FunctionGroup = groupAlias
      End If

    End Sub

#End Region

#Region " Properties "

    Private _FunctionId As Enums.Function

    Public Property FunctionId() As Enums.Function
      Get
        Return Me._FunctionId
      End Get
      Friend Set(ByVal value As Enums.Function)
        Me._FunctionId = value
      End Set
    End Property

    Private _DisplayName As String

    Public Property DisplayName() As String
      Get
        Return Me._DisplayName
      End Get
      Set(ByVal value As String)
        Me._DisplayName = value
      End Set
    End Property

    Private _Description As String

    Public Property Description() As String
      Get
        Return Me._Description
      End Get
      Set(ByVal value As String)
        Me._Description = value
      End Set
    End Property

    Private _FunctionGroup As String

    Public Property FunctionGroup() As String
      Get
        Return Me._FunctionGroup
      End Get
      Set(ByVal value As String)
        Me._FunctionGroup = value
      End Set
    End Property

    Public Shared Property License() As Model.License.License
      Get
        Return _License
      End Get
      Set(ByVal value As Model.License.License)
        [Function]._License = value
      End Set
    End Property

#End Region

#Region " Methods (Friend)"

#End Region

#Region " Properties & Methods (Overriding)"

    Public Overrides Sub Reload()
    End Sub

    Public Overrides Function ToXml(ByVal parentElement As XmlElement) As XmlElement
      ' The base element is created first, and the functionId attribute is then added to it as an
      ' integer so FromXml can cast it back to the enum.
      Dim groupElement As XmlElement = MyBase.ToXml(parentElement)
      Me.SetAttribute(groupElement, "functionId", CInt(Me.FunctionId))
      Return groupElement
    End Function

    Public Shared Shadows Function FromXml(ByVal provider As Provider, ByVal currentElement As XmlElement) As [Function]
      Dim result As GartaNia.Fundamentals.Model.Permission.Function = Nothing
      ' The id is read before the element name is examined, so it is parsed even when no subclass
      ' matches.
      Dim functionId As GartaNia.Fundamentals.Enums.Function = CType(GartaNia.Fundamentals.SerializableObject.GetInteger(currentElement, "functionId"), GartaNia.Fundamentals.Enums.Function)

      ' Dispatches on the element name, which must equal the simple class name of one of the ten
      ' listed subclasses; any other name leaves result as Nothing, and Nothing is returned.
      Select Case currentElement.Name
        Case GetType(OrganizationalFunction).Name
          result = New OrganizationalFunction(provider, functionId)
        Case GetType(AdministrativeFunction).Name
          result = New AdministrativeFunction(provider, functionId)
        Case GetType(TemplateFunction).Name
          result = New TemplateFunction(provider, functionId)
        Case GetType(CustomSendToFunction).Name
          result = New CustomSendToFunction(provider, functionId)
        Case GetType(ProjectTypeFunction).Name
          result = New ProjectTypeFunction(provider, functionId)
        Case GetType(SavedSearchFunction).Name
          result = New SavedSearchFunction(provider, functionId)
        Case GetType(SearchResultViewFunction).Name
          result = New SearchResultViewFunction(provider, functionId)
        Case GetType(ABFunction).Name
          result = New ABFunction(provider, functionId)
        Case GetType(AgendaFunction).Name
          result = New AgendaFunction(provider, functionId)
        Case GetType(MetaformFieldFunction).Name
          result = New MetaformFieldFunction(provider, functionId)
      End Select

      Return result
    End Function

    Public Shared Sub SetLicense(ByVal newLicense As Model.License.License)
      [Function].License = newLicense
    End Sub

    ''' <summary>
    ''' With no shared license set, every module counts as licensed; otherwise the answer comes from
    ''' the license's HasModule for the given type.
    ''' </summary>
    Public Shared Function HasLicense(ByVal licenseType As LicenseType) As Boolean
      If License Is Nothing Then
        Return True
      End If

      Return License.HasModule(licenseType)
    End Function

#End Region

#Region " Class Methods (Overriding)"

    ''' <summary>
    ''' Compares FunctionId only, so instances of different subclasses with the same id are equal; a
    ''' non-Function argument, including Nothing, gives False.
    ''' </summary>
    Public Overrides Function Equals(ByVal o As Object) As Boolean
      If Not TypeOf o Is [Function] Then Return False
      Dim c As [Function] = CType(o, [Function])
      If Me.FunctionId = c.FunctionId Then Return True
      Return False
    End Function

    ''' <summary>
    ''' Both operators defer to the left operand's Equals, so they share its id-only comparison.
    ''' </summary>
    Public Shared Operator =(ByVal function1 As Model.Permission.Function, ByVal function2 As Model.Permission.Function) As Boolean
      Return function1.Equals(function2)
    End Operator

    Public Shared Operator <>(ByVal function1 As Model.Permission.Function, ByVal function2 As Model.Permission.Function) As Boolean
      Return Not function1.Equals(function2)
    End Operator

#End Region

  End Class

End Namespace
