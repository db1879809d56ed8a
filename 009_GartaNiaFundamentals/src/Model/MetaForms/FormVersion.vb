' FormVersion holds one stored version of a meta form: its form and version ids, version number,
' creation time, creator details and a design flag. The shared methods check their arguments and
' then pass the work to the provider's MetaForms_FormVersion member. ToXml writes the fields as
' attributes, and FromXml reads the same attribute names back into a new instance. The owning Form
' is not filled when an instance is built. The Form property fetches it through the provider on
' first read, using FormId, so FormId must be set before Form is read.
Option Strict On
Option Explicit On
Option Infer Off

Imports System.Xml

Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Users

Namespace Model.MetaForms

  Public Class FormVersion
    Inherits GartaNiaObject

#Region " Constructor "

    ''' <summary>
    ''' The constructor is Friend, so code outside this assembly gets instances from the shared
    ''' loaders or from FromXml rather than with New.
    ''' </summary>
    Friend Sub New(ByVal provider As Provider)
      MyBase.New(provider)
    End Sub

#End Region

#Region " Properties "

#Region " Created "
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
    ''' Nothing is stored here; each access converts the value. The getter calls ToLocalTime on
    ''' Created and the setter writes value.ToUniversalTime into Created, so Created is expected to
    ''' hold UTC. A value of Kind Local assigned straight to Created is returned unchanged by
    ''' ToLocalTime, and an Unspecified value given to this setter is treated as local before
    ''' conversion.
    ''' </summary>
    Public Property Created_LocalTime() As DateTime
      Get
        Return Created.ToLocalTime
      End Get
      Set(ByVal value As DateTime)
        Created = value.ToUniversalTime
      End Set
    End Property
#End Region

#Region " CreatedBy "
    ''' <summary>
    ''' CreatedBy, CreatedBy_Id and CreatedBy_Name are set independently, and nothing here keeps
    ''' them consistent with each other.
    ''' </summary>
    Private _CreatedBy As UserInformation
    Public Property CreatedBy() As UserInformation
      Get
        Return _CreatedBy
      End Get
      Set(ByVal value As UserInformation)
        _CreatedBy = value
      End Set
    End Property
#End Region

#Region " CreatedBy_Name "
    Private _CreatedBy_Name As String
    Public Property CreatedBy_Name() As String
      Get
        Return _CreatedBy_Name
      End Get
      Set(ByVal value As String)
        _CreatedBy_Name = value
      End Set
    End Property
#End Region

#Region " FormId "
    Private _FormId As Integer
    Public Property FormId() As Integer
      Get
        Return _FormId
      End Get
      Set(ByVal value As Integer)
        _FormId = value
      End Set
    End Property
#End Region

#Region " FormVersionId "
    Private _FormVersionId As Integer
    Public Property FormVersionId() As Integer
      Get
        Return _FormVersionId
      End Get
      Set(ByVal value As Integer)
        _FormVersionId = value
      End Set
    End Property
#End Region

#Region " Version "
    Private _Version As Integer
    Public Property Version() As Integer
      Get
        Return _Version
      End Get
      Set(ByVal value As Integer)
        _Version = value
      End Set
    End Property
#End Region


#Region " CreatedBy_Id "
    Private _CreatedBy_Id As Integer
    Public Property CreatedBy_Id() As Integer
      Get
        Return _CreatedBy_Id
      End Get
      Set(ByVal value As Integer)
        _CreatedBy_Id = value
      End Set
    End Property
#End Region

#Region " IsNewDesign "
    Private _IsNewDesign As Boolean
    Public Property IsNewDesign() As Boolean
      Get
        Return _IsNewDesign
      End Get
      Set(ByVal value As Boolean)
        _IsNewDesign = value
      End Set
    End Property
#End Region

#End Region

#Region " Methods "

#Region " Reload "
    Public Overrides Sub Reload()

    End Sub
#End Region

#End Region

#Region " Properties "

#Region " Form "
    ''' <summary>
    ''' The Form is cached after the first load. If the provider returns Nothing, _Form stays empty
    ''' and every later read queries the provider again.
    ''' </summary>
    Private _Form As Form
    Public Property Form() As Form
      Get
        If _Form Is Nothing Then
          _Form = Me.Provider.MetaForms_Form.LoadByFormId(_FormId)
        End If
        Return _Form
      End Get
      Friend Set(ByVal value As Form)
        _Form = value
      End Set
    End Property
#End Region

#End Region

#Region " Methods "

