' Stand-in for Microsoft.Office.Interop.Outlook: the application, its session and folders, explorers
' and inspectors, and the mail, appointment, contact and other items as the project's parts call
' them. No Outlook and no MAPI store here: items, folders and attachments live in memory; a mail item
' saved with SaveAs is written as a MIME message (MimeKit), and Send files it under Sent Items.
Imports System.IO
Imports System.Runtime.InteropServices
Imports MimeKit

Namespace Microsoft.Office.Interop.Outlook

    Public Enum OlItemType
        olMailItem = 0
        olAppointmentItem = 1
        olContactItem = 2
    End Enum

    Public Enum OlDefaultFolders
        olFolderDeletedItems = 3
        olFolderSentMail = 5
        olFolderInbox = 6
    End Enum

    Public Enum OlWindowState
        olMaximized = 0
        olMinimized = 1
        olNormalWindow = 2
    End Enum

    Public Enum OlUserPropertyType
        olText = 1
        olNumber = 3
        olYesNo = 6
    End Enum

    Public Enum OlMailRecipientType
        olOriginator = 0
        olTo = 1
        olCC = 2
        olBCC = 3
    End Enum

    Public Enum OlAttachmentType
        olByValue = 1
        olOLE = 6
    End Enum

    Public Enum OlObjectClass
        olExplorer = 34
        olInspector = 35
    End Enum

    Public Enum OlFolderDisplayMode
        olFolderDisplayNormal = 0
    End Enum

    Public Enum OlInspectorClose
        olSave = 0
        olDiscard = 1
    End Enum

    Public Class _Application

        Private ReadOnly _Session As [NameSpace]
        Private ReadOnly _Explorers As Explorers
        Private ReadOnly _Inspectors As New Inspectors

        Public Sub New()
            _Session = New [NameSpace](Me)
            _Explorers = New Explorers(Me)
            _Explorers.Add(_Session.GetDefaultFolder(OlDefaultFolders.olFolderInbox))
        End Sub

        Public ReadOnly Property Session As [NameSpace]
            Get
                Return _Session
            End Get
        End Property

        ''' <summary>Only the "MAPI" namespace exists.</summary>
        Public Function GetNamespace(ByVal Type As String) As [NameSpace]
            If Not String.Equals(Type, "MAPI", StringComparison.OrdinalIgnoreCase) Then Throw New COMException("Unknown namespace " & Type)
            Return _Session
        End Function

        ''' <summary>A new, unsaved item of the given type (not yet in any folder).</summary>
        Public Function CreateItem(ByVal ItemType As OlItemType) As Object
            Select Case ItemType
                Case OlItemType.olMailItem : Return New MailItem(Me)
                Case OlItemType.olContactItem : Return New ContactItem(Me)
                Case OlItemType.olAppointmentItem : Return New AppointmentItem(Me)
                Case Else : Throw New COMException("Item type " & CInt(ItemType) & " is not supported.")
            End Select
        End Function

        Public ReadOnly Property Explorers As Explorers
            Get
                Return _Explorers
            End Get
        End Property

        Public ReadOnly Property Inspectors As Inspectors
            Get
                Return _Inspectors
            End Get
        End Property

        Public Function ActiveExplorer() As Explorer
            Return _Explorers.Active
        End Function

        ''' <summary>The last inspector shown, or Nothing.</summary>
        Public Function ActiveInspector() As Inspector
            Return _Inspectors.Active
        End Function

        ''' <summary>The window in front: the active inspector, else the active explorer.</summary>
        Public Function ActiveWindow() As Object
            If _Inspectors.Active IsNot Nothing Then Return _Inspectors.Active
            Return _Explorers.Active
        End Function

        Public ReadOnly Property Version As String
            Get
                Return "16.0.0.0"
            End Get
        End Property

    End Class

    Public Class Application
        Inherits _Application
    End Class

    <ProgId("Outlook.Application")>
    Public Class ApplicationClass
        Inherits Application
    End Class

    ''' <summary>
    ''' The MAPI session: one store with the default folders, and the current user (named after
    ''' the machine's user).
    ''' </summary>
    Public Class [NameSpace]

        Private ReadOnly _App As _Application
        Private ReadOnly _Folders As New Folders
        Private ReadOnly _Defaults As New Dictionary(Of OlDefaultFolders, Folder)
        Private ReadOnly _CurrentUser As Recipient

        Friend Sub New(ByVal app As _Application)
            _App = app
            Dim store As New Folder(app, "Personal Folders", Nothing)
            _Folders.Add(store)
            _Defaults(OlDefaultFolders.olFolderInbox) = store.Folders.Add("Inbox")
            _Defaults(OlDefaultFolders.olFolderSentMail) = store.Folders.Add("Sent Items")
            _Defaults(OlDefaultFolders.olFolderDeletedItems) = store.Folders.Add("Deleted Items")
            ContactsFolder = store.Folders.Add("Contacts")
            ContactsFolder.Folders.Add("Suggested Contacts")
            Dim user = Environment.UserName
            _CurrentUser = New Recipient(user, user & "@" & Environment.MachineName.ToLowerInvariant() & ".local", OlMailRecipientType.olOriginator)
        End Sub

        Public ReadOnly Property Application As Application
            Get
                Return CType(_App, Application)
            End Get
        End Property

        Friend ReadOnly ContactsFolder As MAPIFolder

        Public Function GetDefaultFolder(ByVal FolderType As OlDefaultFolders) As MAPIFolder
            Return _Defaults(FolderType)
        End Function

        Public ReadOnly Property Folders As Folders
            Get
                Return _Folders
            End Get
        End Property

        Public ReadOnly Property CurrentUser As Recipient
            Get
                Return _CurrentUser
            End Get
        End Property

    End Class

    Public Class MAPIFolder

        Private Shared _NextId As Integer
        Friend ReadOnly App As _Application
        Private ReadOnly _Folders As Folders
        Private ReadOnly _Items As New Items
        Private ReadOnly _Parent As MAPIFolder

        Friend Sub New(ByVal app As _Application, ByVal name As String, ByVal parent As MAPIFolder)
            Me.App = app
            Me.Name = name
            _Parent = parent
            _Folders = New Folders(Me)
            _NextId += 1
            EntryID = "0000000038A1BB1005E5101AA1BB08002B2A56C2" & _NextId.ToString("X8")
        End Sub

        Public Property Name As String
        Public ReadOnly Property EntryID As String

        Public ReadOnly Property Parent As Object
            Get
                Return _Parent
            End Get
        End Property

        Public ReadOnly Property FolderPath As String
            Get
                If _Parent Is Nothing Then Return "\\" & Name
                Return _Parent.FolderPath & "\" & Name
            End Get
        End Property

        Public ReadOnly Property Folders As Folders
            Get
                Return _Folders
            End Get
        End Property

        Public ReadOnly Property Items As Items
            Get
                Return _Items
            End Get
        End Property

    End Class

    Public Class Folder
        Inherits MAPIFolder

        Friend Sub New(ByVal app As _Application, ByVal name As String, ByVal parent As MAPIFolder)
            MyBase.New(app, name, parent)
        End Sub
    End Class

    Public Class Folders
        Implements IEnumerable

        Private ReadOnly _Owner As MAPIFolder
        Private ReadOnly _Items As New List(Of Folder)

        Friend Sub New(Optional ByVal owner As MAPIFolder = Nothing)
            _Owner = owner
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return _Items.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Index As Object) As MAPIFolder
            Get
                If TypeOf Index Is String Then
                    Dim key = CStr(Index)
                    Return _Items.First(Function(f) String.Equals(f.Name, key, StringComparison.OrdinalIgnoreCase))
                End If
                Return _Items(CInt(Index) - 1)
            End Get
        End Property

        Public Function Add(ByVal Name As String, Optional ByVal Type As Object = Nothing) As MAPIFolder
            Dim f As New Folder(_Owner.App, Name, _Owner)
            _Items.Add(f)
            Return f
        End Function

        Friend Sub Add(ByVal f As Folder)
            _Items.Add(f)
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _Items.GetEnumerator()
        End Function
    End Class

    Public Class Items
        Implements IEnumerable

        Private ReadOnly _Items As New List(Of Object)

        Public ReadOnly Property Count As Integer
            Get
                Return _Items.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Index As Object) As Object
            Get
                Return _Items(CInt(Index) - 1)
            End Get
        End Property

        ''' <summary>An item came into the folder (saved, moved or sent there).</summary>
        Public Event ItemAdd(ByVal Item As Object)

        Friend Sub Add(ByVal item As Object)
            If _Items.Contains(item) Then Return
            _Items.Add(item)
            RaiseEvent ItemAdd(item)
        End Sub

        Friend Sub Remove(ByVal item As Object)
            _Items.Remove(item)
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return New List(Of Object)(_Items).GetEnumerator()
        End Function
    End Class

    Public Class Explorer

        Private ReadOnly _App As _Application
        Private ReadOnly _Selection As New Selection

        Friend Sub New(ByVal app As _Application, ByVal folder As MAPIFolder)
            _App = app
            CurrentFolder = folder
        End Sub

        Public ReadOnly Property [Class] As OlObjectClass
            Get
                Return OlObjectClass.olExplorer
            End Get
        End Property

        Public Property CurrentFolder As MAPIFolder

        ''' <summary>The items selected in the explorer (the host fills it).</summary>
        Public ReadOnly Property Selection As Selection
            Get
                Return _Selection
            End Get
        End Property

        Public Property WindowState As OlWindowState = OlWindowState.olNormalWindow

        Public Sub Activate()
            _App.Explorers.Active = Me
        End Sub

    End Class

    Public Class ExplorerClass
        Inherits Explorer

        Friend Sub New(ByVal app As _Application, ByVal folder As MAPIFolder)
            MyBase.New(app, folder)
        End Sub
    End Class

    Public Class Explorers
        Implements IEnumerable

        Private ReadOnly _App As _Application
        Private ReadOnly _Items As New List(Of Explorer)
        Friend Active As Explorer

        Friend Sub New(ByVal app As _Application)
            _App = app
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return _Items.Count
            End Get
        End Property

        Public Function Add(ByVal Folder As Object, Optional ByVal DisplayMode As OlFolderDisplayMode = OlFolderDisplayMode.olFolderDisplayNormal) As Explorer
            Dim e As New ExplorerClass(_App, CType(Folder, MAPIFolder))
            _Items.Add(e)
            If Active Is Nothing Then Active = e
            Return e
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _Items.GetEnumerator()
        End Function
    End Class

    ''' <summary>The window an item is shown in.</summary>
    Public Class Inspector

        Private ReadOnly _Owner As Inspectors

        Friend Sub New(ByVal owner As Inspectors, ByVal item As Object)
            _Owner = owner
            CurrentItem = item
        End Sub

        Public ReadOnly Property CurrentItem As Object

        Public ReadOnly Property [Class] As OlObjectClass
            Get
                Return OlObjectClass.olInspector
            End Get
        End Property

        Private _WordEditor As Word.Document

        ''' <summary>Items are edited in a Word document, as in Outlook.</summary>
        Public ReadOnly Property IsWordMail As Boolean
            Get
                Return TypeOf CurrentItem Is OutlookItemBase
            End Get
        End Property

        ''' <summary>
        ''' The Word document that edits the item's body: it starts with the body's text, and every
        ''' change to it is written back to Body (and to HTMLBody when the item has one).
        ''' </summary>
        Public ReadOnly Property WordEditor As Object
            Get
                If _WordEditor Is Nothing AndAlso TypeOf CurrentItem Is OutlookItemBase Then
                    Dim item = CType(CurrentItem, OutlookItemBase)
                    Dim doc = New Word.Application().Documents.Add()
                    doc.TextValue = If(item.Body, String.Empty)
                    doc.TextChangedCallback = Sub(text)
                                                  item.Body = text
                                                  If Not String.IsNullOrEmpty(item.HTMLBody) Then
                                                      item.HTMLBody = "<html><body>" & Net.WebUtility.HtmlEncode(text).Replace(vbCr, "<br>") & "</body></html>"
                                                  End If
                                              End Sub
                    _WordEditor = doc
                End If
                Return _WordEditor
            End Get
        End Property

        Public Property WindowState As OlWindowState = OlWindowState.olNormalWindow

        Public Sub Close(ByVal SaveMode As OlInspectorClose)
            If SaveMode = OlInspectorClose.olSave AndAlso TypeOf CurrentItem Is OutlookItemBase Then CType(CurrentItem, OutlookItemBase).Save()
            _Owner.Remove(Me)
        End Sub

        Public Sub Activate()
            _Owner.Active = Me
        End Sub

    End Class

    Public Class Inspectors
        Implements IEnumerable

        Private ReadOnly _Items As New List(Of Inspector)
        Friend Active As Inspector

        Public ReadOnly Property Count As Integer
            Get
                Return _Items.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Index As Object) As Inspector
            Get
                Return _Items(CInt(Index) - 1)
            End Get
        End Property

        ''' <summary>Shows an item in a new inspector, which becomes the active one.</summary>
        Public Function Add(ByVal Item As Object) As Inspector
            Dim i As New Inspector(Me, Item)
            _Items.Add(i)
            Active = i
            Return i
        End Function

        Friend Sub Remove(ByVal i As Inspector)
            _Items.Remove(i)
            If Active Is i Then Active = _Items.LastOrDefault()
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _Items.GetEnumerator()
        End Function
    End Class

    ''' <summary>The items selected in an explorer (1-based, as Outlook counts).</summary>
    Public Class Selection
        Implements IEnumerable

        Private ReadOnly _Items As New List(Of Object)

        Public ReadOnly Property Count As Integer
            Get
                Return _Items.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Index As Object) As Object
            Get
                Return _Items(CInt(Index) - 1)
            End Get
        End Property

        Public Sub Add(ByVal item As Object)
            _Items.Add(item)
        End Sub

        Public Sub Clear()
            _Items.Clear()
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _Items.GetEnumerator()
        End Function
    End Class

    ''' <summary>
    ''' Named MAPI properties of an item, attachment or address entry, by their proptag address
    ''' ("http://schemas.microsoft.com/mapi/proptag/0x...."). GetProperty throws for a property the
    ''' object does not have, as Outlook does.
    ''' </summary>
    Public Class PropertyAccessor

        Private ReadOnly _Values As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)

        Private Shared Function Key(ByVal schemaName As String) As String
            Dim i = schemaName.LastIndexOf("/"c)
            Return If(i >= 0, schemaName.Substring(i + 1), schemaName)
        End Function

        Public Function GetProperty(ByVal SchemaName As String) As Object
            Dim value As Object = Nothing
            If Not _Values.TryGetValue(Key(SchemaName), value) Then Throw New COMException("The property """ & SchemaName & """ is unknown or cannot be found.")
            Return value
        End Function

        Public Sub SetProperty(ByVal SchemaName As String, ByVal Value As Object)
            _Values(Key(SchemaName)) = Value
        End Sub

    End Class

    ''' <summary>Outlook's PR_SMTP_ADDRESS, PR_ATTACH_METHOD and PR_ATTACH_MIME_TAG property tags.</summary>
    Friend Module PropTags
        Friend Const SmtpAddress As String = "0x39FE001E"
        Friend Const AttachMethod As String = "0x37050003"
        Friend Const AttachMimeTag As String = "0x370E001E"
    End Module

    Public Class UserProperty
        Public Property Name As String
        Public Property Type As OlUserPropertyType

        Private _Value As Object

        ''' <summary>Kept in the property's type, as Outlook keeps it: a yes/no property holds a Boolean, a number a Double.</summary>
        Public Property Value As Object
            Get
                Return _Value
            End Get
            Set(value As Object)
                Select Case Type
                    Case OlUserPropertyType.olYesNo : _Value = CBool(value)
                    Case OlUserPropertyType.olNumber : _Value = CDbl(value)
                    Case Else : _Value = value
                End Select
            End Set
        End Property

        Friend Parent As UserProperties

        Public Sub Delete()
            Parent.Remove(Me)
        End Sub
    End Class

    Public Class UserProperties
        Implements IEnumerable

        Private ReadOnly _Items As New List(Of UserProperty)

        Public ReadOnly Property Count As Integer
            Get
                Return _Items.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Index As Object) As UserProperty
            Get
                If TypeOf Index Is String Then Return Find(CStr(Index))
                Return _Items(CInt(Index) - 1)
            End Get
        End Property

        Public Function Add(ByVal Name As String, ByVal Type As OlUserPropertyType, Optional ByVal AddToFolderFields As Object = Nothing, Optional ByVal DisplayFormat As Object = Nothing) As UserProperty
            Dim p = Find(Name)
            If p IsNot Nothing Then Return p
            p = New UserProperty With {.Name = Name, .Type = Type, .Parent = Me}
            Select Case Type
                Case OlUserPropertyType.olYesNo : p.Value = False
                Case OlUserPropertyType.olNumber : p.Value = 0
                Case Else : p.Value = String.Empty
            End Select
            _Items.Add(p)
            Return p
        End Function

        ''' <summary>The property of that name, or Nothing.</summary>
        Public Function Find(ByVal Name As String, Optional ByVal Custom As Object = Nothing) As UserProperty
            Return _Items.FirstOrDefault(Function(p) String.Equals(p.Name, Name, StringComparison.OrdinalIgnoreCase))
        End Function

        Friend Sub Remove(ByVal p As UserProperty)
            _Items.Remove(p)
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _Items.GetEnumerator()
        End Function
    End Class

    Public Class AddressEntry

        Private ReadOnly _PropertyAccessor As New PropertyAccessor

        Friend Sub New(ByVal name As String, ByVal address As String)
            Me.Name = name
            Me.Address = address
            _PropertyAccessor.SetProperty(PropTags.SmtpAddress, address)
        End Sub

        Public ReadOnly Property Name As String
        Public ReadOnly Property Address As String

        Public ReadOnly Property Type As String
            Get
                Return "SMTP"
            End Get
        End Property

        Public ReadOnly Property PropertyAccessor As PropertyAccessor
            Get
                Return _PropertyAccessor
            End Get
        End Property

        ''' <summary>No Exchange server here: every address is a plain SMTP one.</summary>
        Public Function GetExchangeUser() As Object
            Return Nothing
        End Function

    End Class

    ''' <summary>
    ''' A recipient: "Name &lt;address&gt;" or a bare address. It is resolved when it has an
    ''' address, and its address entry is there once resolved.
    ''' </summary>
    Public Class Recipient

        Friend Sub New(ByVal name As String, ByVal address As String, ByVal type As OlMailRecipientType)
            Me.Name = name
            Me.Address = address
            Me.Type = type
        End Sub

        Friend Shared Function Parse(ByVal text As String, ByVal type As OlMailRecipientType) As Recipient
            text = text.Trim()
            Dim name As String = text, address As String = Nothing
            Dim lt = text.IndexOf("<"c), gt = text.LastIndexOf(">"c)
            If lt >= 0 AndAlso gt > lt Then
                address = text.Substring(lt + 1, gt - lt - 1).Trim()
                name = text.Substring(0, lt).Trim().Trim(""""c)
                If name = String.Empty Then name = address
            ElseIf text.Contains("@") Then
                address = text
            End If
            Return New Recipient(name, address, type)
        End Function

        Public ReadOnly Property Name As String
        Public ReadOnly Property Address As String
        Public Property Type As Integer

        Public ReadOnly Property Resolved As Boolean
            Get
                Return Not String.IsNullOrEmpty(Address)
            End Get
        End Property

        Public Function Resolve() As Boolean
            Return Resolved
        End Function

        Public ReadOnly Property AddressEntry As AddressEntry
            Get
                If Not Resolved Then Return Nothing
                Return New AddressEntry(Name, Address)
            End Get
        End Property

    End Class

    Public Class Recipients
        Implements IEnumerable

        Private ReadOnly _Items As New List(Of Recipient)

        Public ReadOnly Property Count As Integer
            Get
                Return _Items.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Index As Object) As Recipient
            Get
                Return _Items(CInt(Index) - 1)
            End Get
        End Property

        Public Function Add(ByVal Name As String) As Recipient
            Dim r = Recipient.Parse(Name, OlMailRecipientType.olTo)
            _Items.Add(r)
            Return r
        End Function

        Public Sub Remove(ByVal Index As Integer)
            _Items.RemoveAt(Index - 1)
        End Sub

        ''' <summary>True when every recipient has an address.</summary>
        Public Function ResolveAll() As Boolean
            Return _Items.All(Function(r) r.Resolved)
        End Function

        Friend Function Line(ByVal type As OlMailRecipientType) As String
            Return String.Join("; ", _Items.Where(Function(r) r.Type = type).Select(Function(r) r.Name))
        End Function

        Friend Sub SetLine(ByVal type As OlMailRecipientType, ByVal value As String)
            _Items.RemoveAll(Function(r) r.Type = type)
            If String.IsNullOrEmpty(value) Then Return
            For Each part In value.Split(";"c, ","c)
                If part.Trim() <> String.Empty Then _Items.Add(Recipient.Parse(part, type))
            Next
        End Sub

        Friend Function OfType(ByVal type As OlMailRecipientType) As IEnumerable(Of Recipient)
            Return _Items.Where(Function(r) r.Type = type)
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _Items.GetEnumerator()
        End Function
    End Class

    ''' <summary>A file attached to an item, with its bytes held in memory.</summary>
    Public Class Attachment

        Private ReadOnly _Owner As Attachments
        Private ReadOnly _PropertyAccessor As New PropertyAccessor
        Friend ReadOnly Data As Byte()

        Friend Sub New(ByVal owner As Attachments, ByVal fileName As String, ByVal displayName As String, ByVal data As Byte(), ByVal type As OlAttachmentType)
            _Owner = owner
            Me.FileName = fileName
            Me.DisplayName = displayName
            Me.Data = data
            Me.Type = type
            _PropertyAccessor.SetProperty(PropTags.AttachMethod, If(type = OlAttachmentType.olOLE, 6, 1))
            _PropertyAccessor.SetProperty(PropTags.AttachMimeTag, MimeTypes.GetMimeType(fileName))
        End Sub

        Public ReadOnly Property FileName As String
        Public Property DisplayName As String
        Public ReadOnly Property Type As OlAttachmentType

        Public ReadOnly Property Size As Integer
            Get
                Return Data.Length
            End Get
        End Property

        Public ReadOnly Property Index As Integer
            Get
                Return _Owner.IndexOf(Me) + 1
            End Get
        End Property

        Public ReadOnly Property PropertyAccessor As PropertyAccessor
            Get
                Return _PropertyAccessor
            End Get
        End Property

        Public Sub SaveAsFile(ByVal Path As String)
            Dim dir = System.IO.Path.GetDirectoryName(System.IO.Path.GetFullPath(Path))
            If Not Directory.Exists(dir) Then Directory.CreateDirectory(dir)
            File.WriteAllBytes(Path, Data)
        End Sub

        Public Sub Delete()
            _Owner.Remove(Me)
        End Sub

    End Class

    Public Class Attachments
        Implements IEnumerable

        Private ReadOnly _Items As New List(Of Attachment)

        Public ReadOnly Property Count As Integer
            Get
                Return _Items.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Index As Object) As Attachment
            Get
                Return _Items(CInt(Index) - 1)
            End Get
        End Property

        ''' <summary>
        ''' Attaches a file (by its path) or an Outlook item (as a MIME message file). The display
        ''' name defaults to the file name.
        ''' </summary>
        Public Function Add(ByVal Source As Object, Optional ByVal Type As Object = Nothing, Optional ByVal Position As Object = Nothing, Optional ByVal DisplayName As Object = Nothing) As Attachment
            Dim fileName As String, data As Byte()
            If TypeOf Source Is OutlookItemBase Then
                Dim item = CType(Source, OutlookItemBase)
                fileName = OutlookItemBase.SafeFileName(If(item.Subject, "Untitled")) & ".msg"
                data = item.ToMimeBytes()
            Else
                Dim path = CStr(Source)
                If Not File.Exists(path) Then Throw New COMException("Cannot find this file. Verify the path and file name are correct: " & path)
                fileName = System.IO.Path.GetFileName(path)
                data = File.ReadAllBytes(path)
            End If
            Dim attachType = OlAttachmentType.olByValue
            If Microsoft.Office.Core.OfficeArguments.IsGiven(Type) Then attachType = CType(CInt(Type), OlAttachmentType)
            Dim shown = If(Microsoft.Office.Core.OfficeArguments.IsGiven(DisplayName), CStr(DisplayName), fileName)
            Dim a As New Attachment(Me, fileName, shown, data, attachType)
            _Items.Add(a)
            Return a
        End Function

        Public Sub Remove(ByVal Index As Integer)
            _Items.RemoveAt(Index - 1)
        End Sub

        Friend Sub Remove(ByVal a As Attachment)
            _Items.Remove(a)
        End Sub

        Friend Function IndexOf(ByVal a As Attachment) As Integer
            Return _Items.IndexOf(a)
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _Items.GetEnumerator()
        End Function
    End Class

    ''' <summary>
    ''' What every Outlook item has: subject, body, attachments, properties, its folder, and Save,
    ''' SaveAs, Move, Delete and Display.
    ''' </summary>
    Public MustInherit Class OutlookItemBase

        Private Shared _NextId As Integer
        Friend ReadOnly App As _Application
        Private ReadOnly _Attachments As New Attachments
        Private ReadOnly _UserProperties As New UserProperties
        Private ReadOnly _PropertyAccessor As New PropertyAccessor
        Friend ParentFolder As MAPIFolder
        Private _EntryID As String = String.Empty

        Friend Sub New(ByVal app As _Application)
            Me.App = app
        End Sub

        Public ReadOnly Property Application As Application
            Get
                Return CType(App, Application)
            End Get
        End Property

        Public ReadOnly Property Session As [NameSpace]
            Get
                Return App.Session
            End Get
        End Property

        Public ReadOnly Property Parent As Object
            Get
                Return ParentFolder
            End Get
        End Property

        ''' <summary>Empty until the item is saved in a folder, as in Outlook.</summary>
        Public ReadOnly Property EntryID As String
            Get
                Return _EntryID
            End Get
        End Property

        Public Property Subject As String = String.Empty
        Public Property Body As String = String.Empty
        Public Property HTMLBody As String = String.Empty
        Public Property Categories As String = String.Empty
        Public Property Saved As Boolean
        Public ReadOnly Property CreationTime As Date = Date.Now

        Public ReadOnly Property Attachments As Attachments
            Get
                Return _Attachments
            End Get
        End Property

        Public ReadOnly Property UserProperties As UserProperties
            Get
                Return _UserProperties
            End Get
        End Property

        Public ReadOnly Property PropertyAccessor As PropertyAccessor
            Get
                Return _PropertyAccessor
            End Get
        End Property

        ''' <summary>Keeps the item in its folder (the default folder of its kind when it has none).</summary>
        Public Sub Save()
            PutInto(If(ParentFolder, DefaultFolder()))
            Saved = True
        End Sub

        Friend Sub PutInto(ByVal folder As MAPIFolder)
            ' An item saved again in its own folder stays there (and does not come into it anew).
            If ParentFolder IsNot Nothing AndAlso ParentFolder IsNot folder Then ParentFolder.Items.Remove(Me)
            ParentFolder = folder
            folder.Items.Add(Me)
            If _EntryID = String.Empty Then
                _NextId += 1
                _EntryID = "00000000" & Guid.NewGuid().ToString("N").ToUpperInvariant() & _NextId.ToString("X8")
            End If
        End Sub

        ''' <summary>The folder a new item is saved in.</summary>
        Protected Overridable Function DefaultFolder() As MAPIFolder
            Return App.Session.GetDefaultFolder(OlDefaultFolders.olFolderInbox)
        End Function

        ''' <summary>Writes the item as a MIME message file (whatever save type is asked for).</summary>
        Public Sub SaveAs(ByVal Path As String, Optional ByVal Type As Object = Nothing)
            Dim dir = System.IO.Path.GetDirectoryName(System.IO.Path.GetFullPath(Path))
            If Not Directory.Exists(dir) Then Directory.CreateDirectory(dir)
            File.WriteAllBytes(Path, ToMimeBytes())
        End Sub

        Public Function Move(ByVal DestFldr As MAPIFolder) As Object
            PutInto(DestFldr)
            Return Me
        End Function

        ''' <summary>Moves the item to Deleted Items; an item already there goes away.</summary>
        Public Sub Delete()
            Dim deleted = App.Session.GetDefaultFolder(OlDefaultFolders.olFolderDeletedItems)
            If ParentFolder Is deleted Then
                deleted.Items.Remove(Me)
                ParentFolder = Nothing
            Else
                PutInto(deleted)
            End If
        End Sub

        Public Sub Display(Optional ByVal Modal As Object = Nothing)
            App.Inspectors.Add(Me)
        End Sub

        Public Sub Close(ByVal SaveMode As OlInspectorClose)
            If SaveMode = OlInspectorClose.olSave Then Save()
            For Each i As Inspector In App.Inspectors.Cast(Of Inspector).ToList()
                If i.CurrentItem Is Me Then i.Close(OlInspectorClose.olDiscard)
            Next
        End Sub

        Friend Shared Function SafeFileName(ByVal name As String) As String
            For Each c In System.IO.Path.GetInvalidFileNameChars()
                name = name.Replace(c, "_"c)
            Next
            Return name
        End Function

        ''' <summary>Fills the MIME message with the item's own fields (sender and recipients for mail).</summary>
        Protected Overridable Sub FillMessage(ByVal message As MimeMessage)
        End Sub

        Friend Function ToMimeBytes() As Byte()
            Dim message As New MimeMessage()
            message.Subject = If(Subject, String.Empty)
            FillMessage(message)
            Dim builder As New BodyBuilder()
            builder.TextBody = If(Body, String.Empty)
            If Not String.IsNullOrEmpty(HTMLBody) Then builder.HtmlBody = HTMLBody
            For Each a As Attachment In _Attachments
                builder.Attachments.Add(a.FileName, a.Data)
            Next
            message.Body = builder.ToMessageBody()
            Using ms As New MemoryStream()
                message.WriteTo(ms)
                Return ms.ToArray()
            End Using
        End Function

    End Class

    Public Class MailItem
        Inherits OutlookItemBase

        Private ReadOnly _Recipients As New Recipients

        Friend Sub New(ByVal app As _Application)
            MyBase.New(app)
            SenderName = app.Session.CurrentUser.Name
            SenderEmailAddress = app.Session.CurrentUser.Address
        End Sub

        Public ReadOnly Property Recipients As Recipients
            Get
                Return _Recipients
            End Get
        End Property

        Public Property [To] As String
            Get
                Return _Recipients.Line(OlMailRecipientType.olTo)
            End Get
            Set(value As String)
                _Recipients.SetLine(OlMailRecipientType.olTo, value)
            End Set
        End Property

        Public Property CC As String
            Get
                Return _Recipients.Line(OlMailRecipientType.olCC)
            End Get
            Set(value As String)
                _Recipients.SetLine(OlMailRecipientType.olCC, value)
            End Set
        End Property

        Public Property BCC As String
            Get
                Return _Recipients.Line(OlMailRecipientType.olBCC)
            End Get
            Set(value As String)
                _Recipients.SetLine(OlMailRecipientType.olBCC, value)
            End Set
        End Property

        Public Property SenderName As String
        Public Property SenderEmailAddress As String
        Public Property SenderEmailType As String = "SMTP"
        Public ReadOnly Property Sent As Boolean
        Public ReadOnly Property SentOn As Date = New Date(4501, 1, 1)
        Public Property ReceivedTime As Date = New Date(4501, 1, 1)
        Public Property SaveSentMessageFolder As MAPIFolder

        ''' <summary>
        ''' No mail server here: the mail is marked sent and filed in its sent-message folder
        ''' (Sent Items by default).
        ''' </summary>
        Public Sub Send()
            If _Recipients.Count = 0 Then Throw New COMException("There must be at least one name or contact group in the To, Cc, or Bcc box.")
            _Sent = True
            _SentOn = Date.Now
            PutInto(If(SaveSentMessageFolder, App.Session.GetDefaultFolder(OlDefaultFolders.olFolderSentMail)))
            Saved = True
        End Sub

        Protected Overrides Sub FillMessage(ByVal message As MimeMessage)
            message.From.Add(New MailboxAddress(If(SenderName, ""), If(SenderEmailAddress, "")))
            For Each r In _Recipients.OfType(OlMailRecipientType.olTo)
                message.To.Add(New MailboxAddress(r.Name, If(r.Address, r.Name)))
            Next
            For Each r In _Recipients.OfType(OlMailRecipientType.olCC)
                message.Cc.Add(New MailboxAddress(r.Name, If(r.Address, r.Name)))
            Next
            For Each r In _Recipients.OfType(OlMailRecipientType.olBCC)
                message.Bcc.Add(New MailboxAddress(r.Name, If(r.Address, r.Name)))
            Next
            If Sent Then message.Date = New DateTimeOffset(SentOn)
        End Sub

    End Class

    Public Class AppointmentItem
        Inherits OutlookItemBase

        Friend Sub New(ByVal app As _Application)
            MyBase.New(app)
        End Sub

        Public ReadOnly Property Recipients As New Recipients
        Public Property Start As Date
        Public Property [End] As Date
        Public Property Location As String = String.Empty
    End Class

    Public Class MeetingItem
        Inherits OutlookItemBase

        Friend Sub New(ByVal app As _Application)
            MyBase.New(app)
        End Sub

        Public ReadOnly Property Recipients As New Recipients
        Public Property SenderName As String = String.Empty
        Public Property SenderEmailAddress As String = String.Empty
    End Class

    Public Class PostItem
        Inherits OutlookItemBase

        Friend Sub New(ByVal app As _Application)
            MyBase.New(app)
        End Sub

        Public Property SenderName As String = String.Empty
        Public Property SenderEmailAddress As String = String.Empty
    End Class

    Public Class TaskItem
        Inherits OutlookItemBase

        Friend Sub New(ByVal app As _Application)
            MyBase.New(app)
        End Sub

        Public ReadOnly Property Recipients As New Recipients
    End Class

    Public Class ReportItem
        Inherits OutlookItemBase

        Friend Sub New(ByVal app As _Application)
            MyBase.New(app)
        End Sub
    End Class

    Public Class ContactItem
        Inherits OutlookItemBase

        Friend Sub New(ByVal app As _Application)
            MyBase.New(app)
        End Sub

        Public Property FullName As String = String.Empty
        Public Property Email1Address As String = String.Empty

        Protected Overrides Function DefaultFolder() As MAPIFolder
            Return App.Session.ContactsFolder
        End Function
    End Class

End Namespace
