' Gives the model's persisted objects a shared base: it holds the provider each object loads
' through, raises lifecycle events, and writes a type-named element for the user-friendly XML
' export. Most of the code handles the custom-data XML string that some subtypes carry. It reads
' values from that string, merges two objects' custom data, diffs two strings, and builds or
' patches fragments with plain string operations. Many members dispatch on the runtime subtype
' through a chain of TypeOf checks where the first matching branch wins, and the shared loaders
' map a TableId to the matching subtype's LoadById. The export runs from ToUserFriendlyXml through
' the version switch to the overridable ToUserFriendlyXmlVersion1_0, so a subclass can extend the
' element the base call returns.
#Region " Imports "

Imports System.Xml

Imports Newtonsoft.Json

Imports Gartania.StringHelperFunctions

Imports GartaNia.Fundamentals.Model.AddressBook
Imports GartaNia.Fundamentals.Model.HierachyItems.Organization
Imports GartaNia.Fundamentals.Model.Notification
Imports GartaNia.Fundamentals.Model.WFForm
Imports GartaNia.Fundamentals.Model.Nodes
Imports GartaNia.Fundamentals.Model.Designer
Imports GartaNia.Fundamentals.Model.MetaForms
Imports GartaNia.Fundamentals.Model.Part
Imports GartaNia.Fundamentals.Model.Users
Imports GartaNia.Fundamentals.Model.Log
Imports GartaNia.Fundamentals.Model.PerfomanceTest
Imports GartaNia.Fundamentals.Model.LicenseManager
Imports GartaNia.Fundamentals.Model.Currency
Imports GartaNia.Fundamentals.Model.Providers
Imports GartaNia.Fundamentals.Model.Alert
Imports GartaNia.Fundamentals.Model.Web
Imports GartaNia.Fundamentals.Interfaces.Designer
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Functions
Imports GartaNia.Fundamentals.General

#End Region

Namespace Model

    ''' <summary>
    ''' None of the TypeOf chains below use overrides, so a new subtype that should take part in the
    ''' custom-data, id, table, node-type or display-name lookups has to be added to each chain by
    ''' hand.
    ''' </summary>
    Public MustInherit Class GartaNiaObject
        Inherits SerializableObject
        Implements ICloneable

#Region " Const "

        Public Const UNKNOWN_ID As Integer = -1
        Public Const RESPONSE_PART_DIVIDER As String = "#^!!!^#"

        Public Const RESPONSE_EMPTY_OBJECT As String = "Empty GartaNiaObject"
        Public Const RESPONSE_EXCEPTION_PREFIX As String = "13447401: Exception in process of handle responce"

        Public Const ID_LIST_SEPARATOR As Char = ","c

        Public Const CONST_ITEM_COUNT As String = "ItemCount"

        Public Const CONST_PROPERTY_DELIMITER As String = Chr(1)
        Public Const CONST_VALUE_DELIMITER As String = Chr(2)

        ''' <summary>
        ''' The base body is empty, so it returns Nothing unless a subclass overrides it.
        ''' </summary>
        Public Overridable Function ToNodeBase() As Nodes.NodeBase
        End Function

#End Region


#Region " Properties "

        ''' <summary>
        ''' The base answer is True for every subtype that does not override it.
        ''' </summary>
        <System.ComponentModel.Browsable(False)>
        Public Overridable ReadOnly Property IsNewObject() As Boolean
            Get
                Return True
            End Get
        End Property


        ''' <summary>
        ''' Free slot for caller data that this class never reads. Clone copies the reference, so a
        ''' clone shares the same Tag object.
        ''' </summary>
        Private _Tag As Object
        <System.ComponentModel.Browsable(False)>
        Public Property Tag As Object
            Get
                Return _Tag
            End Get
            Set(value As Object)
                _Tag = value
            End Set
        End Property

#End Region

#Region " Variables "

        ''' <summary>
        ''' Read through the Provider property. Because the field is Friend, code in the assembly
        ''' can assign it directly without the null check that SetProvider applies. It stays Nothing
        ''' after the parameterless constructor until something sets it.
        ''' </summary>
        Friend _Provider As Provider

#End Region

#Region " Constructors "

        ''' <summary>
        ''' Leaves _Provider as Nothing until SetProvider or a direct assignment fills it.
        ''' </summary>
        Protected Sub New()
        End Sub


        ''' <summary>
        ''' Unlike SetProvider, this constructor accepts Nothing without complaint.
        ''' </summary>
        Public Sub New(provider As Provider)
            Me._Provider = provider
        End Sub

#End Region


