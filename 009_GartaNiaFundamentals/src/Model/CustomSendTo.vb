' Holds one configurable "send to" entry: its kind, label key, save-as pattern, target, lock flag,
' shortcut action, position, and user-name and user-group strings. The shared members check the
' provider and then pass loading, saving and deleting on to the provider's CustomSendTo store.
' ToXml and FromXml round-trip every property as attributes of one element. DisplayName resolves
' Name through Label. ParseTargetName fills tags in a save-as pattern from an object's custom
' data.
Imports GartaNia.Fundamentals.Functions.CustomData
Imports GartaNia.Fundamentals.Functions
Namespace Model
Public Class CustomSendTo
    Inherits GartaNiaObject

#Region "Enums"

    ''' <summary>
    ''' ToXml writes these values as numbers and FromXml reads them back, so changing an explicit
    ''' value changes how stored entries are read. The values 100 to 102 lie above LastItem.
    ''' </summary>
    Public Enum ItemType
        FirstItem = -1
        Shortcut = 0
        Document = 1
        LastItem = 99
        ' Further members that callers use, numbered after the last value in order of first use.
        LiveProjectWorkplace = 100
        Mailto = 101
        Folder = 102
    End Enum

    ''' <summary>
    ''' The ShortcutAction property is a plain Integer, so these values are kept there only as their
    ''' numbers.
    ''' </summary>
    Public Enum ItemShortcutAction
        None = -1
        LocateInTree = 0
        ShowProperties = 1
        Open = 2
    End Enum

#End Region

#Region "Constructors"

    Friend Sub New(provider As Provider)
        MyBase.New(provider)
    End Sub

    Public Shared Function Create(provider As Provider) As CustomSendTo
        If provider Is Nothing Then Throw New ArgumentNullException("provider")
        Return New CustomSendTo(provider)
    End Function

#End Region

#Region "Properties"

    Private _CustomSendToId As Integer
    Public Property CustomSendToId As Integer
        Get
            Return _CustomSendToId
        End Get
        Set(value As Integer)
            _CustomSendToId = value
        End Set
    End Property

    Private _Type As CustomSendTo.ItemType
    Public Property Type As CustomSendTo.ItemType
        Get
            Return _Type
        End Get
        Set(value As CustomSendTo.ItemType)
            _Type = value
        End Set
    End Property

    Private _Name As String
    Public Property Name As String
        Get
            Return _Name
        End Get
        Set(value As String)
            _Name = value
        End Set
    End Property

    ''' <summary>
    ''' Name is treated as a label key. A null or empty name returns an empty string without a
    ''' lookup.
    ''' </summary>
    Public ReadOnly Property DisplayName As String
        Get
            If Not String.IsNullOrEmpty(_Name) Then
                Return Label.GetLabel(_Name, Provider)
            Else
                Return String.Empty
            End If
        End Get
    End Property

    Private _SaveAsName As String
    Public Property SaveAsName As String
        Get
            Return _SaveAsName
        End Get
        Set(value As String)
            _SaveAsName = value
        End Set
    End Property

    Private _Target As String
    Public Property Target As String
        Get
            Return _Target
        End Get
        Set(value As String)
            _Target = value
        End Set
    End Property

    Private _TargetLock As Boolean
    Public Property TargetLock As Boolean
        Get
            Return _TargetLock
        End Get
        Set(value As Boolean)
            _TargetLock = value
        End Set
    End Property

    Private _ShortcutAction As Integer
    ''' <summary>
    ''' Declared as Integer rather than ItemShortcutAction, so any number is accepted without a
    ''' check against that enum.
    ''' </summary>
    Public Property ShortcutAction As Integer
        Get
            Return _ShortcutAction
        End Get
        Set(value As Integer)
            _ShortcutAction = value
        End Set
    End Property

    Private _Position As Integer
    Public Property Position As Integer
        Get
            Return _Position
        End Get
        Set(value As Integer)
            _Position = value
        End Set
    End Property

    Private _UserNames As String
    Public Property UserNames As String
        Get
            Return _UserNames
        End Get
        Set(value As String)
            ' Null becomes an empty string, so after any assignment the getter never returns
            ' Nothing. Before the first assignment, the field is still Nothing.
            If String.IsNullOrEmpty(value) Then
                value = String.Empty
            End If
            _UserNames = value
        End Set
    End Property

    Private _UserGroups As String
    Public Property UserGroups As String
        Get
            Return _UserGroups
        End Get
        Set(value As String)
            ' Same null-to-empty rule as UserNames.
            If String.IsNullOrEmpty(value) Then
                value = String.Empty
            End If
            _UserGroups = value
        End Set
    End Property

    Public Overrides Sub Reload()
        'Nothing to do
    End Sub

    ''' <summary>
    ''' Hides the base Clone with a typed result. The DirectCast requires the base Clone to return a
    ''' CustomSendTo instance.
    ''' </summary>
    Public Overloads Function Clone() As CustomSendTo
        Return DirectCast(MyBase.Clone(), CustomSendTo)
    End Function

#End Region

