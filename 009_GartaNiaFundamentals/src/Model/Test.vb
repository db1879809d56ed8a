' Test is a persisted model object with an integer id and a name. The static LoadAll, LoadById and
' Delete methods, and the instance Save, all pass their work to the provider's Test member. The
' object is built through Create or FromXml, which hand the provider to the base class. Save later
' reuses that stored provider. ToXml and FromXml round-trip the two properties as the XML
' attributes "testId" and "name".
Option Strict On
Option Explicit On
Option Infer Off

Imports System.Xml

Namespace Model

  Public Class Test
    Inherits GartaNiaObject
#Region "Private"


#End Region

#Region "Private Parameters"

#End Region

#Region "Public Properties"

    Private _TestId As Integer
    Public Property TestId As Integer
      Get
        Return _TestId
      End Get
      Set(ByVal value As Integer)
        _TestId = value
      End Set
    End Property

    ''' <summary>
    ''' The Name setter stores any value as given and does not check it against this constant, so
    ''' callers that need the limit must compare against it themselves.
    ''' </summary>
    Public Const NameMaxLength As Integer = 255
    Private _Name As String
    Public Property Name As String
      Get
        Return _Name
      End Get
      Set(ByVal value As String)
        _Name = value
      End Set
    End Property


#End Region

#Region "Public Static Methods"

    Public Shared Function LoadAll(ByVal provider As Provider) As GartaNiaObjectList(Of Test)
      If (provider Is Nothing) Then Throw New ArgumentNullException("provider")
      Return provider.Test.LoadAll()
    End Function

    Public Shared Function LoadById(ByVal provider As Provider, ByVal testId As Integer) As Test
      ' The zero check runs before the provider check, so LoadById(Nothing, 0) returns Nothing
      ' instead of throwing. LoadById(p, -3) passes the first two checks and throws
      ' ArgumentOutOfRangeException.
      If (testId = 0) Then Return Nothing
      If (provider Is Nothing) Then Throw New ArgumentNullException("provider")
      If (testId <= 0) Then Throw New ArgumentOutOfRangeException("testId", testId, "The parameter have a value above 0")

      Return provider.Test.LoadById(testId)
    End Function

    Public Shared Sub Delete(ByVal provider As Provider, ByVal testId As Integer)
      If (provider Is Nothing) Then Throw New ArgumentNullException("provider")
      ' Unlike LoadById, the id goes to the provider unchecked, so zero and negative ids are
      ' handled by the provider.
      provider.Test.Delete(testId)
    End Sub

#End Region

#Region "Public Methods"

    Public Overloads Function Save() As Integer
      ' Uses the provider stored at construction and returns the provider's Integer result
      ' unchanged.
      Return Me.Provider.Test.Save(Me)
    End Function

#End Region

#Region "Serialization"

    Public Overrides Function ToXml(ByVal parentElement As XmlElement) As XmlElement
      ' The base class creates the element under parentElement, and the two attributes are then
      ' added to that returned element.
      Dim element As XmlElement = MyBase.ToXml(parentElement)

      SetAttribute(element, "testId", TestId)
      SetAttribute(element, "name", Name)

      Return element
    End Function

    Public Overloads Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As XmlElement) As Test
      If (provider Is Nothing) Then Throw New ArgumentNullException("provider")
      ' The element's tag must equal the class name "Test". Any other tag is rejected before any
      ' attribute is read.
      If (currentElement.Name <> GetType(Test).Name) Then Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(Test).Name, currentElement.Name))

      ' Goes through the Friend constructor so the new object keeps the given provider, which a
      ' later Save depends on.
      Return New Test(provider) With {.TestId = GetInteger(currentElement, "testId"), .Name = GetString(currentElement, "name")}
    End Function


#End Region


#Region "From Interface Model.GartaNiaObject"

    Public Overrides Sub Reload()
      If (Me.Provider Is Nothing) Then Throw New ArgumentNullException("provider")
    End Sub

#End Region

    Friend Sub New(ByVal provider As Provider)
      MyBase.new(provider)
    End Sub

#Region "Public methods to help create object in external projects"
    ''' <summary>
    ''' The constructor is Friend, so this is the way for code outside the assembly to get a new
    ''' instance.
    ''' </summary>
    Public Shared Function Create(ByVal provider As Provider) As Test
      If (provider Is Nothing) Then Throw New ArgumentNullException("provider")
      Return New Test(provider)
    End Function
#End Region
  End Class

End Namespace