#Region " ToXml "
    ''' <summary>
    ''' Creates an XML element corresponding to this object.
    ''' </summary>
    ''' <param name="parentElement">The XML element to which this element must be added as a child.</param>
    Public Overrides Function ToXml(ByVal parentElement As XmlElement) As XmlElement
      ' The base ToXml creates the element for this object, and the attributes below are added to
      ' it.
      Dim currentElement As XmlElement = MyBase.ToXml(parentElement)
      SetAttribute(currentElement, "formId", FormId)
      SetAttribute(currentElement, "formVersionId", FormVersionId)
      SetAttribute(currentElement, "version", Version)
      SetAttribute(currentElement, "created", Created)
      ' The creator is written as a nested createdBy element only when one is set. The id and name
      ' attributes are written in every case.
      If CreatedBy IsNot Nothing Then
        CreatedBy.ToXml(currentElement, "createdBy")
      End If
      SetAttribute(currentElement, "createdById", CreatedBy_Id)
      SetAttribute(currentElement, "createdByName", CreatedBy_Name)
      SetAttribute(currentElement, "isNewDesign", IsNewDesign)
      Return currentElement
    End Function
#End Region

#Region " FromXml "

    ''' <summary>
    ''' The element's tag must equal the class name "FormVersion"; any other tag throws
    ''' ArgumentException before an object is created.
    ''' </summary>
    Public Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As XmlElement) As FormVersion
      ' Check parameters
      If currentElement.Name <> GetType(FormVersion).Name Then
        Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(FormVersion).Name, currentElement.Name))
      End If

      ' Create object 
      Dim newFormVersion As New FormVersion(provider)

      ' Assign properties.
      newFormVersion.FormId = GetInteger(currentElement, "formId")
      newFormVersion.FormVersionId = GetInteger(currentElement, "formVersionId")
      newFormVersion.Version = GetInteger(currentElement, "version")
      newFormVersion.Created = GetDate(currentElement, "created")
      ' The creator is read back through UserInformation.FromXml under the same "createdBy" name
      ' that ToXml uses.
      newFormVersion.CreatedBy = UserInformation.FromXml(provider, currentElement, "createdBy")
      newFormVersion.CreatedBy_Id = GetInteger(currentElement, "createdById")
      newFormVersion.CreatedBy_Name = GetString(currentElement, "createdByName")
      newFormVersion.IsNewDesign = GetBoolean(currentElement, "isNewDesign")

      Return newFormVersion
    End Function

#End Region

#Region " LoadByFormId "
    Public Shared Function LoadByFormId(ByVal provider As Provider, ByVal formId As Integer) As GartaNiaObjectList(Of FormVersion)
      ' Check parameters
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      ' Zero and negative form ids are rejected with ArgumentOutOfRangeException before the
      ' provider is called.
      If formId <= 0 Then Throw New ArgumentOutOfRangeException("formId", formId, "The parameter have a value above 0")

      ' Load and return
      Return provider.MetaForms_FormVersion.LoadByFormId(formId)
    End Function
#End Region

#Region " LoadById "
    Public Shared Function LoadById(ByVal provider As Provider, ByVal formVersionId As Integer) As FormVersion
      ' Check parameters
      If formVersionId = 0 Then Return Nothing
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      If formVersionId <= 0 Then Throw New ArgumentOutOfRangeException("formId", formVersionId, "The parameter have a value above 0")

      ' Load and return
      Return provider.MetaForms_FormVersion.LoadById(formVersionId)
    End Function
#End Region

#Region " RemoveHistory "
    Public Shared Sub RemoveHistory(ByVal provider As Provider, ByVal formId As Integer)
      ' Check parameters
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      If formId <= 0 Then Throw New ArgumentOutOfRangeException("formId", formId, "The parameter have a value above 0")

      ' All stored history of the form is removed by the provider; this method only checks that
      ' the provider is set and formId is positive.
      provider.MetaForms_FormVersion.RemoveHistory(formId)
    End Sub
#End Region

#Region " RemoveOldDesinerVersions "
    Public Shared Sub RemoveOldDesinerVersions(ByVal provider As Provider, ByVal formId As Integer)
      ' Check parameters
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      If formId <= 0 Then Throw New ArgumentOutOfRangeException("formId", formId, "The parameter have a value above 0")

      provider.MetaForms_FormVersion.RemoveOldDesignerVersions(formId)
    End Sub
#End Region

#Region " RollbackVersion "
    Public Shared Sub RollbackVersion(ByVal provider As Provider, ByVal formId As Integer, ByVal versionId As Integer)
      ' Check parameters
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      If formId <= 0 Then Throw New ArgumentOutOfRangeException("formId", formId, "The parameter have a value above 0")
      ' Both ids must be positive. For example, formId 5 with versionId 0 throws here before the
      ' provider is asked to roll back.
      If versionId <= 0 Then Throw New ArgumentOutOfRangeException("versionId", versionId, "The parameter have a value above 0")

      provider.MetaForms_FormVersion.RollbackVersion(formId, versionId)
    End Sub
#End Region

#End Region

  End Class

End Namespace
