' Models journal items as tree elements carrying an id, alias, name, description, selection flag
' and path. It also defines integer links that tie a journal item id to a record id and table id,
' plus bindable lists of both types. Each object writes itself to XML by letting its base class
' create the element and then adding its own attributes. It reads itself back under the same
' attribute names, so each ToXml/FromXml pair must stay in step. The list classes start empty and
' are then filled from an element through the inherited FromXml.
Namespace Objects

    Public Class JournalItem
        Inherits TreeElement

        Private _Id As Integer
        Private _Alias As String
        Private _Name As String
        Private _Description As String
        Private _SelectionAllowed As Boolean
        Private _Path As String

        Public Sub New()
            MyBase.New()
            ' Only this constructor sets ParentType; an item built from XML gets whatever the base
            ' class and FromXml set.
            ParentType = Enums.NodeType.JournalItem
        End Sub

        Public Sub New(ByVal currentElement As System.Xml.XmlElement)
            ' The element goes straight to the base constructor; this class adds no work of its
            ' own here.
            MyBase.New(currentElement)
        End Sub

        Public Overrides Function ToXml(parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
            Dim nodeElement As System.Xml.XmlElement
            ' The base call creates the element and writes the inherited attributes; the item's
            ' own attributes are then added to that same element.
            nodeElement = MyBase.ToXml(parentElement)
            SetAttributeValue(nodeElement, "id", _Id)
            SetAttributeValue(nodeElement, "alias", _Alias)
            SetAttributeValue(nodeElement, "name", _Name)
            SetAttributeValue(nodeElement, "description", _Description)
            SetAttributeValue(nodeElement, "selectionAllowed", _SelectionAllowed)
            SetAttributeValue(nodeElement, "path", _Path)
            Return nodeElement
        End Function
        Public Overrides Sub FromXml(currentElement As System.Xml.XmlElement)
            ' Base attributes are read first, then the six item attributes, under the names ToXml
            ' writes; renaming an attribute on one side only loses that value on reload.
            MyBase.FromXml(currentElement)
            _Id = GetAttributeValueInteger(currentElement, "id")
            _Alias = GetAttributeValueString(currentElement, "alias")
            _Name = GetAttributeValueString(currentElement, "name")
            _Description = GetAttributeValueString(currentElement, "description")
            _SelectionAllowed = GetAttributeValueBoolean(currentElement, "selectionAllowed")
            _Path = GetAttributeValueString(currentElement, "path")
        End Sub

        ''' <summary>
        ''' Shadows hides any base member named Id, so code holding a TreeElement reference does not
        ''' reach this value; the same holds for every Shadows property below.
        ''' </summary>
        Public Shadows Property Id() As Integer
            Get
                Return _Id
            End Get
            Set(ByVal Value As Integer)
                _Id = Value
            End Set
        End Property
        Public Shadows Property [Alias]() As String
            Get
                Return _Alias
            End Get
            Set(ByVal Value As String)
                _Alias = Value
            End Set
        End Property
        Public Shadows Property Name() As String
            Get
                Return _Name
            End Get
            Set(ByVal Value As String)
                _Name = Value
            End Set
        End Property
        Public Shadows Property Description() As String
            Get
                Return _Description
            End Get
            Set(ByVal Value As String)
                _Description = Value
            End Set
        End Property
        Public Shadows Property SelectionAllowed() As Boolean
            Get
                Return _SelectionAllowed
            End Get
            Set(ByVal Value As Boolean)
                _SelectionAllowed = Value
            End Set
        End Property
        Public Shadows Property Path() As String
            Get
                Return _Path
            End Get
            Set(ByVal Value As String)
                _Path = Value
            End Set
        End Property
    End Class

    Public Class JournalItemList
        Inherits Objects.BindingListBase(Of JournalItem)

        Public Sub New()
            MyBase.New()
        End Sub
        Public Sub New(ByVal currentElement As System.Xml.XmlElement)
            ' Me.New runs first so the list is initialised before the inherited FromXml adds items
            ' to it.
            Me.New()
            Me.FromXml(currentElement)
        End Sub

    End Class

    Public Class JournalItemSelection
        Inherits Objects.ObjectBase

        ''' <summary>
        ''' Auto-properties; the compiler's backing field for TableId is _TableId, which ToXml and
        ''' FromXml use directly.
        ''' </summary>
        Property RecordId As Integer
        Property TableId As Enums.TableId
        Property JournalItemId As Integer

        Public Sub New()
            MyBase.New()
        End Sub
        Public Sub New(ByVal currentElement As System.Xml.XmlElement)
            ' With no explicit constructor call, VB runs the parameterless base constructor before
            ' this line.
            FromXml(currentElement)
        End Sub

        Public Overrides Function ToXml(parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
            Dim nodeElement As System.Xml.XmlElement
            nodeElement = MyBase.ToXml(parentElement)
            SetAttributeValue(nodeElement, "recordId", RecordId)
            ' The enum is stored as its integer value; FromXml converts that integer back into the
            ' enum.
            SetAttributeValue(nodeElement, "tableId", CInt(_TableId))
            SetAttributeValue(nodeElement, "journalItemId", JournalItemId)
            Return nodeElement
        End Function
        Public Overrides Sub FromXml(currentElement As System.Xml.XmlElement)
            MyBase.FromXml(currentElement)
            RecordId = GetAttributeValueInteger(currentElement, "recordId")
            ' The integer is assigned to the enum field without a range check, so a number
            ' matching no named TableId member is kept as is.
            _TableId = GetAttributeValueInteger(currentElement, "tableId")
            JournalItemId = GetAttributeValueInteger(currentElement, "journalItemId")
        End Sub

    End Class
    Public Class JournalItemSelectionList
        Inherits Objects.BindingListBase(Of JournalItemSelection)

        Public Sub New()
            MyBase.New()
        End Sub
        Public Sub New(ByVal currentElement As System.Xml.XmlElement)
            Me.New()
            Me.FromXml(currentElement)
        End Sub
    End Class

End Namespace