#Region " Public Functions "

        ''' <summary>
        ''' This method returns the provider over which the properties of this GartaNia object will be loading (if necessary) 
        ''' The provider is set in constructor of gartania object
        ''' </summary>
        <System.ComponentModel.Browsable(False)>
        <JsonIgnore>
        Public ReadOnly Property Provider() As Provider
            Get
                Return Me._Provider
            End Get
        End Property

        ''' <summary>
        ''' This method sets the provider over which the properties of this GartaNia object will be loading (if necessary)
        ''' </summary>
        ''' <param name="provider">provider for this object</param>        
        Public Sub SetProvider(ByVal provider As Provider)
            ' Nothing is rejected here, so this method cannot be used to clear the provider once
            ' it is set.
            If provider Is Nothing Then
                Throw New System.ArgumentNullException("provider")
            End If
            Me._Provider = provider
        End Sub

        Public Function IsWebServiceProviderUsed() As Boolean
            ' TypeOf is False for Nothing, so the result is True only when the provider is the
            ' web-service Provider type or a subclass of it.
            If Not Me.Provider Is Nothing AndAlso TypeOf Me.Provider Is Providers.WebService.Provider Then
                Return True
            End If
            Return False
        End Function

        ''' <summary>
        ''' Only version "1.0" is handled. Any other string, including Nothing, throws
        ''' NotImplementedException with the runtime type name in the message.
        ''' </summary>
        Public Function ToUserFriendlyXml(ByVal parentElement As XmlElement, ByVal version As String) As XmlElement
            Select Case version
                Case "1.0"
                    Return Me.ToUserFriendlyXmlVersion1_0(parentElement)
                Case Else
                    Throw New NotImplementedException("Serialization is not implemented for type """ & Me.GetType.Name & """ in  version " & version)
            End Select
        End Function

        ''' <summary>
        ''' Wraps the output in a new child element called name, appended to parentElement. It
        ''' returns that wrapper, not the type-named element the version method creates inside it.
        ''' </summary>
        Public Function ToUserFriendlyXml(ByVal parentElement As XmlElement, ByVal name As String, ByVal version As String) As XmlElement
            Dim element As XmlElement = parentElement.OwnerDocument.CreateElement(name)
            parentElement.AppendChild(element)
            Me.ToUserFriendlyXml(element, version)
            Return element
        End Function

        ''' <summary>
        ''' Builds a fresh document whose root is "object" and appends the type-named element under
        ''' it. Example: a subtype Foo that adds nothing gives &lt;object&gt;&lt;Foo
        ''' /&gt;&lt;/object&gt;.
        ''' </summary>
        Public Function ToUserFriendlyXmlDocument(ByVal version As String) As XmlDocument
            Dim doc As XmlDocument = New XmlDocument()
            Dim element As XmlElement = doc.CreateElement("object")
            doc.AppendChild(element)
            Me.ToUserFriendlyXml(element, version)
            Return doc
        End Function

        Public Function ToUserFriendlyXmlString(ByVal version As String) As String
            Return Me.ToUserFriendlyXmlDocument(version).OuterXml
        End Function

        ''' <summary>
        ''' Backticks are stripped from the type name because XML names cannot contain them, so a
        ''' generic subtype named Foo`1 gives an element Foo1. An override can call this and add
        ''' children to the element it returns.
        ''' </summary>
        Protected Overridable Function ToUserFriendlyXmlVersion1_0(ByVal parentElement As XmlElement) As XmlElement
            Dim objectElement As XmlElement = parentElement.OwnerDocument.CreateElement(Me.GetType.Name.Replace("`", ""))
            parentElement.AppendChild(objectElement)
            Return objectElement
        End Function


        ''' <summary>
        ''' The base version does nothing and raises no event.
        ''' </summary>
        Public Overridable Sub Reload()
            'Do nothing in case of ObjectReloaded event
        End Sub

#End Region

#Region "Events"

        ''' <summary>
        ''' Each On* helper below is Friend, so only code in this assembly can raise these events.
        ''' The sender passed is always the object itself.
        ''' </summary>
        Public Event ObjectReloaded(ByVal sender As GartaNiaObject)

        Friend Sub OnObjectReloaded()
            RaiseEvent ObjectReloaded(Me)
        End Sub

        Public Event ObjectDeleted(ByVal sender As GartaNiaObject)

        Friend Sub OnObjectDeleted()
            RaiseEvent ObjectDeleted(Me)
        End Sub

        Public Event ObjectRemoved(ByVal sender As GartaNiaObject)

        Friend Sub OnObjectRemoved()
            RaiseEvent ObjectRemoved(Me)
        End Sub

        Public Event ObjectAdded(ByVal sender As GartaNiaObject)

        Friend Sub OnObjectAdded()
            RaiseEvent ObjectAdded(Me)
        End Sub

#End Region

#Region " Clone implementation "
        ''' <summary>
        ''' MemberwiseClone makes a shallow copy. Reference fields such as _Provider and _Tag, and
        ''' the compiler-generated event delegate fields, are shared with the original. Handlers
        ''' subscribed to the original therefore also receive events raised by the clone.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            Return MyBase.MemberwiseClone
        End Function
#End Region

#Region " Properties Access functions "

#Region " Public Property Access Functions "

        ''' <summary>
        ''' Reads custom data only from Document, File, Notification, Company, Person, User and
        ''' FormData. Any other type leaves the string empty and gets String.Empty back, and a
        ''' Nothing field name gives String.Empty too.
        ''' </summary>
        Public Function LoadValueFormCustiomData(ByVal fieldName As String) As String
            Dim ret As String = String.Empty
            Dim customData As String = String.Empty

            If TypeOf Me Is Document Then
                customData = DirectCast(Me, Model.Document).CustomData
            ElseIf TypeOf Me Is Model.File Then
                customData = DirectCast(Me, Model.File).CustomData
            ElseIf TypeOf Me Is Notification.Notification Then
                customData = DirectCast(Me, Notification.Notification).CustomData
            ElseIf TypeOf Me Is Company Then
                customData = DirectCast(Me, Model.AddressBook.Company).CustomData
            ElseIf TypeOf Me Is Person Then
                customData = DirectCast(Me, Model.AddressBook.Person).CustomData
            ElseIf TypeOf Me Is Model.Users.User Then
                customData = DirectCast(Me, Model.Users.User).CustomData
            ElseIf TypeOf Me Is GartaNia.Fundamentals.Model.WFForm.FormData Then
                customData = DirectCast(Me, GartaNia.Fundamentals.Model.WFForm.FormData).CustomData
            End If

            If Not String.IsNullOrEmpty(customData) AndAlso fieldName IsNot Nothing Then
                ' When no element matches, ExtractValueFromXMLString yields Nothing, so a caller
                ' can get Nothing here rather than String.Empty.
                ret = GartaNiaObject.ExtractValueFromXMLString(customData, fieldName)
            End If

            Return ret
        End Function

        ''' <summary>
        ''' Parses the whole string, so malformed XML throws XmlException. GetElementsByTagName
        ''' searches every depth and is case-sensitive, so after lowercasing only lowercase tags
        ''' match, and the first one in document order wins. Example: "&lt;customdata&gt;&lt;row
        ''' /&gt;&lt;amount&gt;5&lt;/amount&gt;&lt;/customdata&gt;" with field "Amount" gives "5".
        ''' With no match the function reaches its end without a Return, so it yields Nothing.
        ''' </summary>
        Private Shared Function ExtractValueFromXMLString(ByVal xmlString As String, ByVal fieldName As String) As String
            Dim doc As New System.Xml.XmlDocument
            doc.InnerXml = xmlString
            Dim nodeList As XmlNodeList
            nodeList = doc.GetElementsByTagName(fieldName.ToLower)
            If Not nodeList Is Nothing AndAlso nodeList.Count > 0 Then
                Return nodeList.Item(0).InnerText
            End If
        End Function

        ''' <summary>
        ''' Copies custom-data fields from sourceObject into destinationObject, matching elements by
        ''' name (ignoring case) among the direct children of each document's first node. In the
        ''' default mode a missing field is appended, and an existing one is replaced only when
        ''' isSourceOverrides is True. With combineResult True, isSourceOverrides is ignored and
        ''' only fields that fieldList marks as AccountCategory are touched; every other source
        ''' field is skipped.
        ''' </summary>
        Public Shared Sub MergeCustomData(ByVal sourceObject As ICustomData, ByVal destinationObject As ICustomData, ByVal isSourceOverrides As Boolean,
                                          Optional ByVal fieldList As GartaNiaDictionary(Of String, GartaNia.Fundamentals.Model.MetaForms.Field) = Nothing,
                                          Optional ByVal combineResult As Boolean = False)
            Dim sourceCustomDataString As String = sourceObject.CustomData
            Dim destinationCustomDataString As String = destinationObject.CustomData

            Dim souceXmlDoc As New XmlDocument
            Dim destinationXmlDoc As New XmlDocument
            ' An empty source leaves the destination unchanged.
            If Not String.IsNullOrEmpty(sourceCustomDataString) Then
                souceXmlDoc.InnerXml = sourceCustomDataString

                If Not String.IsNullOrEmpty(destinationCustomDataString) Then
                    destinationXmlDoc.InnerXml = destinationCustomDataString
                Else
                    ' An empty destination simply takes the source string verbatim, so no parsing
                    ' or merging is needed.
                    destinationObject.CustomData = sourceCustomDataString
                    Return
                End If

                If souceXmlDoc.HasChildNodes Then
                    ' The first child node is cast to XmlElement, so the stored string is expected
                    ' to begin with its root element. A leading declaration or comment would make
                    ' DirectCast throw.
                    Dim customDataInc As XmlElement = DirectCast(souceXmlDoc.ChildNodes.Item(0), XmlElement)
                    If destinationXmlDoc.HasChildNodes Then
                        Dim customDataDest As XmlElement = DirectCast(destinationXmlDoc.ChildNodes.Item(0), XmlElement)

                        ' Each child is cast to XmlElement, so the root is expected to hold only
                        ' elements. A text child would throw InvalidCastException.
                        For Each xmlElementInc As XmlElement In customDataInc
                            Dim isExist As Boolean = False
                            Dim xmlElementDest As XmlElement

                            ' Linear scan for each source field: the first destination element
                            ' with the same name, in any letter case, is the match.
                            For Each existingXmlEl As XmlElement In customDataDest
                                If existingXmlEl.Name.ToLower = xmlElementInc.Name.ToLower Then
                                    isExist = True
                                    xmlElementDest = existingXmlEl
                                    Exit For
                                End If
                            Next

                            If combineResult Then
                                ' The fieldList lookup uses the source element's name exactly as
                                ' written, so the dictionary key must match that spelling.
                                If Not fieldList Is Nothing AndAlso fieldList.ContainsKey(xmlElementInc.Name) AndAlso fieldList(xmlElementInc.Name).Type = GartaNia.Fundamentals.Enums.Designer.BaseFieldType.AccountCategory Then
                                    If isExist Then
                                        ' Builds the union of the two id lists: source ids first
                                        ' in their own order, then destination ids not already
                                        ' present. Example: source "3 5" and destination "5 7"
                                        ' give "3 5 7".
                                        Dim newListIncValue As New List(Of Integer)
                                        ' AccountCategory values are integer ids separated by
                                        ' single spaces. An empty text gives no ids. Any other
                                        ' non-integer token, including the empty one between two
                                        ' spaces, makes System.Convert.ToInt32 throw.
                                        Dim splitInc() As String = xmlElementInc.InnerText.Split(" "c)
                                        If splitInc.Length > 0 AndAlso splitInc(0) <> "" Then
                                            For i As Integer = 0 To splitInc.Length - 1
                                                newListIncValue.Add(System.Convert.ToInt32(splitInc(i)))
                                            Next
                                        End If

                                        Dim newListDestValue As New List(Of Integer)
                                        Dim splitDestValue() As String = xmlElementDest.InnerText.Split(" "c)
                                        If splitDestValue.Length > 0 AndAlso splitDestValue(0) <> "" Then
                                            For i As Integer = 0 To splitDestValue.Length - 1
                                                newListDestValue.Add(System.Convert.ToInt32(splitDestValue(i)))
                                            Next
                                        End If

                                        For i As Integer = 0 To newListDestValue.Count - 1
                                            Dim isChildExisted As Boolean = False
                                            For j As Integer = 0 To newListIncValue.Count - 1
                                                If newListIncValue(j) = newListDestValue(i) Then
                                                    isChildExisted = True
                                                    Exit For
                                                End If
                                            Next
                                            If Not isChildExisted Then
                                                newListIncValue.Add(newListDestValue(i))
                                            End If
                                        Next

                                        ' Rebuilds the space-separated text with no trailing
                                        ' space. An empty union gives an empty string.
                                        Dim newValue As String = ""
                                        For i As Integer = 0 To newListIncValue.Count - 1
                                            If Not i = newListIncValue.Count - 1 Then
                                                newValue &= newListIncValue(i).ToString & " "
                                            Else
                                                newValue &= newListIncValue(i).ToString
                                            End If
                                        Next
                                        ' The merged text goes into the source document's element,
                                        ' not the destination's. The old destination element is
                                        ' then removed so the imported copy replaces it.
                                        ' sourceObject.CustomData itself is never rewritten.
                                        xmlElementInc.InnerText = newValue
                                        customDataDest.RemoveChild(xmlElementDest)
                                    End If

                                    ' This is reached both for a merged field and for an
                                    ' AccountCategory field the destination lacks. The node is
                                    ' appended at the end, so the order of fields in the
                                    ' destination can change.
                                    Dim importedNode As XmlNode = destinationXmlDoc.ImportNode(xmlElementInc, True)
                                    customDataDest.AppendChild(importedNode)
                                End If
                            Else
                                If isExist Then
                                    'If source overrides then we have to remove node and import node from source. If destination overrides then we can skip this element
                                    If isSourceOverrides Then
                                        customDataDest.RemoveChild(xmlElementDest)
                                        Dim importedNode As XmlNode = destinationXmlDoc.ImportNode(xmlElementInc, True)
                                        customDataDest.AppendChild(importedNode)
                                    End If
                                Else
                                    'if source element does not exist in destination elements then just add it in destination xml document
                                    Dim importedNode As XmlNode = destinationXmlDoc.ImportNode(xmlElementInc, True)
                                    customDataDest.AppendChild(importedNode)
                                End If
                            End If
                        Next
                    End If
                End If
                ' The destination string is rebuilt from the parsed document, so its layout and
                ' quoting follow XmlDocument's serialization rather than the original text.
                destinationObject.CustomData = destinationXmlDoc.InnerXml
            End If
        End Sub

        Public Shared Sub SetCustomFieldValue(ByVal gartaniaObject As ICustomData, ByVal fieldName As String, ByVal fieldValue As Object)

        End Sub

        ''' <summary>
        ''' Looks only at direct children of the root and compares names ignoring case. It returns
        ''' String.Empty when there is no custom data, no root, or no match. Unlike
        ''' GetCustomAttributeText, it finds a tag written "AMOUNT" when asked for "amount".
        ''' </summary>
        Public Function GetCustomText(ByVal fieldName As String) As String
            Dim customDataString As String = Me.GetCustomXml
            If String.IsNullOrEmpty(customDataString) Then
                Return String.Empty
            End If

            Dim xmlDoc As New XmlDocument()
            xmlDoc.InnerXml = customDataString
            If xmlDoc.HasChildNodes Then
                Dim customDataInc As XmlElement = DirectCast(xmlDoc.ChildNodes.Item(0), XmlElement)
                For Each xmlElementInc As XmlElement In customDataInc
                    If xmlElementInc.Name.ToLower = fieldName.ToLower Then
                        Return xmlElementInc.InnerText
                    End If
                Next
            End If
            Return String.Empty

        End Function


        ''' <summary>
        ''' Returns element text, not an attribute value: the first element at any depth whose tag
        ''' equals the lowercased field name. Tags in other cases are not found. A miss yields
        ''' Nothing, while empty custom data yields String.Empty.
        ''' </summary>
        Public Function GetCustomAttributeText(ByVal fieldName As String) As String
            Dim customDataString As String = Me.GetCustomXml
            If String.IsNullOrEmpty(customDataString) Then
                Return String.Empty
            End If

            Return GartaNiaObject.ExtractValueFromXMLString(customDataString, fieldName.ToLower)
        End Function

        ''' <summary>
        ''' Searches every depth, ignoring case. A nested element therefore counts as present even
        ''' where GetCustomText, which checks only direct children, would not return it.
        ''' </summary>
        Public Function ContainsCustomData(ByVal fieldName As String) As Boolean
            Dim customDataString As String = Me.GetCustomXml

            If String.IsNullOrEmpty(customDataString) Then
                Return False
            End If

            Dim xmlDoc As New XmlDocument()
            xmlDoc.InnerXml = customDataString
            'Try to find element
            If xmlDoc.HasChildNodes Then
                Dim customDataElement As XmlElement = DirectCast(xmlDoc.ChildNodes.Item(0), XmlElement)
                Return ContainsCustomData(fieldName, customDataElement)
            End If
            Return False
        End Function


        ''' <summary>
        ''' Depth-first search: it checks each child's name, then descends into that child before
        ''' moving to the next sibling. Only elements have their names compared.
        ''' </summary>
        Private Function ContainsCustomData(ByVal fieldName As String, ByVal currentNode As XmlElement) As Boolean
            For Each nodeInc As XmlNode In currentNode
                If TypeOf nodeInc Is XmlElement AndAlso nodeInc.Name.ToLower = fieldName.ToLower Then
                    Return True
                End If

                If nodeInc.HasChildNodes Then
                    If ContainsCustomData(fieldName, DirectCast(nodeInc, XmlElement)) Then
                        Return True
                    End If
                End If
            Next
            Return False
        End Function

        ''' <summary>
        ''' Supplies the custom data for GetCustomText, GetCustomAttributeText and
        ''' ContainsCustomData. It covers Contact, whereas LoadValueFormCustiomData tests Company
        ''' and Person. Any other subtype gives String.Empty, so those lookups report nothing found.
        ''' </summary>
        Private Function GetCustomXml() As String
            If TypeOf Me Is Document Then
                Return CType(Me, Model.Document).CustomData
            ElseIf TypeOf Me Is Model.File Then
                Return CType(Me, Model.File).CustomData
            ElseIf TypeOf Me Is Notification.Notification Then
                Return CType(Me, Notification.Notification).CustomData
            ElseIf TypeOf Me Is GartaNia.Fundamentals.Model.AddressBook.Contact Then
                Return CType(Me, GartaNia.Fundamentals.Model.AddressBook.Contact).CustomData
            ElseIf TypeOf Me Is GartaNia.Fundamentals.Model.WFForm.FormData Then
                Return CType(Me, GartaNia.Fundamentals.Model.WFForm.FormData).CustomData
            ElseIf TypeOf Me Is Model.Users.User Then
                Return CType(Me, Model.Users.User).CustomData
            End If

            Return String.Empty
        End Function

        ''' <summary>
        ''' Maps a TableId to the subtype loader whose result is returned as ICustomData, and
        ''' Person, Company and Contact all share Contact.LoadById. The Boolean flags passed differ
        ''' per table and also differ from those LoadGartaniaObjectById passes for the same tables.
        ''' Any table not listed, such as FileFolder, throws a plain Exception.
        ''' </summary>
        Public Shared Function LoadICustomDataObjectById(ByVal provider As Provider, ByVal recordId As Integer, ByVal tableId As TableId) As ICustomData
            Select Case tableId
                Case TableId.Document
                    Return Document.LoadById(provider, recordId, False, False, False, False, False, False, True)
                Case TableId.File
                    Return Model.File.LoadById(provider, recordId, False, False, True, True, False, True)
                Case TableId.Form
                    Return GartaNia.Fundamentals.Model.WFForm.FormData.LoadById(provider, recordId, True)
                Case TableId.User
                    Return User.LoadById(provider, recordId, False, True)
                Case TableId.Notification
                    Return Notification.Notification.LoadById(provider, recordId, True, False, False)
                Case TableId.Person, TableId.Company, TableId.Contact
                    Return GartaNia.Fundamentals.Model.AddressBook.Contact.LoadById(provider, recordId, True, True)
                Case Else
                    Throw New Exception("Worng tableId parameter for LoadICustomDataObjectById")
            End Select

        End Function

        ''' <summary>
        ''' Loads any supported record as the base type, so a caller such as GetLockedState can cast
        ''' it by node type afterwards. Person, Company and Contact all go through Contact.LoadById,
        ''' and tables outside the listed cases throw a plain Exception.
        ''' </summary>
        Public Shared Function LoadGartaniaObjectById(ByVal provider As Provider, ByVal recordId As Integer, ByVal tableId As TableId) As GartaNiaObject
            Select Case tableId
                Case TableId.Person, TableId.Company, TableId.Contact
                    Return GartaNia.Fundamentals.Model.AddressBook.Contact.LoadById(provider, recordId, False, False)
                Case TableId.File
                    Return Model.File.LoadById(provider, recordId, True, False, True, True, False, False)
                Case TableId.FileFolder
                    Return FileFolder.LoadById(provider, recordId, False)
                Case TableId.Form
                    Return GartaNia.Fundamentals.Model.WFForm.FormData.LoadById(provider, recordId, True)
                Case TableId.FormFolder
                    Return Global.GartaNia.Fundamentals.Model.WFForm.FormFolder.LoadById(provider, recordId)
                Case TableId.Notification
                    Return Notification.Notification.LoadById(provider, recordId, True, False, False)
                Case TableId.OrganizationalUnit
                    Return OrganizationalUnit.LoadById(provider, recordId, False)
                Case TableId.OUFolder
                    Return OUFolder.LoadById(provider, recordId, False)
                Case TableId.TemplateFolder
                    Return TemplateFolder.LoadById(provider, recordId)
                Case TableId.Document
                    Return Document.LoadById(provider, recordId, True, False, False, False, False, False, False)
                Case TableId.User
                    Return User.LoadById(provider, recordId, False, False)
                Case Else
                    Throw New Exception("Wrong tableId parameter for LoadGartaniaObjectById")
            End Select

        End Function

        ''' <summary>
        ''' Returns False, with both flags cleared, when the object cannot be loaded. Node types
        ''' other than File, FileFolder, FormFolder and Document still return True but leave locked
        ''' and parentFileIsLocked as the caller passed them. A node type whose table
        ''' LoadGartaniaObjectById does not handle throws.
        ''' </summary>
        Public Shared Function GetLockedState(ByVal provider As Provider, ByVal id As Integer, ByVal nodeType As NodeType, ByRef locked As Boolean, ByRef parentFileIsLocked As Boolean) As Boolean
            ' The node type is converted to a TableId before loading. If that conversion gives a
            ' table LoadGartaniaObjectById does not handle, the call throws instead of returning
            ' False.
            Dim loadedObject As GartaNiaObject = GartaNiaObject.LoadGartaniaObjectById(provider, id, GartaNia.Fundamentals.Enums.Convert.NodeTypeToTableId(nodeType, True))
            If loadedObject Is Nothing Then
                locked = False
                parentFileIsLocked = False
                Return False
            End If

            ' Each cast assumes the loader for that node's table returned the matching subtype.
            Select Case nodeType
                Case NodeType.File
                    locked = DirectCast(loadedObject, Model.File).Locked
                    parentFileIsLocked = False

                Case NodeType.FileFolder
                    locked = False
                    parentFileIsLocked = DirectCast(loadedObject, FileFolder).ParentFileIsLocked

                Case NodeType.FormFolder
                    locked = False
                    parentFileIsLocked = DirectCast(loadedObject, WFForm.FormFolder).ParentFileIsLocked

                Case NodeType.Document
                    locked = DirectCast(loadedObject, Document).Locked
                    parentFileIsLocked = DirectCast(loadedObject, Document).ParentFileIsLocked
            End Select

            Return True ' We loaded locked state succesfully
        End Function

        ''' <summary>
        ''' Maps a table to its default icon. Company uses Images.contact, while Contact and any
        ''' unlisted table fall back to Images.undefined.
        ''' </summary>
        Public Shared Function GetDefaultImageByTableId(ByVal tableId As TableId) As Images
            Select Case tableId
                Case TableId.OrganizationalUnit
                    Return Images.ou
                Case TableId.OUFolder
                    Return Images.ou_folder
                Case TableId.File
                    Return Images.file_icon
                Case TableId.FileFolder
                    Return Images.action_folder_closed
                Case TableId.FormFolder
                    Return Images.open_folder_forms
                Case TableId.Form
                    Return Images.forms
                Case TableId.Document
                    Return Images.attachment
                Case TableId.Company
                    Return Images.contact
                Case TableId.Person
                    Return Images.person
                Case TableId.User
                    Return Images.user
                Case TableId.TemplateFolder
                    Return Images.templates_for_forms
                Case TableId.WebSite
                    Return Images.web_site
                Case Else
                    Return Images.undefined
            End Select
        End Function

        ''' <summary>
        ''' Diffs two custom-data strings field by field. Both element lists are sorted by name and
        ''' walked like a merge. A name only in the first gives an item with Value2 Nothing, a name
        ''' only in the second gives an item with Value1 Nothing, and a name in both gives an item
        ''' only when the elements differ. Example: a, b, c against b, c, d with c changed yields
        ''' items for a, c and d. Repeated names overwrite the dictionary entry, so the last pair
        ''' wins.
        ''' </summary>
        Public Shared Function CompareCustomData(ByVal customData1 As String, ByVal customData2 As String) As GartaNiaDictionary(Of String, CustomDataDiffItem)
            Dim dict As New GartaNiaDictionary(Of String, CustomDataDiffItem)
            Dim xmlElements1 As List(Of XmlElement) = GetCustomDataXmlElementsSorted(customData1)
            Dim xmlElements2 As List(Of XmlElement) = GetCustomDataXmlElementsSorted(customData2)
            Dim count1 As Integer = 0
            Dim count2 As Integer = 0
            ' The loop ends only when both lists are used up, and each pass advances at least one
            ' index.
            While count1 < xmlElements1.Count OrElse count2 < xmlElements2.Count
                Dim element1 As XmlElement = Nothing
                Dim element2 As XmlElement = Nothing
                If count1 < xmlElements1.Count Then
                    element1 = xmlElements1(count1)
                End If
                If count2 < xmlElements2.Count Then
                    element2 = xmlElements2(count2)
                End If
                ' The first side advances alone when the second list is used up or when the first
                ' element's name sorts lower.
                If element2 Is Nothing OrElse (element1 IsNot Nothing AndAlso element1.Name < element2.Name) Then
                    dict(element1.Name) = New CustomDataDiffItem(element1.Name, element1.OuterXml, Nothing)
                    count1 += 1
                ElseIf element1 Is Nothing OrElse (element2 IsNot Nothing AndAlso element1.Name > element2.Name) Then
                    dict(element2.Name) = New CustomDataDiffItem(element2.Name, Nothing, element2.OuterXml)
                    count2 += 1
                Else
                    If Not CustomDataXmlElementsAreEqual(element1, element2) Then
                        dict(element1.Name) = New CustomDataDiffItem(element1.Name, element1.OuterXml, element2.OuterXml)
                    End If
                    count1 += 1
                    count2 += 1
                End If
            End While
            Return dict
        End Function

        ''' <summary>
        ''' Blank or Nothing input gives an empty list, so the diff treats that side as having no
        ''' fields. Only direct children of the root are taken, each cast to XmlElement, and the
        ''' list is ordered by name.
        ''' </summary>
        Private Shared Function GetCustomDataXmlElementsSorted(ByVal customDataXml As String) As List(Of XmlElement)
            Dim elements As New List(Of XmlElement)
            Dim xmlDocument As XmlDocument
            If customDataXml IsNot Nothing AndAlso customDataXml.Trim <> "" Then
                xmlDocument = New XmlDocument
                xmlDocument.LoadXml(customDataXml)
                For Each element As XmlElement In xmlDocument.DocumentElement
                    elements.Add(element)
                Next
            End If
            elements.Sort(AddressOf CompareXmlNodesByName)
            Return elements
        End Function

        ''' <summary>
        ''' Uses an exact, case-sensitive name match among the root's direct children. It returns
        ''' the first match's text, or Nothing for blank input or no match.
        ''' </summary>
        Public Shared Function GetCustomDataValue(ByVal customData As String, ByVal name As String) As String
            Dim xmlDocument As XmlDocument
            If customData IsNot Nothing AndAlso customData.Trim <> "" Then
                xmlDocument = New XmlDocument()
                xmlDocument.LoadXml(customData)
                For Each element As XmlElement In xmlDocument.DocumentElement
                    If element.Name = name Then
                        Return element.InnerText
                    End If
                Next
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' Two elements are equal when they have the same number of attributes and the same inner
        ''' text ignoring case. Every attribute of the first must also have a same-named attribute
        ''' in the second whose value is equal ignoring case. Child structure is compared only
        ''' through InnerText, so differently nested markup with the same text counts as equal.
        ''' </summary>
        Private Shared Function CustomDataXmlElementsAreEqual(ByVal xmlElement1 As XmlElement, ByVal xmlElement2 As XmlElement) As Boolean
            If xmlElement1.Attributes.Count <> xmlElement2.Attributes.Count Then
                Return False
            End If
            If String.Compare(xmlElement1.InnerText, xmlElement2.InnerText, True) <> 0 Then
                Return False
            End If
            For Each att1 As XmlAttribute In xmlElement1.Attributes
                Dim att2 As XmlAttribute = xmlElement2.Attributes(att1.Name)
                If att2 Is Nothing OrElse String.Compare(att2.Value, att1.Value, True) <> 0 Then
                    Return False
                End If
            Next
            Return True
        End Function


        ''' <summary>
        ''' Orders elements by name using String.Compare's culture-sensitive, case-sensitive
        ''' comparison.
        ''' </summary>
        Private Shared Function CompareXmlNodesByName(ByVal xmlNode1 As XmlNode, ByVal xmlNode2 As XmlNode) As Integer
            Return String.Compare(xmlNode1.Name, xmlNode2.Name)
        End Function

        ''' <summary>
        ''' The first matching TypeOf branch wins, so the order of checks decides which property is
        ''' read for a type that passes several. Statuses return their Status text, files and
        ''' documents their Title, and anything unlisted gives String.Empty.
        ''' </summary>
        Public Function GetGartaNiaObjectDisplayName() As String
            If TypeOf Me Is OrganizationalUnit Then
                Return CType(Me, OrganizationalUnit).Name
            ElseIf TypeOf Me Is OUFolder Then
                Return CType(Me, OUFolder).Name
            ElseIf TypeOf Me Is Model.File Then
                Return CType(Me, Model.File).Title
            ElseIf TypeOf Me Is FileFolder Then
                Return CType(Me, FileFolder).Name
            ElseIf TypeOf Me Is Document Then
                Return CType(Me, Document).Title
            ElseIf TypeOf Me Is GartaNia.Fundamentals.Model.WFForm.FormData Then
                Return CType(Me, GartaNia.Fundamentals.Model.WFForm.FormData).Name
            ElseIf TypeOf Me Is Global.GartaNia.Fundamentals.Model.WFForm.FormFolder Then
                Return CType(Me, Global.GartaNia.Fundamentals.Model.WFForm.FormFolder).Name
            ElseIf TypeOf Me Is FileStatus Then
                Return CType(Me, FileStatus).Status
            ElseIf TypeOf Me Is DocumentStatus Then
                Return CType(Me, DocumentStatus).Status
            ElseIf TypeOf Me Is Person Then
                Return CType(Me, Person).DisplayName
            ElseIf TypeOf Me Is Company Then
                Return CType(Me, Company).DisplayName
            ElseIf TypeOf Me Is DocumentType Then
                Return CType(Me, DocumentType).Name
            ElseIf TypeOf Me Is FileType Then
                Return CType(Me, FileType).Name
            Else
                Return String.Empty
            End If
        End Function

        ''' <summary>
        ''' Reads the id property of the matching subtype. Specific types are tested before NodeBase
        ''' and OrganizationItem, so those general cases apply only when no earlier check matched.
        ''' For any other type it reports the missing case through
        ''' LogException.ThrowDebugExceptionFromClient with the runtime type name, then returns 0.
        ''' </summary>
        Public Function GetGartaNiaObjectId() As Integer
            If TypeOf Me Is OrganizationalUnit Then
                Return CType(Me, OrganizationalUnit).OrganizationalUnitId
            ElseIf TypeOf Me Is OUFolder Then
                Return CType(Me, OUFolder).OUFolderId
            ElseIf TypeOf Me Is Model.File Then
                Return CType(Me, Model.File).Id
            ElseIf TypeOf Me Is FileFolder Then
                Return CType(Me, FileFolder).Id
            ElseIf TypeOf Me Is Document Then
                Return CType(Me, Document).Id
            ElseIf TypeOf Me Is GartaNia.Fundamentals.Model.WFForm.FormData Then
                Return CType(Me, GartaNia.Fundamentals.Model.WFForm.FormData).FormDataId
            ElseIf TypeOf Me Is Global.GartaNia.Fundamentals.Model.WFForm.FormFolder Then
                Return CType(Me, Global.GartaNia.Fundamentals.Model.WFForm.FormFolder).FormFolderId
            ElseIf TypeOf Me Is GartaNia.Fundamentals.Model.AddressBook.Contact Then
                Return CType(Me, GartaNia.Fundamentals.Model.AddressBook.Contact).ContactId
            ElseIf TypeOf Me Is User Then
                Return CType(Me, User).UserId
            ElseIf TypeOf Me Is FileStatus Then
                Return CType(Me, FileStatus).FileStatusId
            ElseIf TypeOf Me Is DocumentStatus Then
                Return CType(Me, DocumentStatus).DocumentStatusId
            ElseIf TypeOf Me Is WebColorType Then
                Return CType(Me, WebColorType).WebColorTypeId
            ElseIf TypeOf Me Is WebSiteThemeFontFamily Then
                Return CType(Me, WebSiteThemeFontFamily).WebSiteThemeFontFamilyId
            ElseIf TypeOf Me Is WebSiteThemeBackgroundImage Then
                Return CType(Me, WebSiteThemeBackgroundImage).WebSiteThemeBackgroundImageId
            ElseIf TypeOf Me Is WebFile Then
                Return CType(Me, WebFile).WebFileId
            ElseIf TypeOf Me Is Global.GartaNia.Fundamentals.Model.Nodes.NodeBase Then
                Return CType(Me, Global.GartaNia.Fundamentals.Model.Nodes.NodeBase).Id
            ElseIf TypeOf Me Is OrganizationItem Then
                Return CType(Me, OrganizationItem).Id
            ElseIf TypeOf Me Is Notification.Notification Then
                Return CType(Me, Notification.Notification).NotificationId
            ElseIf TypeOf Me Is EnvironmentStatistics Then
                Return CType(Me, EnvironmentStatistics).StatisticsId
            ElseIf TypeOf Me Is Global.GartaNia.Fundamentals.Model.AddressBook.Country Then
                Return CType(Me, Global.GartaNia.Fundamentals.Model.AddressBook.Country).CountryId
            ElseIf TypeOf Me Is DocumentType Then
                Return CType(Me, DocumentType).DocumentTypeId
            ElseIf TypeOf Me Is FileType Then
                Return CType(Me, FileType).FileTypeId
            ElseIf TypeOf Me Is Alert.Alert Then
                Return CType(Me, Alert.Alert).AlertId
            ElseIf TypeOf Me Is Model.Part.Part Then
                Return CType(Me, Model.Part.Part).PartId
            ElseIf TypeOf Me Is Model.MetaForms.Value Then
                Return CType(Me, Model.MetaForms.Value).ValueId
            ElseIf TypeOf Me Is ContactType Then
                Return CType(Me, ContactType).ContactTypeId
            Else
                Dim typeName As String = Me.GetType.FullName
                If Not String.IsNullOrEmpty(typeName) Then
                    Dim debugMsg As String = String.Format("Debug exception for developers: QRS says: not implemented case for object {0} in GetGartaNiaObjectId ..\Fundamentals\Model\GartaNiaObject.vb", typeName)
                    LogException.ThrowDebugExceptionFromClient(Me.Provider, debugMsg, False)
                End If
                Return 0
            End If

        End Function

        ''' <summary>
        ''' Uses the same first-match order as the other dispatchers. Company and Person are tested
        ''' before Contact, so a type that would also pass the Contact check still gets its specific
        ''' table. A NodeBase takes its table from its NodeType through the same conversion
        ''' GetLockedState uses, and anything else is TableId.Unknown.
        ''' </summary>
        Public Function GetGartaNiaObjectTableId() As TableId
            If TypeOf Me Is OrganizationalUnit Then
                Return TableId.OrganizationalUnit
            ElseIf TypeOf Me Is OUFolder Then
                Return TableId.OUFolder
            ElseIf TypeOf Me Is Model.File Then
                Return TableId.File
            ElseIf TypeOf Me Is FileFolder Then
                Return TableId.FileFolder
            ElseIf TypeOf Me Is Document Then
                Return TableId.Document
            ElseIf TypeOf Me Is WFForm.FormData Then
                Return TableId.Form
            ElseIf TypeOf Me Is WFForm.FormFolder Then
                Return TableId.FormFolder
            ElseIf TypeOf Me Is Company Then
                Return TableId.Company
            ElseIf TypeOf Me Is Person Then
                Return TableId.Person
            ElseIf TypeOf Me Is GartaNia.Fundamentals.Model.AddressBook.Contact Then
                Return TableId.Contact
            ElseIf TypeOf Me Is ContactType Then
                Return TableId.ContactType
            ElseIf TypeOf Me Is Model.Users.User Then
                Return TableId.User
            ElseIf TypeOf Me Is Nodes.NodeBase Then
                Return GartaNia.Fundamentals.Enums.Convert.NodeTypeToTableId(CType(Me, Global.GartaNia.Fundamentals.Model.Nodes.NodeBase).NodeType, True)
            Else
                Return TableId.Unknown
            End If
        End Function

        ''' <summary>
        ''' Mirrors GetGartaNiaObjectTableId for node types: a NodeBase reports its own NodeType and
        ''' unlisted types give NodeType.Unknown. Both chains need the same entries when a type is
        ''' added.
        ''' </summary>
        Public Function GetGartaNiaObjectNodeType() As NodeType
            If TypeOf Me Is OrganizationalUnit Then
                Return NodeType.OrganizationUnit
            ElseIf TypeOf Me Is OUFolder Then
                Return NodeType.OUFolder
            ElseIf TypeOf Me Is Model.File Then
                Return NodeType.File
            ElseIf TypeOf Me Is FileFolder Then
                Return NodeType.FileFolder
            ElseIf TypeOf Me Is Document Then
                Return NodeType.Document
            ElseIf TypeOf Me Is WFForm.FormData Then
                Return NodeType.Form
            ElseIf TypeOf Me Is WFForm.FormFolder Then
                Return NodeType.FormFolder
            ElseIf TypeOf Me Is AddressBook.Company Then
                Return NodeType.Company
            ElseIf TypeOf Me Is AddressBook.Person Then
                Return NodeType.Person
            ElseIf TypeOf Me Is Model.AddressBook.Contact Then
                Return NodeType.Contact
            ElseIf TypeOf Me Is Model.Users.User Then
                Return NodeType.User
            ElseIf TypeOf Me Is Nodes.NodeBase Then
                Return CType(Me, Global.GartaNia.Fundamentals.Model.Nodes.NodeBase).NodeType
            Else
                Return NodeType.Unknown
            End If
        End Function


        ''' <summary>
        ''' Escapes text for use as element content by setting it as the InnerText of a throwaway
        ''' element and reading the serialized form back. Example: "a&lt;b &amp; c" becomes
        ''' "a&amp;lt;b &amp;amp; c". Double quotes are left as they are, which element content
        ''' allows.
        ''' </summary>
        Public Shared Function EncodeToXML(ByVal inputString As String) As String
            Dim doc As XmlDocument = New XmlDocument()
            doc.LoadXml("<foo/>")
            doc.DocumentElement.InnerText = inputString
            Return doc.DocumentElement.InnerXml
        End Function

        ''' <summary>
        ''' Appends &lt;name&gt;value&lt;/name&gt; with the value escaped. It writes nothing when
        ''' the value is empty or when extraCustomData already contains the tag as &lt;name&gt;,
        ''' &lt;name /&gt; or &lt;name/&gt;. The check is a plain substring match, so it is
        ''' case-sensitive and misses a tag written with attributes.
        ''' </summary>
        Public Shared Sub AddControlValue(ByRef stringBuilder As System.IO.StringWriter, ByVal name As String, ByVal value As String, ByVal extraCustomData As String)
            If Not String.IsNullOrEmpty(value) Then
                If String.IsNullOrEmpty(extraCustomData) OrElse
                   Not ((extraCustomData.Contains("<" & name & ">")) OrElse
                        (extraCustomData.Contains("<" & name & " />")) OrElse
                        (extraCustomData.Contains("<" & name & "/>"))) Then
                    stringBuilder.Write("<" & name & ">")
                    stringBuilder.Write(GartaNiaObject.EncodeToXML(value))
                    stringBuilder.Write("</" & name & ">")
                End If
            End If
        End Sub

        ''' <summary>
        ''' Writes a default value for a Double designer control and, for currency fields, a
        ''' companion currency-code tag. Both tags use the lowercased base-field alias, and each is
        ''' skipped on its own when extraCustomData already holds it as &lt;tag&gt; or &lt;tag
        ''' /&gt;. Nothing is written for a Nothing control or an empty alias.
        ''' </summary>
        Public Shared Sub AddDoubleControlValue(provider As Provider, ByRef customDataBuilder As System.IO.StringWriter,
                                doubleXamlControl As GartaNia.Fundamentals.Model.Designer.Double,
                                extraCustomData As String)
            If doubleXamlControl Is Nothing OrElse String.IsNullOrEmpty(doubleXamlControl.BaseFieldAlias) Then
                Return
            End If

            Dim baseFieldAlias As String = doubleXamlControl.BaseFieldAlias.ToLower
            Dim isTagAlreadyPresentsInExtraCustomData As Boolean = False
            If Not String.IsNullOrEmpty(extraCustomData) Then
                If (extraCustomData.Contains("<" & baseFieldAlias & ">")) OrElse
                   (extraCustomData.Contains("<" & baseFieldAlias & " />")) Then
                    isTagAlreadyPresentsInExtraCustomData = True
                End If
            End If

            If Not isTagAlreadyPresentsInExtraCustomData Then
                If doubleXamlControl.DefaultValue.HasValue Then
                    ' Convert.ToString formats with the current culture, so the decimal separator
                    ' in the stored text follows the machine's settings.
                    Dim defaultTextValue As String = System.Convert.ToString(doubleXamlControl.DefaultValue)
                    If Not String.IsNullOrEmpty(defaultTextValue) Then
                        customDataBuilder.Write("<" & baseFieldAlias & ">")
                        customDataBuilder.Write(GartaNiaObject.EncodeToXML(defaultTextValue))
                        customDataBuilder.Write("</" & baseFieldAlias & ">")
                    End If
                End If
            End If

            'Add additional tag for currency code
            Dim currencyBaseFieldAlias As String = (baseFieldAlias & "_servcustdatecurrencycode").ToLower

            ' Example: alias "Amount" gives the tags "amount" and
            ' "amount_servcustdatecurrencycode". This second check runs independently of whether
            ' the value tag was written.
            isTagAlreadyPresentsInExtraCustomData = False
            If Not String.IsNullOrEmpty(extraCustomData) Then
                If (extraCustomData.Contains("<" & currencyBaseFieldAlias & ">")) OrElse
                   (extraCustomData.Contains("<" & currencyBaseFieldAlias & " />")) Then
                    isTagAlreadyPresentsInExtraCustomData = True
                End If
            End If

            ' The tag is written only for currency controls with a positive default id that
            ' CheckAndFixCurrencyId keeps positive and that has a known code. The code is written
            ' without EncodeToXML escaping.
            If Not isTagAlreadyPresentsInExtraCustomData AndAlso doubleXamlControl.IsCurrency AndAlso doubleXamlControl.DefaultCurrencyId > 0 Then
                Dim currencyId As Integer = Currency.Currency.CheckAndFixCurrencyId(provider, doubleXamlControl.DefaultCurrencyId, True, False)
                If currencyId > 0 Then
                    Dim currencyCode As String = Currency.Currency.GetCurrencyCodeById(provider, currencyId, False)
                    If Not String.IsNullOrEmpty(currencyCode) Then
                        customDataBuilder.Write("<" & currencyBaseFieldAlias & ">")
                        customDataBuilder.Write(currencyCode)
                        customDataBuilder.Write("</" & currencyBaseFieldAlias & ">")
                    End If
                End If
            End If

        End Sub

        ''' <summary>
        ''' Writes an empty &lt;name /&gt; placeholder unless extraCustomData already has the tag in
        ''' one of the three forms AddControlValue checks. Unlike AddControlValue, it needs no value
        ''' to write.
        ''' </summary>
        Public Shared Sub AddEmptyValue(ByRef stringBuilder As System.IO.StringWriter, ByVal name As String, ByVal extraCustomData As String)
            If String.IsNullOrEmpty(extraCustomData) OrElse
               Not ((extraCustomData.Contains("<" & name & ">")) OrElse
                    (extraCustomData.Contains("<" & name & " />")) OrElse
                    (extraCustomData.Contains("<" & name & "/>"))) Then
                stringBuilder.Write("<" & name & " />")
            End If
        End Sub

        ''' <summary>
        ''' Stores a link as escaped text: the &lt;link type="n"&gt;value&lt;/link&gt; string passes
        ''' through EncodeToXML, so it becomes character data, not a child element. Example: a type
        ''' whose value is 2 and the value "x" give &lt;name&gt;&amp;lt;link
        ''' type="2"&amp;gt;x&amp;lt;/link&amp;gt;&lt;/name&gt;. Only the &lt;name&gt; form is
        ''' looked for in extraCustomData, so an existing &lt;name /&gt; does not stop the write.
        ''' </summary>
        Public Shared Sub AddLinkValue(ByRef stringBuilder As System.IO.StringWriter, ByVal name As String, ByVal type As LinkType, ByVal value As String, ByVal extraCustomData As String)
            If Not String.IsNullOrEmpty(value) Then
                If String.IsNullOrEmpty(extraCustomData) OrElse
                       Not (extraCustomData.Contains("<" & name & ">")) Then

                    stringBuilder.Write("<" & name & ">")
                    stringBuilder.Write(GartaNiaObject.EncodeToXML(String.Format("<link type=""{0}"">{1}</link>", CInt(type).ToString(), value)))
                    stringBuilder.Write("</" & name & ">")
                End If
            End If
        End Sub

        ''' <summary>
        ''' Adds part only when no existing entry has the same PartRecordId, PartTableId and
        ''' FormFieldId, so repeated calls with equal keys keep the first entry. The matches are
        ''' copied into resultList only to count them.
        ''' </summary>
        Public Shared Sub AddPartToParts(ByVal part As Model.Part.Part, ByRef parts As GartaNiaObjectList(Of Model.Part.Part))
            Dim filteredResult = From item As Model.Part.Part In parts Where item.PartRecordId = part.PartRecordId AndAlso item.PartTableId = part.PartTableId AndAlso item.FormFieldId = part.FormFieldId

            Dim resultList As New GartaNiaObjectList(Of Model.Part.Part)
            resultList.AddRange(filteredResult)

            If resultList.Count = 0 Then
                parts.Add(part)
            End If

        End Sub

        ''' <summary>
        ''' Cache shared across every instance and provider; 0 means it has not been loaded yet.
        ''' </summary>
        Private Shared _AutomaticDiscardingUnlimitedPredefinedCodeId As Integer = 0

        Public Shared Function AutomaticDiscardingUnlimitedPredefinedCodeId(ByVal provider As Provider) As Integer
            ' Offline providers never trigger the load and get whatever an earlier call cached, or
            ' 0. A load that finds no code leaves the cache at 0, so the next call tries again.
            If Not TypeOf provider Is Providers.Offline.Provider AndAlso _AutomaticDiscardingUnlimitedPredefinedCodeId = 0 Then
                Dim code As AutomaticDiscardingCode = AutomaticDiscardingCode.LoadUnlimitedPredefined(provider)
                If code IsNot Nothing Then
                    _AutomaticDiscardingUnlimitedPredefinedCodeId = code.AutomaticDiscardingCodeId
                End If
            End If
            Return _AutomaticDiscardingUnlimitedPredefinedCodeId
        End Function

        ''' <summary>
        ''' Edits the raw custom-data string of a Document or File with string operations, not an
        ''' XML parser, and leaves other types untouched. The name is lowercased, so tags are
        ''' written and matched in lowercase. By default an existing &lt;name&gt;…&lt;/name&gt; is
        ''' kept and only a missing or self-closing one is set. With overwriteExistedValue, the text
        ''' between the first &lt;name&gt; and the first &lt;/name&gt; is replaced.
        ''' </summary>
        Public Sub AddCustomDataValue(ByVal name As String, ByVal value As String, Optional ByVal overwriteExistedValue As Boolean = False)

            name = name.ToLower

            Dim customData As String
            If TypeOf Me Is Document Then
                customData = CType(Me, Document).CustomData
            ElseIf TypeOf Me Is Model.File Then
                customData = CType(Me, Model.File).CustomData
            Else
                Exit Sub
            End If

            ' The value is escaped and cleared of illegal XML characters here because no
            ' XmlDocument escapes it during the splice below.
            value = GartaNiaObject.PrepareForXmlInsertion(value)
            value = Gartania.StringHelperFunctions.String.RemoveIllegalXMLChars(value)

            Dim t1 As String = "<" & name & " />"
            Dim t2 As String = "<" & name & ">"
            Dim t3 As String = "</" & name & ">"

            Dim customData1 As String = "<customdata><row />"
            Dim customData2 As String = "</customdata>"

            ' Empty custom data starts from a root that holds a single <row /> element.
            If String.IsNullOrEmpty(customData) Then
                customData = customData1 & customData2
            End If

            customData = customData.Replace("<customdata />", "").Replace("<customdata/>", "")

            ' For this one field, a stored value of exactly 3 is removed first. The field then
            ' counts as absent and is rewritten with the new value even without
            ' overwriteExistedValue.
            If name = "outlooksentreceiveddate" Then
                customData = customData.Replace(t2 & "3" & t3, "")
            End If

            If overwriteExistedValue Then
                If Not customData.Contains(t2) OrElse Not customData.Contains(t3) Then
                    ' Example: "<customdata><row /><x /></customdata>" with name "x" and value "1"
                    ' first loses <x />, then its closing root tag, and ends as "<customdata><row
                    ' /><x>1</x></customdata>".
                    customData = customData.Replace(t1, "")
                    customData = customData.Replace(customData2, "") & t2 & value & t3 & customData2
                Else
                    ' part1 runs up to and including the first opening tag, and part2 starts at
                    ' the first closing tag, so only the text of the first occurrence is replaced.
                    Dim part1 As String = customData.Substring(0, customData.IndexOf(t2) + t2.Length)
                    Dim part2 As String = customData.Substring(customData.IndexOf(t3))
                    customData = part1 & value & part2
                End If
            ElseIf Not customData.Contains(t2) OrElse Not customData.Contains(t3) Then
                customData = customData.Replace(t1, "")
                customData = customData.Replace(customData2, "") & t2 & value & t3 & customData2
            End If

            ' Writes the edited string back to the same subtype it was read from.
            If TypeOf Me Is Document Then
                CType(Me, Document).CustomData = customData
            ElseIf TypeOf Me Is Model.File Then
                CType(Me, Model.File).CustomData = customData
            Else
                Exit Sub
            End If
        End Sub

        ''' <summary>
        ''' Prepares a value for the string splice in AddCustomDataValue: it escapes &amp;, double
        ''' quote, &lt; and &gt; and drops apostrophes. &amp; is replaced first so the entities
        ''' added after it are not escaped a second time. Empty or Nothing input gives an empty
        ''' string.
        ''' </summary>
        Public Shared Function PrepareForXmlInsertion(ByVal input As String) As String
            If String.IsNullOrEmpty(input) Then
                Return ""
            End If

            ' A value starting with "/o=" is reduced to the text after its last "/cn=". Example:
            ' "/o=A/ou=B/cn=C/cn=abc" gives "abc". If no "/cn=" follows the prefix, or it sits at
            ' the very start of the remainder, the result is empty.
            If input.StartsWith("/o=") Then
                input = input.Remove(0, "/o=".Length)

                If input.LastIndexOf("/cn=") > 0 Then
                    input = input.Remove(0, input.LastIndexOf("/cn="))
                    input = input.Remove(0, "/cn=".Length)
                    Return input.Replace("&", "&amp;").Replace("""", "&quot;").Replace("<", "&lt;").Replace(">", "&gt;").Replace("'", "")
                Else
                    Return ""
                End If
            Else
                Return input.Replace("&", "&amp;").Replace("""", "&quot;").Replace("<", "&lt;").Replace(">", "&gt;").Replace("'", "")
            End If
        End Function

        'Returns string in format <Short System.DateTime> for the date specified. 
        'If date is empty returns empty string
        Protected Function GetShortDateTimeString(ByVal dateTime As Nullable(Of Date)) As String
            ' Returns empty for Nothing or any date IsDateFilled rejects. Otherwise the date is
            ' formatted with the current culture's short date and short time patterns joined by a
            ' space.
            If (Not IsDateFilled(dateTime)) Then
                Return String.Empty
            End If

            Return dateTime.Value.ToString(GetShortDateTimeFormat())
        End Function

        ''' <summary>
        ''' Applies the same checks as GetShortDateTimeString but uses only the culture's short date
        ''' pattern.
        ''' </summary>
        Protected Function GetShortDateString(ByVal dateTime As Nullable(Of Date)) As String
            If (Not IsDateFilled(dateTime)) Then
                Return String.Empty
            End If

            Return dateTime.Value.ToString(GetShortDateFormat())
        End Function

        'Checks whether the date specified is set and valid
        Protected Function IsDateFilled(ByVal dateTime As Nullable(Of Date)) As Boolean
            ' A date counts as filled only if it has a value, lies after MIN_DATE, is not flagged
            ' by IsEmptyDate, and lies after the SQL Server datetime minimum. A date equal to
            ' either bound counts as empty.
            If (Not dateTime.HasValue) Then
                Return False
            End If

            If dateTime.Value <= MIN_DATE Then
                Return False
            End If

            If GartaNia.Fundamentals.Functions.DateTime.IsEmptyDate(dateTime.Value) Then
                Return False
            End If

            If dateTime.Value <= System.Data.SqlTypes.SqlDateTime.MinValue.Value Then
                Return False
            End If

            Return True
        End Function

        ''' <summary>
        ''' The pattern is built from CurrentCulture on each call, so output follows the thread's
        ''' culture at the moment of formatting.
        ''' </summary>
        Protected Function GetShortDateTimeFormat() As String
            Return System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern & " " & System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.ShortTimePattern
        End Function

        Protected Function GetShortDateFormat() As String
            Return System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern
        End Function

#End Region

#End Region

#Region " Custom data diff "

        ''' <summary>
        ''' One entry from CompareCustomData. Value1 holds the element's OuterXml from the first
        ''' string and Value2 from the second, and Nothing on a side means the field is missing
        ''' there. The fields are ReadOnly, so an item cannot change after construction.
        ''' </summary>
        Public Class CustomDataDiffItem
            Public ReadOnly FieldName As String
            Public ReadOnly Value1 As String
            Public ReadOnly Value2 As String

            Public Sub New(ByVal fieldName As String, ByVal value1 As String, ByVal value2 As String)
                Me.FieldName = fieldName
                Me.Value1 = value1
                Me.Value2 = value2

            End Sub
        End Class

#End Region

    End Class


End Namespace
