' Models tree nodes that stand for no stored record but for a fixed kind of entry, named by a
' VirtualNodeType value kept in the node's Id. Every constructor path first sets NodeType to
' VirtualNode and only then writes the virtual type into Id, so all instances share one NodeType
' and differ only by Id. Image, TypeNameSingle and TypeNamePlural each switch on that type to pick
' an icon value or a label fetched through Label.GetLabel with the node's Provider. Instances come
' from the shared Create overloads, from CreateDnoObjectWithoutParentRoot, or directly from the
' menu node classes' LoadTreeRoot methods, which pass their own VirtualNodeType.
Option Explicit On

Namespace Model.Nodes
  ''' <summary>
  ''' Represents a node object with a specific type only known as a virtual node
  ''' </summary>
  Public Class VirtualNode
    Inherits NodeBase

#Region "Constructor"

    ''' <summary>
    ''' Constructor
    ''' </summary>
    ''' <param name="provider"></param>
    Friend Sub New(ByVal provider As Provider, virtualNodeType As Enums.VirtualNodeType)
      ' MyClass.New runs this class's one-argument constructor, which sets NodeType to
      ' VirtualNode; the virtual type can only be written after it, since a constructor call must
      ' be the first statement.
      MyClass.New(provider)

      ' This goes through the VirtualNodeType property, so a node built with ContactMenu ends up
      ' with Id equal to that enum member's integer value.
      Me.VirtualNodeType = virtualNodeType
    End Sub

    ''' <summary>
    ''' Constructor
    ''' </summary>
    ''' <param name="provider"></param>
    Public Sub New(ByVal provider As Provider)
      ' Used on its own, this leaves Id as the base constructor set it, so VirtualNodeType reads
      ' back as whatever enum value matches that Id until it is assigned.
      MyBase.New(provider)
      ' Set the NodeType
      NodeType = Enums.NodeType.VirtualNode
    End Sub
#End Region

#Region "Shared Functions"

    ''' <summary>
    ''' Creates a new Instance of VirtualNode
    ''' </summary>
    ''' <param name="provider">Current Provider</param>
    ''' <returns>New Instance of VirtualNode Class</returns>
    Public Shared Shadows Function Create(ByVal provider As Provider) As VirtualNode
      ' Both Create overloads reject a missing provider before constructing anything. Shadows
      ' hides the base Create of the same name rather than overriding it, so a call made through
      ' the NodeBase type reaches the base version.
      If provider Is Nothing Then
        Throw New ArgumentNullException(NameOf(provider))
      Else
        Return New VirtualNode(provider)
      End If
    End Function

    ''' <summary>
    ''' Creates a new Instance of VirtualNode
    ''' </summary>
    ''' <param name="provider">Current Provider</param>
    ''' <returns>New Instance of VirtualNode Class</returns>
    Public Shared Shadows Function Create(ByVal provider As Provider, virtualNodeType As Enums.VirtualNodeType) As VirtualNode
      If provider Is Nothing Then
        Throw New ArgumentNullException(NameOf(provider))
      Else
        ' The type is passed on to the two-argument constructor, so the result has NodeType
        ' VirtualNode and Id taken from virtualNodeType.
        Return New VirtualNode(provider, virtualNodeType)
      End If
    End Function

#End Region

#Region "Methods"


#End Region

#Region "Overridden Functions/Subs"

    ''' <summary>
    ''' Returns the Xml Representation of the object
    ''' </summary>
    ''' <param name="parentElement">Xml Parent Element</param>
    ''' <returns>Xml Representation of VirtualNode as XmlElement</returns>
    <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Globalization", "CA1305:SpecifyIFormatProvider")>
    Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
      ' Serialization is left entirely to the base class; no element or attribute is added here.
      Return MyBase.ToXml(parentElement)
    End Function

    ''' <summary>
    ''' Returns the Image of the object
    ''' </summary>
    ''' <returns>Image</returns>
    Public Overrides ReadOnly Property Image() As Enums.Images
      Get
        ' Starts at zero, but every branch of the Select below assigns a value, Case Else
        ' included, so the zero is never returned.
        Dim aImage As Enums.Images = 0
        ' Cases are matched against the integer held in Id, and the first matching Case wins.
        ' Several types share one value: Directory and File both give 26, while most menu, folder
        ' and search types give 658.
        Select Case VirtualNodeType
          Case Enums.VirtualNodeType.Administration
            aImage = 19

          Case Enums.VirtualNodeType.Directory
            aImage = 26

          Case Enums.VirtualNodeType.DirectoryOffice
            aImage = 25

          Case Enums.VirtualNodeType.DirectoryOfficeLink
            aImage = 15

          Case Enums.VirtualNodeType.DirectoryLink
            aImage = 14

          Case Enums.VirtualNodeType.DirectoryNode
            aImage = 658

          Case Enums.VirtualNodeType.CommonFiles
            aImage = 20

          Case Enums.VirtualNodeType.File
            aImage = 26

          Case Enums.VirtualNodeType.Tools
            aImage = 1

          Case Enums.VirtualNodeType.Inbox
            aImage = 658

          Case Enums.VirtualNodeType.Outbox
            aImage = 658

          Case Enums.VirtualNodeType.OutboxMessage
            aImage = 351

          Case Enums.VirtualNodeType.InboxMessage
            aImage = 352

          Case Enums.VirtualNodeType.InboxMessageAttachment
            aImage = 316

          ' Folder
          Case Enums.VirtualNodeType.Folder
            aImage = 658

          Case Enums.VirtualNodeType.FilteredNode
            aImage = 658

          Case Enums.VirtualNodeType.FilteredCategory
            aImage = 658

          Case Enums.VirtualNodeType.FilteredSubject
            aImage = 658

          Case Enums.VirtualNodeType.SubFolder
            aImage = 658

          Case Enums.VirtualNodeType.SearchFolder
            aImage = 44

          Case Enums.VirtualNodeType.SearchResult
            aImage = 658

          Case Enums.VirtualNodeType.AdvancedSearchResult
            aImage = 658

          Case Enums.VirtualNodeType.ContactGroup
            aImage = 658

          Case Enums.VirtualNodeType.AdministrativeUtility
            aImage = 658

          Case Enums.VirtualNodeType.Contact
            aImage = 658

          Case Enums.VirtualNodeType.CommandNode
            aImage = 44

          Case Enums.VirtualNodeType.Document, Enums.VirtualNodeType.NonTransferedDocuments, Enums.VirtualNodeType.Summary
            aImage = 658

          Case Enums.VirtualNodeType.StatusNode, Enums.VirtualNodeType.ViewDefinition, Enums.VirtualNodeType.Subject, Enums.VirtualNodeType.Category, Enums.VirtualNodeType.Template
            aImage = 658

          Case Enums.VirtualNodeType.Clipboard
            aImage = 84

          Case Enums.VirtualNodeType.Tasks
            aImage = 22

          Case Enums.VirtualNodeType.NotificationNode
            aImage = 323

          Case Enums.VirtualNodeType.WebEnabledCases
            aImage = 325

          Case Enums.VirtualNodeType.MessageJobTypeNode
            aImage = 22

          Case Enums.VirtualNodeType.MenuNode
            aImage = 658

          Case Enums.VirtualNodeType.MenuTreeLevel
            aImage = 44

          Case Enums.VirtualNodeType.EntityMenu
            aImage = 658

          Case Enums.VirtualNodeType.UserDefinedMenu
            aImage = 658

          Case Enums.VirtualNodeType.DocumentMenu
            aImage = 658

          Case Enums.VirtualNodeType.FileMenu
            aImage = 658

          Case Enums.VirtualNodeType.ContactMenu
            aImage = 658

          Case Enums.VirtualNodeType.Object
            aImage = 658

          Case Enums.VirtualNodeType.ArchiveInstanceType
            aImage = 658

          Case Enums.VirtualNodeType.MessageJobNode
            aImage = 474

          Case Enums.VirtualNodeType.MessageJob
            aImage = 658

          Case Enums.VirtualNodeType.MenuActionExecute
            aImage = 658

          ' These three email folder kinds share their value with FolderEmailFolder further down,
          ' so changing only one of them makes those icons differ.
          Case Enums.VirtualNodeType.EmailFolder, Enums.VirtualNodeType.EmailSubFolder, Enums.VirtualNodeType.EmailSearchFolder
            aImage = 24

          Case Enums.VirtualNodeType.MenuAction
            aImage = 658

          Case Enums.VirtualNodeType.MenuActionDefinedMenu
            aImage = 658

          Case Enums.VirtualNodeType.Favourites, Enums.VirtualNodeType.MenuActionFile
            aImage = 182

          Case Enums.VirtualNodeType.ClipBoardText
            aImage = 191

          Case Enums.VirtualNodeType.MenuSeparator
            aImage = 658

          Case Enums.VirtualNodeType.ResponsibleAlias, Enums.VirtualNodeType.Reminders, Enums.VirtualNodeType.DocumentSoftLink, Enums.VirtualNodeType.CaseSoftLink
            aImage = 658

          Case Enums.VirtualNodeType.ResponsibleAliasX500
            aImage = 336

          Case Enums.VirtualNodeType.DocumentLinks
            aImage = 44

          Case Enums.VirtualNodeType.Correspondents
            aImage = 658

          Case Enums.VirtualNodeType.CaseLinks
            aImage = 658

          Case Enums.VirtualNodeType.HitListNode
            aImage = 200

          Case Enums.VirtualNodeType.HitList
            aImage = 201

          Case Enums.VirtualNodeType.SearchDocumentHitlist
            aImage = 658

          Case Enums.VirtualNodeType.SearchContactHitlist
            aImage = 658

          Case Enums.VirtualNodeType.Email
            aImage = 72

          Case Enums.VirtualNodeType.EmailAttachment
            aImage = 217

          Case Enums.VirtualNodeType.FolderEmailFolder
            aImage = 24

          Case Enums.VirtualNodeType.GlobalMenu
            aImage = 658

          Case Enums.VirtualNodeType.ObjectLink
            aImage = 44

          Case Enums.VirtualNodeType.ScheduledJobs
            aImage = 313

          Case Enums.VirtualNodeType.ScheduledJobTasks
            aImage = 313

          Case Enums.VirtualNodeType.ArchiveInstance
            aImage = 350

          Case Enums.VirtualNodeType.DailyMail
            aImage = 361

          Case Enums.VirtualNodeType.RecordMessage
            aImage = 387

          Case Enums.VirtualNodeType.AutoSavedFileNode
            aImage = 387

          Case Enums.VirtualNodeType.ClipboardCaseEmail
            aImage = 25

          Case Enums.VirtualNodeType.ContactGroupMemberNode
            aImage = 10

          Case Enums.VirtualNodeType.ContactPublicationList
            aImage = 111

          Case Enums.VirtualNodeType.AdvancedSearchActionNode
            aImage = 353

          Case Enums.VirtualNodeType.PublicationListContact
            aImage = 111

          Case Enums.VirtualNodeType.BdmPluginFoundDirectRootNode
            aImage = 425

          Case Enums.VirtualNodeType.BDMPrintJobs
            aImage = 658

          Case Enums.VirtualNodeType.TrussetRightDirNo
            aImage = 658

          Case Enums.VirtualNodeType.TrussetRightCaseNo
            aImage = 658

          Case Enums.VirtualNodeType.UserNode
            aImage = 336

          Case Enums.VirtualNodeType.DnoObjectWithoutParent
            aImage = 481

          Case Enums.VirtualNodeType.OneDrive
            aImage = 318

          Case Enums.VirtualNodeType.MySharedDocuments
            aImage = 318
          ' Any VirtualNodeType not listed above, and any Id that matches no enum member, lands
          ' here and yields 4.
          Case Else
            aImage = 4
        End Select

        Return aImage
      End Get
    End Property

    ''' <summary>
    ''' Gets or sets the VirtualNodeType, stored in the Id of the node
    ''' </summary>
    Public Property VirtualNodeType As Enums.VirtualNodeType
      Get
        ' CType converts the stored integer back to the enum without checking that such a member
        ' exists. An Id of 999999 therefore comes back as that raw value, and Image then falls to
        ' Case Else.
        Return CType(Id, Enums.VirtualNodeType)
      End Get
      Set(value As Enums.VirtualNodeType)
        ' Setting this overwrites Id, so the node's Id and its virtual type are always the same
        ' number; changing either one changes the icon and the labels.
        Id = CInt(value)
      End Set
    End Property

    ''' <summary>
    ''' Returns the VirtualNodeType as string
    ''' </summary>
    Public Overrides ReadOnly Property TypeNameSingle As String
      Get
        Dim multiLangTypeNameSingle As String

        ' Only ClipBoardText and WebEnabledCases get a translated singular name; every other type
        ' returns the fixed text below without a label lookup.
        Select Case VirtualNodeType
          Case Enums.VirtualNodeType.ClipBoardText
            ' The lookup passes the node's own Provider, as the ContactMenu root does; the other
            ' menu roots call GetLabel without one.
            multiLangTypeNameSingle = Label.GetLabel("@general_gartaniaclipboard", Provider)

          Case Enums.VirtualNodeType.WebEnabledCases
            multiLangTypeNameSingle = Label.GetLabel("@WebEnabledCases", Provider)

          Case Else
            multiLangTypeNameSingle = "XYZ says: override in derived class"
        End Select

        Return multiLangTypeNameSingle
      End Get
    End Property

    ''' <summary>
    ''' Returns the plural name of the contained Objects as Translated String
    ''' </summary>
    Public Overrides ReadOnly Property TypeNamePlural As String
      Get
        Dim multiLangTypeNamePlural As String

        ' Favourites, DailyMail, WebEnabledCases and MySharedDocuments are looked up as labels,
        ' while OneDrive returns its name as a literal. WebEnabledCases uses the same label key as
        ' the singular property, so both names read the same.
        Select Case VirtualNodeType
          Case Enums.VirtualNodeType.Favourites
            multiLangTypeNamePlural = Label.GetLabel("@general_favourites", Provider)

          Case Enums.VirtualNodeType.DailyMail
            multiLangTypeNamePlural = Label.GetLabel("@general_dailymail", Provider)

          Case Enums.VirtualNodeType.WebEnabledCases
            multiLangTypeNamePlural = Label.GetLabel("@WebEnabledCases", Provider)

          Case Enums.VirtualNodeType.OneDrive
            multiLangTypeNamePlural = "OneDrive"

          Case Enums.VirtualNodeType.MySharedDocuments
            multiLangTypeNamePlural = Label.GetLabel("@general_myshareddocuments", Provider)

          Case Else
            multiLangTypeNamePlural = "XYZ says: override in derived class"
        End Select

        Return multiLangTypeNamePlural
      End Get
    End Property

    ''' <summary>
    ''' Returns a new VirtualNode for objects without an accessible parent
    ''' </summary>
    ''' <param name="provider">Current Provider</param>
    ''' <returns>New Instance of Node Class with Parent = 0 and ParentNodeType = VirtualNode</returns>
    Public Overloads Shared Function CreateDnoObjectWithoutParentRoot(ByVal provider As Provider) As VirtualNode

      ' Builds a childless node that serves as the parent for objects whose own parent cannot be
      ' reached, with Parent 0 and ParentNodeType VirtualNode. The DnoObjectWithoutParent type
      ' stored in Id selects the 481 case in Image, and HasChildren False means it offers nothing
      ' to expand.
      Return New VirtualNode(provider, Enums.VirtualNodeType.DnoObjectWithoutParent) With {
        .Name = Label.GetLabel("@General_LimitedAccess", provider),
        .NodeType = Enums.NodeType.VirtualNode,
        .Parent = 0,
        .ParentNodeType = Enums.NodeType.VirtualNode,
        .ToolTip = "",
        .HasChildren = False
      }

    End Function

#End Region

  End Class
End Namespace
