Option Strict On
Option Explicit On
Imports GartaNia.Fundamentals.Enums
Imports System.Xml

Namespace Model
  ''' <summary>Defines a Subject object.</summary>
  ''' <remarks>Each person registered in the system should have on subject to associate it's rights to.
  ''' </remarks>
  Public Class Subject
    Inherits GartaNiaObject

#Region "constructor"
    ' Creates an instance of the class and assign the provider property
    ' The constructor is only accessible from within the business layer
    Friend Sub New(ByVal provider As Provider)
      MyBase.New(provider)
    End Sub
#End Region

#Region "consts"
    ' Defines the length of a subject's name that could be edited from the user
    Public Const CONST_SUBJECT_MAX_LENGTH As Integer = 255
    Public Const CONST_DESCRIPTION_MAX_LENGTH As Integer = 255
#End Region

#Region "private variables"
    Private _SubjectId As Integer
    ''' <summary>
    ''' A field named the same as the class. The Subject property below wraps it.
    ''' </summary>
    Private _Subject As String
    Private _Description As String
    Private _UserGroups As String
#End Region

#Region "properties"
    ' Each subject should have it's own unique ID which is automatically generated in the database after the first save.
    Public Property SubjectId() As Integer
      Get
        Return Me._SubjectId
      End Get
      Set(value As Integer)
        Me._SubjectId = value
      End Set
    End Property

    ' Each subject should have it's own unique name
    ' The subject's text, as the search filter's summary lists it.
    Public ReadOnly Property cpj As String
      Get
        Return Subject
      End Get
    End Property

    Public Property Subject() As String
      Get
        Return Me._Subject
      End Get
      Set(value As String)
        Me._Subject = value
      End Set
    End Property

    ' Each subject could have it's own optional description
    Public Property Description() As String
      Get
        Return Me._Description
      End Get
      Set(value As String)
        Me._Description = value
      End Set
    End Property

    ''' <summary>
    ''' Semicolon separated list of UserGroups the Subject is included in. Depracated since version 14.
    ''' The UserGroups are no longer associated with subjects.
    ''' </summary>
    ''' <remarks>
    ''' Property is not used in any account Properties or Methods
    '''</remarks>
    Public Property UserGroups() As String
      Get
        Return Me._UserGroups
      End Get
      Set(value As String)
        ' Nothing and empty are both stored as String.Empty. A subject whose UserGroups was never
        ' set still returns Nothing.
        If (String.IsNullOrEmpty(value)) Then
          value = String.Empty
        End If
        Me._UserGroups = value
      End Set
    End Property
#End Region

#Region "serialization/deserialization"
    ''' <summary>
    ''' The attribute names here must match the ones FromXml reads, including their case.
    ''' </summary>
    Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement
      Dim currentElement As XmlElement = MyBase.ToXml(parentElement)
      SetAttribute(currentElement, "subjectId", Me.SubjectId)
      SetAttribute(currentElement, "subject", Me.Subject)
      SetAttribute(currentElement, "description", Me.Description)
      SetAttribute(currentElement, "userGroups", Me.UserGroups)
      Return currentElement
    End Function

    Public Shared Function FromXml(provider As Provider, currentElement As XmlElement) As Subject
      ' The element must be named exactly "Subject", the type name, or an ArgumentException is
      ' thrown.
      If (currentElement.Name <> GetType(Subject).Name) Then
        Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(Subject).Name, currentElement.Name))
      End If
      Dim newSubject As New Subject(provider)
      newSubject.SubjectId = SerializableObject.GetInteger(currentElement, "subjectId")
      newSubject.Subject = SerializableObject.GetString(currentElement, "subject")
      newSubject.Description = SerializableObject.GetString(currentElement, "description")
      ' This goes through the setter, so a missing or empty attribute becomes String.Empty.
      newSubject.UserGroups = SerializableObject.GetString(currentElement, "userGroups")
      Return newSubject
    End Function
#End Region

#Region "reload()"
    Public Overrides Sub Reload()

    End Sub
#End Region