#Region "Save & Load"

    ''' <summary>
    ''' Returns the store's result as is. Unlike CustomImage.Save, it does not write an id back into
    ''' the object.
    ''' </summary>
    Public Shared Function Save(provider As Provider, customSendTo As CustomSendTo) As Integer
        If provider Is Nothing Then Throw New ArgumentNullException("provider")
        Return provider.CustomSendTo.Save(customSendTo)
    End Function

    Public Shared Function LoadAll(provider As Provider) As GartaNiaObjectList(Of CustomSendTo)
        If provider Is Nothing Then Throw New ArgumentNullException("provider")
        Return provider.CustomSendTo.LoadAll
    End Function

    Public Shared Function LoadByTypeId(provider As Provider, typeId As ItemType) As GartaNiaObjectList(Of CustomSendTo)
        If provider Is Nothing Then Throw New ArgumentNullException("provider")
        Return provider.CustomSendTo.LoadByTypeId(typeId)
    End Function

    ''' <summary>
    ''' Gibt an ob für einen Elementtyp (Shortcut/Document) eindeutig abgefragt werden kann
    ''' Es kann nicht abgefragt werden, wenn ein Element übergreifend in mehreren Typen vorkommedann
    ''' Von Shortcuts kann folgender SQL-Befehl nicht ausgeführt werden: SELECT CUSTOMSENDTOID, TYPE, .. WHERE TYPE = [1/2]. TYPE kann sowohl 1 als auch 2 sein, da es ein Shortcut und ein Dokument sein kann
    ''' </summary>
    ''' <param name="type">Typ der geladen werden soll</param>
    ''' <returns>Kann per Typ geladen werden</returns>
    Public Shared Function CanBeLoadedByType(type As ItemType) As Boolean
        ' Only Shortcut and Document return True. Every other member, including FirstItem,
        ' LastItem and the values 100 to 102, returns False. Example: Folder returns False.
        Dim result As Boolean = False
        Select Case type
            Case ItemType.Shortcut
                result = True
            Case ItemType.Document
                result = True
        End Select
        Return result
    End Function

    ''' <summary>
    ''' The result is keyed by ItemType, with one list per kind.
    ''' </summary>
    Public Shared Function LoadAllByCurrentUserId(provider As Provider) As GartaNiaDictionary(Of ItemType, GartaNiaObjectList(Of CustomSendTo))
        If provider Is Nothing Then Throw New ArgumentNullException("provider")
        Return provider.CustomSendTo.LoadAllByCurrentUserId
    End Function

    Public Shared Function Delete(provider As Provider, id As Integer) As Integer
        ' A null provider raises ArgumentException here, not ArgumentNullException as in Create,
        ' Save and the Load methods.
        If provider Is Nothing Then Throw New ArgumentException("provider")
        Return provider.CustomSendTo.Delete(id)
    End Function

    Public Shared Function ParseTargetName(provider As Provider, saveAsName As String, gartaniaObject As GartaNiaObject) As String
        If provider Is Nothing Then Throw New ArgumentException("provider")
        ' The result comes entirely from ReplaceTagsWithCustomDataValues, applied to the pattern
        ' and the given object.
        Return ReplaceTagsWithCustomDataValues(provider, saveAsName, gartaniaObject)
    End Function

#End Region

    ''' <summary>
    ''' Each property becomes one attribute; Type is written as its numeric value. These attribute
    ''' names must match the ones FromXml reads.
    ''' </summary>
    Public Overrides Function ToXml(parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
        Dim el = MyBase.ToXml(parentElement)
        SetAttribute(el, "id", CustomSendToId)
        SetAttribute(el, "type", CInt(Type))
        SetAttribute(el, "name", Name)
        SetAttribute(el, "saveAsName", SaveAsName)
        SetAttribute(el, "target", Target)
        SetAttribute(el, "targetLock", TargetLock)
        SetAttribute(el, "shortcutAction", ShortcutAction)
        SetAttribute(el, "position", Position)
        SetAttribute(el, "userGroups", UserGroups)
        SetAttribute(el, "userNames", UserNames)
        Return el
    End Function

    ''' <summary>
    ''' Checks only the element name; a null provider is passed on unchecked. Most values are read
    ''' with GetString and converted implicitly to Integer or Boolean on assignment. Text that does
    ''' not convert raises InvalidCastException.
    ''' </summary>
    Public Shared Function FromXml(provider As Provider, currentElement As System.Xml.XmlElement) As CustomSendTo
        If currentElement.Name <> GetType(CustomSendTo).Name Then
            Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(CustomSendTo).Name, currentElement.Name))
        Else
            Dim item = New CustomSendTo(provider)
            item.CustomSendToId = GetString(currentElement, "id")
            ' The integer is converted implicitly to ItemType; a number with no matching member is
            ' kept as it is.
            item.Type = GetInteger(currentElement, "type")
            item.Name = GetString(currentElement, "name")
            item.SaveAsName = GetString(currentElement, "saveAsName")
            item.Target = GetString(currentElement, "target")
            item.TargetLock = GetString(currentElement, "targetLock")
            item.ShortcutAction = GetString(currentElement, "shortcutAction")
            item.Position = GetString(currentElement, "position")
            ' Both values pass through their setters, so a null result is stored as an empty
            ' string.
            item.UserNames = GetString(currentElement, "userNames")
            item.UserGroups = GetString(currentElement, "userGroups")
            Return item
        End If
    End Function

End Class
End Namespace
