' Defines a group record that is read from and written to an XML element, plus two list types that
' hold groups. GroupBase keeps the scalar attributes. Group adds a users list that is written as a
' child element of the group element. Serialization always runs base first: FromXml calls
' MyBase.FromXml before reading its own data, and ToXml takes the element the base returns and
' then adds to it. So each level adds to the element the level below it created or read. The
' element-taking constructors are shortcuts for building an empty object and then calling FromXml.
Namespace Objects

    ''' <summary>
    ''' A group with its member users. The users are nested as a child element inside the group
    ''' element.
    ''' </summary>
    Public Class Group
        Inherits Objects.GroupBase

        ''' <summary>
        ''' Backing field for Users. It stays Nothing until the Users getter first runs, and the
        ''' getter fills it in.
        ''' </summary>
        Private _Users As UserArrayList

        Public Sub New()
            MyBase.New()
        End Sub
        ''' <summary>
        ''' The parameterless constructor runs first. The FromXml that is then called is Group's
        ''' override, so both the base attributes and the users list are loaded.
        ''' </summary>
        Public Sub New(ByVal currentElement As System.Xml.XmlElement)
            Me.New()
            Me.FromXml(currentElement)
        End Sub

        ''' <summary>
        ''' The base attributes are read first. The users are read from the child element named
        ''' after the list's type name, "UserArrayList", so renaming that class changes the element
        ''' stored XML must have.
        ''' </summary>
        Public Overrides Sub FromXml(currentElement As System.Xml.XmlElement)
            MyBase.FromXml(currentElement)
            Me.Users.FromXml(currentElement.SelectSingleNode(Me.Users.GetType.Name))
        End Sub
        ''' <summary>
        ''' The base call returns the group element with its attributes already set. The users list
        ''' is then written with that element as its parent, and the result is appended under it.
        ''' FromXml later finds this child by the same type name.
        ''' </summary>
        Public Overrides Function ToXml(parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
            Dim nodeElement As System.Xml.XmlElement
            nodeElement = MyBase.ToXml(parentElement)
            nodeElement.AppendChild(Me.Users.ToXml(nodeElement))
            Return nodeElement
        End Function

        ''' <summary>
        ''' Never returns Nothing. A list that is missing or was assigned Nothing is replaced with
        ''' an empty one.
        ''' </summary>
        Public Property Users() As UserArrayList
            Get
                ' This lazy creation lets FromXml call Me.Users.FromXml on a newly built group
                ' without checking for Nothing first.
                If _Users Is Nothing Then _Users = New UserArrayList
                Return _Users
            End Get
            Set(ByVal Value As UserArrayList)
                _Users = Value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Group attributes stored as XML attributes on one element.
    ''' </summary>
    Public Class GroupBase
        Inherits Objects.ObjectBase

        ''' <summary>
        ''' Each field except _synchronizeFlag matches one XML attribute that is read in FromXml and
        ''' written in ToXml.
        ''' </summary>
        Private _Id As Integer
        Private _Name As String
        Private _description As String
        Private _notes As String
        Private _email As String
        Private _synchronizeSource As Enums.SynchronizeSource
        Private _sid As String
        Private _distinguishedName As String
        ''' <summary>
        ''' Neither FromXml nor ToXml touches this field. Its value exists only in memory, and an
        ''' object rebuilt from XML has it at 0.
        ''' </summary>
        Private _synchronizeFlag As Integer
        Private _disabled As Boolean
        ''' <summary>
        ''' The explicit False is the value an element without an isLocal attribute keeps after
        ''' FromXml.
        ''' </summary>
        Private _IsLocal As Boolean = False

        Public Sub New()
            MyBase.New()
        End Sub
        ''' <summary>
        ''' The element is parsed only after the parameterless constructor has finished.
        ''' </summary>
        Public Sub New(ByVal currentElement As System.Xml.XmlElement)
            Me.New()
            Me.FromXml(currentElement)
        End Sub

        ''' <summary>
        ''' Every attribute except isLocal is read whether or not it is present. What a missing
        ''' attribute yields depends on ObjectBase's GetAttributeValue helpers. For example, id="7"
        ''' sets Id to 7.
        ''' </summary>
        Public Overrides Sub FromXml(currentElement As System.Xml.XmlElement)
            MyBase.FromXml(currentElement)
            _Id = Me.GetAttributeValueInteger(currentElement, "id")
            _Name = Me.GetAttributeValue(currentElement, "name")
            _description = Me.GetAttributeValue(currentElement, "description")
            _notes = Me.GetAttributeValue(currentElement, "notes")
            _email = me.GetAttributeValue(currentElement, "email")
            ' ToXml writes the same "syncronizesource" name, and stored group XML is read by it.
            ' This differs from "synchronizesource" in the synchronization documents.
            _synchronizeSource = Me.GetAttributeValueInteger(currentElement, "syncronizesource")
            _sid = Me.GetAttributeValue(CurrentElement, "sid")
            _distinguishedName = Me.GetAttributeValue(CurrentElement, "distinguishedname")
            _disabled = Me.GetAttributeValueBoolean(CurrentElement, "disabled")
            ' Read only when present, so elements without it keep the default False.
            If CurrentElement.Attributes("isLocal") IsNot Nothing Then _IsLocal = Me.GetAttributeValueBoolean(CurrentElement, "isLocal")
        End Sub
        ''' <summary>
        ''' The base call must come first because it returns the element that every attribute below
        ''' is set on. Group.ToXml then appends its users under this same returned element.
        ''' </summary>
        Public Overrides Function ToXml(parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
            Dim nodeElement As System.Xml.XmlElement
            nodeElement = MyBase.ToXml(parentElement)
            Me.SetAttributeValue(nodeElement, "id", _Id)
            Me.SetAttributeValue(nodeElement, "name", _Name)
            Me.SetAttributeValue(nodeElement, "description", _description)
            Me.SetAttributeValue(nodeElement, "notes", _notes)
            SetAttributeValue(nodeElement, "email", _email)
            ' The source is stored as its integer value.
            Me.SetAttributeValue(nodeElement, "syncronizesource", CInt(_synchronizeSource))
            Me.SetAttributeValue(nodeElement, "sid", _sid)
            Me.SetAttributeValue(nodeElement, "distinguishedname", _distinguishedName)
            ' CInt(True) is -1 in VB, and Math.Abs turns it into 1, so flags are stored as 0 or 1.
            Me.SetAttributeValue(nodeElement, "disabled", Math.Abs(CInt(_disabled)))
            SetAttributeValue(nodeElement, "isLocal", Math.Abs(CInt(_IsLocal)))
            Return nodeElement
        End Function

        Public Property Id() As Integer
            Get
                Return _Id
            End Get
            Set(ByVal Value As Integer)
                _Id = Value
            End Set
        End Property
        Public Property Name() As String
            Get
                Return _Name
            End Get
            Set(ByVal Value As String)
                _Name = Value
            End Set
        End Property
        Public Property Description() As String
            Get
                Return _description
            End Get
            Set(ByVal Value As String)
                _description = Value
            End Set
        End Property
        Public Property Notes() As String
            Get
                Return _notes
            End Get
            Set(ByVal Value As String)
                _notes = Value
            End Set
        End Property
        Public Property Email() As String
            Get
                Return _email
            End Get
            Set(value As String)
                _email = value
            End Set
        End Property
        Public Property SynchronizeSource() As Enums.SynchronizeSource
            Get
                Return _synchronizeSource
            End Get
            Set(ByVal Value As Enums.SynchronizeSource)
                _synchronizeSource = Value
            End Set
        End Property
        Public Property Sid() As String
            Get
                Return _sid
            End Get
            Set(ByVal Value As String)
                _sid = Value
            End Set
        End Property
        Public Property DistinguishedName() As String
            Get
                Return _distinguishedName
            End Get
            Set(ByVal Value As String)
                _distinguishedName = Value
            End Set
        End Property
        ''' <summary>
        ''' This value does not survive a ToXml/FromXml round trip, because no attribute is written
        ''' for it.
        ''' </summary>
        Public Property SynchronizeFlag() As Integer
            Get
                Return _synchronizeFlag
            End Get
            Set(ByVal Value As Integer)
                _synchronizeFlag = Value
            End Set
        End Property
        Public Property Disabled() As Boolean
            Get
                Return _disabled
            End Get
            Set(ByVal Value As Boolean)
                _disabled = Value
            End Set
        End Property
        Public Property IsLocal() As Boolean
            Get
                Return _IsLocal
            End Get
            Set(value As Boolean)
                _IsLocal = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Holds full Group objects, each with its users. The element constructor fills the list
    ''' through the inherited FromXml of BindingListBase.
    ''' </summary>
    Public Class GroupArrayList
        Inherits Objects.BindingListBase(Of Group)

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal currentElement As System.Xml.XmlElement)
            Me.New()
            Me.FromXml(currentElement)
        End Sub

    End Class

    ''' <summary>
    ''' Has the same base and constructors as GroupArrayList. In the code here nothing filters its
    ''' contents by user, so whatever the element or the caller supplies is what it holds.
    ''' </summary>
    Public Class GroupByUserId
        Inherits Objects.BindingListBase(Of Objects.Group)

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal currentElement As System.Xml.XmlElement)
            Me.New()
            Me.FromXml(currentElement)
        End Sub

    End Class

End Namespace
