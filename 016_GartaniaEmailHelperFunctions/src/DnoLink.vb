' Builds small XML link documents and parses link text back into a document. The two-index
' overload, the shorter item overload and both Custom wrappers all end in the full CreateDno
' overload. That overload checks the table id and the item identity, then writes one "item"
' element with its type, action and optional shortcut, tab and version attributes.
' GetShortCutActionString turns a settings drop-down value into the action enum that CreateDno
' reads. No state is shared: every call builds a fresh XmlDocument.
Imports GartaNia.Fundamentals
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Email
Imports System.Xml


''' <summary>
''' Builds the XML for a link file: a "gartania" root holding one "item" element whose attributes
''' name the item and the action to take on it.
''' </summary>
Public Class DnoLink
    Public Const SHORTCUT_EXTENSION As String = "dno"
    ''' <summary>
    ''' Text values for the "action" attribute; the full CreateDno writes one of them for each
    ''' matching TypeDNOShortcutAction member.
    ''' </summary>
    Public Const SHORTCUT_ACTION_LOCATE As String = "locate"
    Public Const SHORTCUT_ACTION_VIEW As String = "view"
    Public Const SHORTCUT_ACTION_PROPERTIES As String = "properties"
    Public Const SHORTCUT_ACTION_LOCATE_IN_MAILLIST_TAB As String = "maillisttab"
    Public Const SHORTCUT_ACTION_START_SLIDE_SHOW As String = "slideshow"

    ''' <summary>
    ''' The parameter is ByRef: an unhandled value also overwrites the caller's variable with -1.
    ''' With webUse set, View maps to StartSlideShow.
    ''' </summary>
    Public Shared Function GetShortCutActionString(ByRef shortCutActionType As Setting.SettingDropDownItemNew, Optional ByVal webUse As Boolean = False) As TypeDNOShortcutAction
        Select Case shortCutActionType
            Case Setting.SettingDropDownItemNew.Locate
                Return TypeDNOShortcutAction.Locate
            Case Setting.SettingDropDownItemNew.View
                If Not webUse Then
                    Return TypeDNOShortcutAction.View
                Else
                    ' "slideshow"
                    Return TypeDNOShortcutAction.StartSlideShow
                End If

            Case Setting.SettingDropDownItemNew.Properties
                Return TypeDNOShortcutAction.Properties
            Case Else
                ' Both the caller's variable and the result become -1, so callers can test either
                ' one to detect a setting with no supported action.
                shortCutActionType = -1
                Return -1
        End Select

    End Function

    ''' <summary>
    ''' Template variant with no validation: both recordId and templateId carry templateId, number
    ''' and action are empty, and type is fixed. tableId is passed through TableIdToNodeType, so the
    ''' attribute holds that node type's number, not the raw table id.
    ''' </summary>
    Public Shared Function CreateDno(tableId As Integer, parentId As Integer, parentType As NodeType, templateId As Long) As XmlDocument
        Dim dnoDoc As XmlDocument = New XmlDocument()
        Dim declarationElement As XmlDeclaration = dnoDoc.CreateXmlDeclaration("1.0", "utf-8", String.Empty)
        Dim rootNode As XmlElement = dnoDoc.CreateElement("gartania")
        ' DocumentElement is still Nothing here, so InsertBefore appends the declaration at the
        ' end. Because the root is appended only afterwards, the declaration stays first.
        dnoDoc.InsertBefore(declarationElement, dnoDoc.DocumentElement)
        dnoDoc.AppendChild(rootNode)

        Dim itemNode As XmlElement = dnoDoc.CreateElement("item")
        itemNode.SetAttribute("number", String.Empty)

        itemNode.SetAttribute("tableId", CInt(TableIdToNodeType(tableId, True)).ToString())
        itemNode.SetAttribute("recordId", templateId.ToString())
        itemNode.SetAttribute("templateId", templateId.ToString())
        itemNode.SetAttribute("parentId", parentId.ToString())
        itemNode.SetAttribute("parentType", CInt(parentType).ToString())
        itemNode.SetAttribute("type", "CreateDocumentFromTemplate")

        itemNode.SetAttribute("action", String.Empty)

        dnoDoc.DocumentElement.AppendChild(itemNode)

        Return dnoDoc
    End Function

    Public Shared Function CreateDno(tableId As Integer, itemNumber As String, actionType As TypeDNOShortcutAction, recordId As Long, Optional isShortcut As Boolean = False, Optional currShortcutId As Integer = 0, Optional selectTab As DNODetails.SelectedTabFieldType = DNODetails.SelectedTabFieldType.CurrentTab) As XmlDocument
        ' Passes 0 as documentVersionId, so no documentVersionId attribute is written and there is
        ' no fallback to the view action.
        Return CreateDno(tableId, itemNumber, actionType, recordId, 0, isShortcut, currShortcutId, selectTab)
    End Function
    Public Shared Function CreateDnoCustom2(tableId As Integer, itemNumber As String, actionType As TypeDNOShortcutAction, recordId As Long, selectTab As String, Optional isShortcut As Boolean = False, Optional currShortcutId As Integer = 0) As XmlDocument
        ' selectTab must be numeric text such as "2". VB converts a String to an enum through its
        ' underlying integer, so a member name throws InvalidCastException.
        Return CreateDno(tableId, itemNumber, actionType, recordId, isShortcut, currShortcutId, CType(selectTab, DNODetails.SelectedTabFieldType))

    End Function
    Public Shared Function CreateDnoCustom1(tableId As Integer, itemNumber As String, actionType As TypeDNOShortcutAction, recordId As Long, documentVersionId As Integer, selectTab As String, Optional isShortcut As Boolean = False, Optional currShortcutId As Integer = 0) As XmlDocument
        ' Same as CreateDnoCustom2 but keeps documentVersionId, which matters for document items
        ' and for the action fallback.
        Return CreateDno(tableId, itemNumber, actionType, recordId, documentVersionId, isShortcut, currShortcutId, CType(selectTab, DNODetails.SelectedTabFieldType))
    End Function

    Public Shared Function CreateDno(tableId As Integer, itemNumber As String, actionType As TypeDNOShortcutAction, recordId As Long, documentVersionId As Integer, Optional isShortcut As Boolean = False, Optional currShortcutId As Integer = 0, Optional selectTab As DNODetails.SelectedTabFieldType = DNODetails.SelectedTabFieldType.CurrentTab) As XmlDocument
        Dim dnoDoc As XmlDocument = Nothing
        ' Only these ten table ids produce a document; any other table id returns Nothing, so
        ' callers must handle a Nothing result.
        If tableId <> Enums.TableId.file AndAlso tableId <> Enums.TableId.fileFolder AndAlso tableId <> Enums.TableId.OU_X AndAlso tableId <> Enums.TableId.document AndAlso tableId <> Enums.TableId.notification AndAlso tableId <> Enums.TableId.customerContact AndAlso tableId <> Enums.TableId.supplierContact AndAlso tableId <> Enums.TableId.contact AndAlso tableId <> Enums.TableId.ou AndAlso tableId <> Enums.TableId.documentFlow Then
            Return Nothing
        End If

        ' Nothing is returned only when both identifiers are missing. For example, itemNumber ""
        ' with recordId 42 still builds an item whose number attribute is empty.
        If String.IsNullOrEmpty(itemNumber) And recordId = 0 Then
            Return Nothing
        End If

        dnoDoc = New XmlDocument()
        Dim declarationElement As XmlDeclaration = dnoDoc.CreateXmlDeclaration("1.0", "utf-8", String.Empty)
        Dim rootNode As XmlElement = dnoDoc.CreateElement("gartania")
        dnoDoc.InsertBefore(declarationElement, dnoDoc.DocumentElement)
        dnoDoc.AppendChild(rootNode)

        Dim itemNode As XmlElement = dnoDoc.CreateElement("item")
        itemNode.SetAttribute("number", itemNumber)

        ' Like the template variant, this writes the converted node type number rather than
        ' tableId itself.
        itemNode.SetAttribute("tableId", CInt(TableIdToNodeType(tableId, True)).ToString())
        itemNode.SetAttribute("recordId", recordId.ToString())

        ' currShortcutId is ignored unless isShortcut is set.
        If isShortcut Then
            itemNode.SetAttribute("isShortcut", "true")
            itemNode.SetAttribute("shortcutId", currShortcutId.ToString())

        End If

        ' The selectTab attribute is left out for CurrentTab, the default, so a reader must treat
        ' a missing attribute as the current tab.
        If selectTab <> DNODetails.SelectedTabFieldType.CurrentTab Then
            itemNode.SetAttribute("selectTab", CInt(selectTab).ToString())

        End If



        ' Sets the type attribute from the table. The three contact tables all map to "contact",
        ' and only documents with a positive version id get a documentVersionId attribute.
        Select Case tableId
            Case Enums.TableId.document
                itemNode.SetAttribute("type", "Document")
                If documentVersionId > 0 Then
                    itemNode.SetAttribute("documentVersionId", documentVersionId.ToString())
                End If

            Case Enums.TableId.file
                itemNode.SetAttribute("type", "file")

            Case Enums.TableId.fileFolder
                itemNode.SetAttribute("type", "fileFolder")

            Case Enums.TableId.OU_X
                itemNode.SetAttribute("type", "oufolder")
            Case Enums.TableId.notification
                itemNode.SetAttribute("type", "notification")
            Case Enums.TableId.supplierContact
                itemNode.SetAttribute("type", "contact")
            Case Enums.TableId.customerContact
                itemNode.SetAttribute("type", "contact")
            Case Enums.TableId.contact
                itemNode.SetAttribute("type", "contact")
            Case Enums.TableId.ou
                itemNode.SetAttribute("type", "OU")
            Case Enums.TableId.documentFlow
                itemNode.SetAttribute("type", "documentflow")
            Case Enums.TableId.OU_FILES
            Case Enums.TableId.OU_SLAVE_FILES
            Case Enums.TableId.NOTIFICATION_SLAVE_FILES
            Case Enums.TableId.OU_FILE_VERSIONS
            Case Enums.TableId.OU_SLAVE_FILE_VERSIONS
            Case Enums.TableId.NOTIFICATION_SLAVE_FILE_VERSIONS
            Case Enums.TableId.documentUsers
        End Select

        ' Explicit actions are checked first. For an action outside these five, a positive
        ' documentVersionId still gives "view": an unmatched action with version 5 writes "view",
        ' while with version 0 it writes an empty action.
        If actionType = TypeDNOShortcutAction.Locate Then
            itemNode.SetAttribute("action", SHORTCUT_ACTION_LOCATE)
        ElseIf actionType = TypeDNOShortcutAction.Properties Then
            itemNode.SetAttribute("action", SHORTCUT_ACTION_PROPERTIES)
        ElseIf actionType = TypeDNOShortcutAction.View Then
            itemNode.SetAttribute("action", SHORTCUT_ACTION_VIEW)
        ElseIf actionType = TypeDNOShortcutAction.MailListTab Then
            itemNode.SetAttribute("action", SHORTCUT_ACTION_LOCATE_IN_MAILLIST_TAB)
        ElseIf actionType = TypeDNOShortcutAction.StartSlideShow Then
            itemNode.SetAttribute("action", SHORTCUT_ACTION_START_SLIDE_SHOW)
        ElseIf documentVersionId > 0 Then
            itemNode.SetAttribute("action", SHORTCUT_ACTION_VIEW)
        Else
            itemNode.SetAttribute("action", String.Empty)
        End If

        ' The item is attached only after all its attributes are set, so the returned document is
        ' complete.
        dnoDoc.DocumentElement.AppendChild(itemNode)

        Return dnoDoc
    End Function

    ''' <summary>
    ''' Parses existing link text. The object initializer runs in order, so XmlResolver is cleared
    ''' before InnerXml is parsed and external references are not resolved. Malformed text makes the
    ''' InnerXml setter throw XmlException.
    ''' </summary>
    Public Shared Function CreateDno(dnoText As String) As XmlDocument
        Return New XmlDocument() With {
            .XmlResolver = Nothing,
            .InnerXml = dnoText
        }
    End Function

End Class
