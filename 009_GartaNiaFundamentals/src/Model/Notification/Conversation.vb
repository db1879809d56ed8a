' An obsolete conversation entry made of a user, a UTC date and text, with an entry id generated
' from the user and date when none is set. Text remembers the first non-empty value assigned to it
' in InitialText. ToXml and FromXml round-trip these fields, and FromXml accepts two spellings of
' the user attributes. CompareTo reports only equal or not equal.
Namespace Model.Notification

#Region "Obsoleted"
  <Obsolete("Please, use Model.ConversationV2.Conversation")>
  Public Class Conversation
    Inherits GartaNiaObject
    Implements IComparable

#Region "Constructor"

    Private Sub New(ByVal provider As Provider)
      MyBase.New(provider)
    End Sub

    Public Sub New()
    End Sub

#End Region

#Region "Properties"

    Public Const CONVERSATION_CUSTOMDATANAME As String = "conversation"

    Private _EntryId As String = ""
    Public Property EntryId() As String
      Get
        ' Generated once from UserId and the OLE Automation date and then cached, so later changes
        ' to UserId or Date do not change it. For example, user 5 at 1900-01-01 00:00 has OA date
        ' 2 and gets "5_2".
        If _EntryId = "" Then
          _EntryId = Me.UserId.ToString & "_" & Me.Date.ToOADate.ToString
        End If
        Return _EntryId
      End Get
      Set(ByVal value As String)
        _EntryId = value
      End Set
    End Property


    Private _Deleted As Boolean
    Public Property Deleted() As Boolean
      Get
        Return _Deleted
      End Get
      Set(ByVal value As Boolean)
        _Deleted = value
      End Set
    End Property

    Private _UserId As Integer
    Public Property UserId() As Integer
      Get
        Return _UserId
      End Get
      Set(ByVal value As Integer)
        _UserId = value
      End Set
    End Property

    Private _UserName As String
    Public Property UserName() As String
      Get
        Return _UserName
      End Get
      Set(ByVal value As String)
        _UserName = value
      End Set
    End Property

    Private _Date As Date
    Public Property [Date]() As Date
      Get
        Return _Date
      End Get
      Set(ByVal value As Date)
        _Date = value
      End Set
    End Property

    Public Property Date_LocalTime() As Date
      Get
        Return Me.Date.ToLocalTime
      End Get
      Set(value As Date)
        ' ToUniversalTime treats a value of Kind Unspecified as local time.
        Me.Date = value.ToUniversalTime
      End Set
    End Property

    Private _InitialText As String = ""
    Public ReadOnly Property InitialText() As String
      Get
        Return _InitialText
      End Get
    End Property

    Private _Text As String
    Public Property Text() As String
      Get
        Return _Text
      End Get
      Set(ByVal value As String)
        ' Until a non-empty value has been captured, every assignment overwrites _InitialText.
        ' After that, InitialText keeps the first non-empty text.
        If _InitialText = "" Then
          _InitialText = value
        End If
        _Text = value
      End Set
    End Property


#End Region

#Region "Methods"


#Region "Factory"

    Public Shared Function Create(ByVal provider As Provider) As Conversation
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      Return New Conversation(provider)
    End Function

#End Region

    Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
      Dim xmlElement As System.Xml.XmlElement = MyBase.ToXml(parentElement)

      ' Reading EntryId here generates and caches it if it is still empty.
      SetAttribute(xmlElement, "entryid", EntryId)
      SetAttribute(xmlElement, "userid", UserId)
      SetAttribute(xmlElement, "username", UserName)
      SetAttribute(xmlElement, "date", [Date])
      SetAttribute(xmlElement, "text", Text)

      Return xmlElement


    End Function

    ''' <summary>
    ''' Unlike the other FromXml methods in these models, the element name is not checked. Both the
    ''' lowercase "userid"/"username" and the camel-case attribute names are accepted.
    ''' </summary>
    Public Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement) As Conversation
      Dim newObject As New Conversation(provider)

      If currentElement.Attributes("userid") IsNot Nothing Then
        newObject.UserId = GetInteger(currentElement, "userid")
      Else
        newObject.UserId = GetInteger(currentElement, "userId")
      End If

      If currentElement.Attributes("username") IsNot Nothing Then
        newObject.UserName = GetString(currentElement, "username")
      Else
        newObject.UserName = GetString(currentElement, "userName")
      End If

      newObject.Date = GetDate(currentElement, "date")
      ' Text is assigned before anything else sets it, so it also becomes InitialText when
      ' non-empty.
      newObject.Text = GetString(currentElement, "text")
      ' An empty entryid read here leaves EntryId to be generated from UserId and Date on first
      ' read.
      newObject.EntryId = GetString(currentElement, "entryid")

      Return newObject
    End Function

    Public Overrides Sub Reload()
    End Sub

    ''' <summary>
    ''' Returns 0 only when both EntryId and Text match, and 1 otherwise, never a negative value.
    ''' This makes it usable as an equality test but not for ordering. Any argument that is not a
    ''' Conversation fails in the DirectCast.
    ''' </summary>
    Public Function CompareTo(ByVal obj As Object) As Integer Implements System.IComparable.CompareTo
      Dim otherConversation As Conversation = DirectCast(obj, Conversation)

      If Me.EntryId = otherConversation.EntryId AndAlso
         Me.Text = otherConversation.Text Then
        Return 0
      Else
        Return 1
      End If

    End Function

#End Region

#Region "Inner classes"

    Public Enum EditMode
      Add
      Edit
      Delete
    End Enum

#End Region
  End Class
#End Region
End Namespace