#Region "create and save a subject"
    Public Shared Function Create(provider As Provider) As Subject
      Return New Subject(provider)
    End Function

    ''' <summary>
    ''' The id is replaced with whatever the provider returns.
    ''' </summary>
    Public Function Save() As Integer
      Me.SubjectId = Provider.Subject.Save(Me)
      Return Me.SubjectId
    End Function
#End Region

#Region "check_name"
    Public Shared Function CheckName(provider As Provider, id As Integer, name As String) As Boolean
      If (provider Is Nothing) Then
        Throw New ArgumentNullException("provider")
      End If
      Return provider.Subject.CheckName(id, name)
    End Function
#End Region

#Region "load methods"
    ''' <summary>
    ''' Loads all subjects.
    ''' </summary>
    ''' <param name="provider">The provider for the caller</param>
    ''' <param name="loadOnlyAllowed">True if the method should load only subjects allowed by FW level rights.</param>
    ''' <returns>A list of subjects</returns>
    Public Shared Function LoadAll(provider As Provider, loadOnlyAllowed As Boolean) As GartaNiaObjectList(Of Subject)
      If (provider Is Nothing) Then
        Throw New ArgumentNullException("provider")
      End If
      Return provider.Subject.LoadAll(loadOnlyAllowed)
    End Function

    Public Shared Function LoadById(provider As Provider, subjectId As Integer) As Subject
      If (provider Is Nothing) Then
        Throw New ArgumentNullException("provider")
      End If
      ' Unlike SQLView.LoadById, an id of 0 throws here instead of returning Nothing.
      If (subjectId <= 0) Then
        Throw New ArgumentOutOfRangeException("subjectId", subjectId, "The parameter has the value of 0 or below")
      End If
      Return provider.Subject.LoadById(subjectId)
    End Function

    ''' <summary>
    ''' Loads all Subjects with names that matches the given string, the names must start with the given string
    '''</summary>
    ''' <remarks>Callers must handle authorization</remarks>
    Public Shared Function LoadMatching(provider As Provider, matchSubject As String) As GartaNiaObjectList(Of Subject)
      If (provider Is Nothing) Then
        Throw New ArgumentNullException("provider")
      End If
      Return provider.Subject.LoadMatching(matchSubject)
    End Function

    Public Shared Sub Delete(provider As Provider, subjectId As Integer)
      If (provider Is Nothing) Then
        Throw New ArgumentNullException("provider")
      End If
      provider.Subject.Delete(subjectId)
    End Sub
#End Region

    Public Overloads Function Clone() As Subject
      Return DirectCast(MyBase.Clone(), Subject)
    End Function

#Region " Save And Load Subject List For Object "
    Public Shared Sub SaveSubjectListForObject(provider As Provider, recordId As Integer,
                                               tableId As TableId, subjectIdList As  _
                                               GartaNiaObjectList(Of Subject))
      If (provider Is Nothing) Then
        Throw New ArgumentNullException("provider")
      End If
      ' Each id is followed by ";". For example, subjects 3 and 17 give "3;17;". Duplicates are
      ' kept, and a Nothing or empty list sends an empty string.
      Dim idList As String = String.Empty
      If subjectIdList IsNot Nothing Then
        For Each sub_locale As Subject In subjectIdList
          idList &= sub_locale.SubjectId.ToString & ";"
        Next
      End If
      provider.Subject.SaveSubjectListForObject(recordId, tableId, idList)
    End Sub

    Public Shared Function LoadSubjectListForObject(provider As Provider, recordId As Integer,
                                                    tableId As TableId) As  _
      GartaNiaObjectList(Of Subject)
      If (provider Is Nothing) Then
        Throw New ArgumentNullException("provider")
      End If
      Return provider.Subject.LoadSubjectListForObject(recordId, tableId)
    End Function

    ''' <summary>
    ''' A Nothing provider throws ArgumentNullException. The check itself is left to the provider.
    ''' </summary>
    Public Shared Function InUse(provider As Provider, subjecttId As Integer) As Boolean
      If (provider Is Nothing) Then
        Throw New ArgumentNullException("provider")
      End If
      Return provider.Subject.InUse(subjecttId)
    End Function

#End Region


  End Class

End Namespace
