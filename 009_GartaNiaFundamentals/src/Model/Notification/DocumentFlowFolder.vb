' Represents one folder of document flows, holding its folder type, how many flows it contains and
' an overdue flag. Instances come from the provider through the shared LoadFolders and LoadByType
' helpers, or are rebuilt from XML by FromXml, which reads back exactly the three attributes ToXml
' writes. The display text is derived: FolderName turns the folder type into a label key, and
' FolderNameInTreeAndExplorer resolves that key through Label.GetLabel and appends the count.
Namespace Model.Notification

  Public Class DocumentFlowFolder
    Inherits GartaNiaObject

#Region "Constructors"

    Friend Sub New(ByVal provider As Provider)
      MyBase.New(provider)
    End Sub

#End Region

#Region "Fields"

    Private _FolderType As FolderTypes
    Private _DocumentFlowCount As Integer
    Private _OverDue As Boolean

#End Region

#Region "Properties"

    Public Property FolderType() As FolderTypes
      Get
        Return _FolderType
      End Get
      Set(ByVal value As FolderTypes)
        _FolderType = value
      End Set
    End Property

    Public Property DocumentFlowCount() As Integer
      Get
        Return _DocumentFlowCount
      End Get
      Set(ByVal value As Integer)
        _DocumentFlowCount = value
      End Set
    End Property

    Public Property OverDue() As Boolean
      Get
        Return _OverDue
      End Get
      Set(ByVal value As Boolean)
        _OverDue = value
      End Set
    End Property

    ''' <summary>
    ''' Label key for the folder type. ActiveStartedByMe and CompletedStartedByMe share one key, so
    ''' both folders show the same text. Unknown and None match no arm and give Nothing, while Inbox
    ''' and Outbox resolve through their aliased values to the Active and ActiveStartedByMe keys.
    ''' </summary>
    Public ReadOnly Property FolderName() As String
      Get
        Dim folderNameReturn As String = Nothing
        Select Case Me.FolderType
          Case FolderTypes.Active
            folderNameReturn = "@general_active"
          Case FolderTypes.Completed
            folderNameReturn = "@general_taskcompleted"
          Case FolderTypes.ActiveStartedByMe
            folderNameReturn = "@DocumentFlow_StartedByMe"
          Case FolderTypes.CompletedStartedByMe
            folderNameReturn = "@DocumentFlow_StartedByMe"
        End Select
        Return folderNameReturn
      End Get
    End Property

    Public ReadOnly Property FolderNameInTreeAndExplorer() As String
      Get
        ' A zero count shows the bare label, and any other count, negatives included, is appended
        ' in brackets; for example, a count of 3 gives the resolved label followed by " (3)".
        If Me.DocumentFlowCount = 0 Then
          Return Label.GetLabel(Me.FolderName)
        Else
          Return Label.GetLabel(Me.FolderName) + " (" + CStr(Me.DocumentFlowCount) + ")"
        End If

      End Get
    End Property

#End Region

#Region "Methods"

    Public Overrides Sub Reload()
    End Sub

    ''' <summary>
    ''' The provider is checked before use; the dictionary itself, keyed by folder type, is built by
    ''' the provider's DocumentFlowFolder loader.
    ''' </summary>
    Public Shared Function LoadFolders(ByVal provider As Provider) As GartaNiaDictionary(Of FolderTypes, DocumentFlowFolder)
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If
      Return provider.DocumentFlowFolder.LoadFolders()
    End Function

    Public Shared Function LoadByType(provider As Provider, documentFlowFolderType As DocumentFlowFolder.FolderTypes) As DocumentFlowFolder
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If
      Return provider.DocumentFlowFolder.LoadByType(documentFlowFolderType)
    End Function

    Public Overrides Function ToXml(parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
      Dim returnElement As System.Xml.XmlElement = MyBase.ToXml(parentElement)

      ' Stored as its integer value so FromXml can cast it back with CType.
      SetAttribute(returnElement, "folderType", CInt(Me.FolderType))
      SetAttribute(returnElement, "documentFlowCount", Me.DocumentFlowCount)
      SetAttribute(returnElement, "overDue", Me.OverDue)

      Return returnElement
    End Function

    Public Shared Function FromXml(provider As Provider, currentElement As System.Xml.XmlElement) As DocumentFlowFolder
      ' Rejects any element whose tag is not the class name before any attribute is read.
      If currentElement.Name <> GetType(DocumentFlowFolder).Name Then
        Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(DocumentFlowFolder).Name, currentElement.Name))
      End If

      Return New DocumentFlowFolder(provider) With
        {
          .FolderType = CType(SerializableObject.GetInteger(currentElement, "folderType"), FolderTypes),
          .DocumentFlowCount = SerializableObject.GetInteger(currentElement, "documentFlowCount"),
          .OverDue = SerializableObject.GetBoolean(currentElement, "overDue")
        }
    End Function

#End Region

#Region "FolderTypes"

#Region "Folder types"
    ''' <summary>
    ''' Inbox and Outbox are aliases with the values 1 and 3, not distinct folders, so they compare
    ''' equal to Active and ActiveStartedByMe.
    ''' </summary>
    Public Enum FolderTypes
      Unknown = -1
      Active = 1
      Completed = 2
      ActiveStartedByMe = 3
      CompletedStartedByMe = 4
        ' Further members that callers use, numbered after the last value in order of first use.
        None = 5
        Inbox = Active
        Outbox = ActiveStartedByMe
    End Enum
#End Region

#End Region

  End Class

End Namespace
