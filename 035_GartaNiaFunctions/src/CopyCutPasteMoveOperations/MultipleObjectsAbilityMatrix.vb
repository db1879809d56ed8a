' Sorts tree nodes into the bit-flag ObjectIdentType categories used by copy, cut, paste and move,
' both for the objects being moved and for the drop target. The node overload checks the node's
' class, folder type, shortcut flag, extension and media kind. It either returns a category at
' once or reduces the node to a NodeType, which the second overload then maps. The list builder
' keeps each category of the moved nodes once, and the target method adds an agenda-folder rule
' before using the same node classification.
Imports GartaNia.Fundamentals.Model.Nodes
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals
Imports GartaNia.Fundamentals.Enums
Imports Gartania.StringHelperFunctions
Namespace CopyCutPasteMoveOperations

Public MustInherit Class MultipleObjectsAbilityMatrix
  ''' <summary>
  ''' Each member is a single distinct bit, so categories can be combined with Or and tested with
  ''' And; Unknown is zero, the empty mask, and matches no bit test.
  ''' </summary>
  <Flags>
  Public Enum ObjectIdentType
    Unknown = &H0
    File = &H1
    FileFolder = &H2   'normales Verzeichnis
    ''' <summary>
    ''' Obsolete with the error flag set to True, so code that names this member fails to compile,
    ''' while the member still holds bit &amp;H4.
    ''' </summary>
    <Obsolete("Use MediaFolder instead", True)>
    PictureFolder = &H4 ' Bilderverzeichnis
    WorkflowFolder = &H8
    OU = &H10
    OUFolder = &H20  ' normaler OE Ordner
    Document = &H40 'lokales Dokument
    DocumentShortCut = &H80
    FileShortCut = &H100 'Link auf Datei
    Picture = &H200
    ShortcutToExternalDocument = &H400  ' Link zu Featureserver Document oder Mobile Document
    TemplateFolder = &H800
    TemplateMailFolder = &H1000
    TemplateMailRoot = &H2000
    TemplateReportFolder = &H4000
    TemplateReportRoot = &H8000
    WorkflowForm = &H10000
    <Obsolete("Use MediaFolder instead", True)>
    VideoFolder = &H20000
    Video = &H40000
    EmailFolder = &H80000
    Email = &H100000
    TemplatePhraseLibrarytRoot = &H200000
    TemplatePhraseLibrarytFolder = &H400000
    AgendaFolder = &H800000 'Seminaire
    EmailShortCut = &H1000000
    MediaFolder = &H2000000
  End Enum

  ''' <summary>
  ''' Branch order decides the category. The email-extension shortcut test runs before the general
  ''' document shortcut test, and the shortcut tests run before the extern, image, video and email
  ''' tests. So a shortcut to a .msg document gives EmailShortCut and a shortcut to a picture gives
  ''' DocumentShortCut, not Picture.
  ''' </summary>
  Public Shared Function NodeTypeToObjectIdentType(node As NodeBase) As ObjectIdentType
    ' Starts at the enum's zero value; every branch that reaches the final Return assigns t first.
    Dim t As NodeType = Nothing
    If TypeOf node Is Nodes.FileFolder AndAlso CType(node, Nodes.FileFolder).FolderType = Model.FileFolder.FolderTypes.Media Then
      t = NodeType.MediaFolder
    ElseIf TypeOf node Is Nodes.FileFolder AndAlso CType(node, Nodes.FileFolder).FolderType = Model.FileFolder.FolderTypes.Email Then
      t = NodeType.EmailFolder
    ElseIf TypeOf node Is Nodes.Document AndAlso CType(node, Nodes.Document).IsShortCut AndAlso ExtensionHelper.ContainsExtension("*.msg;*.eml", CType(node, Nodes.Document).Extension) Then
      Return ObjectIdentType.EmailShortCut
    ElseIf TypeOf node Is Nodes.Document AndAlso CType(node, Nodes.Document).IsShortCut Then
      t = NodeType.DocumentShortCut
    ElseIf TypeOf node Is Nodes.Document AndAlso CType(node, Nodes.Document).Type = Fundamentals.Enums.DocumentType.Extern Then
      Return ObjectIdentType.ShortcutToExternalDocument
    ElseIf TypeOf node Is Nodes.File AndAlso CType(node, Nodes.File).IsShortCut Then
      t = NodeType.FileShortCut
    ElseIf TypeOf node Is Nodes.Document AndAlso CType(node, Nodes.Document).IsImage Then
      Return ObjectIdentType.Picture
    ElseIf TypeOf node Is Nodes.Document AndAlso CType(node, Nodes.Document).IsVideo Then
      Return ObjectIdentType.Video
    ElseIf TypeOf node Is Nodes.Document AndAlso CType(node, Nodes.Document).IsEmail Then
      Return ObjectIdentType.Email
    Else
      ' Any other node, including a FileFolder whose folder type is neither Media nor Email, uses
      ' its own NodeType.
      t = node.NodeType
    End If
    ' t is typed NodeType, so this calls the overload below, not this method again.
    Return NodeTypeToObjectIdentType(t)
  End Function

  ''' <summary>
  ''' Some NodeType pairs collapse onto one category, for example ObjectUnit and OU both give OU;
  ''' any value not listed gives Unknown.
  ''' </summary>
  Public Shared Function NodeTypeToObjectIdentType(nodeType As NodeType) As ObjectIdentType
    Select Case nodeType
      Case NodeType.File : Return ObjectIdentType.File
      Case NodeType.FileShortCut : Return ObjectIdentType.FileShortCut
      Case NodeType.FileFolder : Return ObjectIdentType.FileFolder
      Case NodeType.MediaFolder : Return ObjectIdentType.MediaFolder
      Case NodeType.EmailFolder : Return ObjectIdentType.EmailFolder
      Case NodeType.ActivityFolder : Return ObjectIdentType.AgendaFolder
      Case NodeType.WorkflowFolder : Return ObjectIdentType.WorkflowFolder
      Case NodeType.ObjectUnitFolder, NodeType.OUFolder : Return ObjectIdentType.OUFolder
      Case NodeType.ObjectUnit, NodeType.OU : Return ObjectIdentType.OU
      Case NodeType.DocumentObject, NodeType.Document : Return ObjectIdentType.Document
      Case NodeType.DocumentShortCut : Return ObjectIdentType.DocumentShortCut
      Case NodeType.TemplateFolder : Return ObjectIdentType.TemplateFolder
      Case NodeType.TemplateMailFolder : Return ObjectIdentType.TemplateMailFolder
      Case NodeType.TemplateMailRoot : Return ObjectIdentType.TemplateMailRoot
      Case NodeType.TemplateReportFolder : Return ObjectIdentType.TemplateReportFolder
      Case NodeType.TemplateReportRoot : Return ObjectIdentType.TemplateReportRoot
      Case NodeType.WorkflowForm : Return ObjectIdentType.WorkflowForm

      Case NodeType.PhraseLibraryRoot : Return ObjectIdentType.TemplatePhraseLibrarytRoot
      Case NodeType.PhraseLibraryTemplateFolder : Return ObjectIdentType.TemplatePhraseLibrarytFolder

      Case Else : Return ObjectIdentType.Unknown
    End Select
  End Function

  ''' <summary>
  ''' Returns the distinct categories in the order first met: two plain documents and a plain folder
  ''' give [Document, FileFolder], and an empty input gives an empty list.
  ''' </summary>
  Public Shared Function GetObjectsNodeTypeObjectIdentTypeList(nodeToMoveList As GartaNiaObjectList(Of NodeBase)) _
    As GartaNiaObjectList(Of ObjectIdentType)

    Dim objectIdentTypeList As New GartaNiaObjectList(Of ObjectIdentType)
    Dim identType As ObjectIdentType
    For Each node As NodeBase In nodeToMoveList
      identType = NodeTypeToObjectIdentType(node)
      If Not objectIdentTypeList.Contains(identType) Then
        Call objectIdentTypeList.Add(identType)
      End If
    Next
    Return objectIdentTypeList
  End Function

  ''' <summary>
  ''' Repeats the Media and Email folder checks of the node overload, adds Activities folders as
  ''' AgendaFolder, and otherwise classifies the target exactly like a moved node.
  ''' </summary>
  Public Shared Function GetTargetObjectIdentType(destinationNode As NodeBase) As ObjectIdentType
    If TypeOf destinationNode Is Nodes.FileFolder AndAlso CType(destinationNode, Nodes.FileFolder).FolderType = Model.FileFolder.FolderTypes.Media Then
      Return ObjectIdentType.MediaFolder
    ElseIf TypeOf destinationNode Is Nodes.FileFolder AndAlso CType(destinationNode, Nodes.FileFolder).FolderType = Model.FileFolder.FolderTypes.Email Then
      Return ObjectIdentType.EmailFolder
    ElseIf TypeOf destinationNode Is Nodes.FileFolder AndAlso CType(destinationNode, Nodes.FileFolder).FolderType = Model.FileFolder.FolderTypes.Activities Then
      Return ObjectIdentType.AgendaFolder
    Else
      Return NodeTypeToObjectIdentType(destinationNode)
    End If
  End Function
End Class
End Namespace
