' Models one designer form: its numeric id, type, name, label, description and a XAML layout
' string, read from and written to XML attributes through the ObjectBase helpers. When FromXml
' loads a non-empty xaml attribute, it scans that markup for a Journal element and copies that
' element's Id and Name into JournalItem and JournalItemName. ToXml then writes those two values
' as attributes of their own. Design parses the same XAML into a TabControl the first time it is
' read and caches the result. FormList is the bindable collection of forms and can be filled from
' an XML element.
Imports GartaNia.Fundamentals.Enums.Designer
Imports System.IO
Imports System.Xml

Namespace Objects.Designer
    Public Class Form
        Inherits ObjectBase

        Private _Id As Integer
        Private _Type As FormType
        Private _Name As String
        Private _Label As String
        Private _Description As String
        Private _JournalItemName As String
        Private _JournalItem As Integer
        Private _Xaml As String

        Private _design As GartaNia.Fundamentals.Objects.Designer.Xaml.TabControl

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal currentElement As System.Xml.XmlElement)
            Me.New()
            FromXml(currentElement)
        End Sub

        ''' <summary>
        ''' Walks every node of the XAML in document order, and each element named exactly Journal
        ''' (case-sensitive) overwrites both journal fields. With several Journal elements the last
        ''' one wins, and with none the fields keep their previous values. Malformed XAML makes Load
        ''' throw, and that exception is not caught here.
        ''' </summary>
        Private Sub GetJournalItemFromXaml()
            Dim strReader As StringReader = New StringReader(_Xaml)
            Dim xmlDoc As XmlDocument = New XmlDocument
            ' Clearing the resolver stops the parser from fetching external DTDs or entities that
            ' the XAML refers to.
            xmlDoc.XmlResolver = Nothing
            xmlDoc.Load(strReader)
            Dim xmlNodeReader As XmlNodeReader = New XmlNodeReader(xmlDoc)
            While xmlNodeReader.Read()
                Select Case xmlNodeReader.NodeType
                    Case XmlNodeType.Element
                        If xmlNodeReader.Name = "Journal" Then
                            Try
                                ' GetAttribute returns a string that is converted implicitly to
                                ' Integer. A missing attribute (Nothing) becomes 0, and text such
                                ' as "abc" throws, which the Catch also turns into 0.
                                _JournalItem = xmlNodeReader.GetAttribute("Id")
                            Catch
                                _JournalItem = 0
                            End Try
                            ' Read outside the Try, so the name is kept even when Id fails to
                            ' convert; a missing Name attribute gives Nothing.
                            _JournalItemName = xmlNodeReader.GetAttribute("Name")
                        End If
                End Select
            End While
        End Sub

        Public Overrides Sub FromXml(ByVal currentElement As System.Xml.XmlElement)
            MyBase.FromXml(currentElement)

            _Id = GetAttributeValueInteger(currentElement, "id")
            _Name = GetAttributeValue(currentElement, "name")
            _Label = GetAttributeValue(currentElement, "label")
            _Description = GetAttributeValue(currentElement, "description")
            ' The integer is cast implicitly to FormType, so any number is accepted, even one that
            ' matches no enum member.
            _Type = GetAttributeValueInteger(currentElement, "type")
            _Xaml = GetAttributeValue(currentElement, "xaml")
            ' The journal fields come from the XAML, not from the JournalItem attributes that
            ' ToXml writes. Without XAML they are left as they were.
            If Not _Xaml Is Nothing AndAlso _Xaml.Length > 0 Then
                GetJournalItemFromXaml()
            End If
        End Sub

        Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
            Dim currentElement As XmlElement = MyBase.ToXml(parentElement)
            SetAttributeValue(currentElement, "id", _Id)
            SetAttributeValue(currentElement, "name", _Name)
            SetAttributeValue(currentElement, "label", _Label)
            SetAttributeValue(currentElement, "description", _Description)
            SetAttributeValue(currentElement, "type", _Type)
            ' Written out for readers of the XML, although FromXml rebuilds these two values from
            ' xaml instead of reading them back.
            SetAttributeValue(currentElement, "JournalItem", _JournalItem)
            SetAttributeValue(currentElement, "JournalItemName", _JournalItemName)
            SetAttributeValue(currentElement, "xaml", _Xaml)
            Return currentElement
        End Function

        Public Property Id As Integer
            Get
                Return _Id
            End Get
            Set(ByVal value As Integer)
                _Id = value
            End Set
        End Property

        Public Property Type As FormType
            Get
                Return _Type
            End Get
            Set(ByVal value As FormType)
                _Type = value
            End Set
        End Property

        ''' <summary>
        ''' Reuses the enum's numeric value as an image index, so a FormType whose value is 2
        ''' selects image 2; the image order must follow the enum numbering.
        ''' </summary>
        Public ReadOnly Property TypeImageIndex As Integer
            Get
                Return _Type
            End Get
        End Property

        Public Property Name As String
            Get
                Return _Name
            End Get
            Set(ByVal value As String)
                _Name = value
            End Set
        End Property

        Public Property Label As String
            Get
                Return _Label
            End Get
            Set(ByVal value As String)
                _Label = value
            End Set
        End Property

        Public Property Description As String
            Get
                Return _Description
            End Get
            Set(ByVal value As String)
                _Description = value
            End Set
        End Property

        Public Property JournalItemName As String
            Get
                Return _JournalItemName
            End Get
            Set(ByVal value As String)
                _JournalItemName = value
            End Set
        End Property

        Public Property JournalItem As Integer
            Get
                Return _JournalItem
            End Get
            Set(ByVal value As Integer)
                _JournalItem = value
            End Set
        End Property

        Public Property Xaml As String
            Get
                Return _Xaml
            End Get
            Set(ByVal value As String)
                _Xaml = value
            End Set
        End Property

        Public ReadOnly Property Design As GartaNia.Fundamentals.Objects.Designer.Xaml.TabControl
            Get
                ' Built only on the first read while Xaml is non-empty, and cached after that.
                ' Setting Xaml later does not rebuild it, and it stays Nothing while Xaml is
                ' empty.
                If _design Is Nothing AndAlso Not _Xaml Is Nothing AndAlso _Xaml.Length <> 0 Then
                    Dim doc As New XmlDocument()
                    doc.XmlResolver = Nothing
                    doc.LoadXml(_Xaml)
                    _design = New GartaNia.Fundamentals.Objects.Designer.Xaml.TabControl(doc)
                End If
                Return _design
            End Get
        End Property

    End Class

    Public Class FormList
        Inherits BindingListBase(Of Form)

        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' The parameterless constructor runs first, then the inherited FromXml fills the list from
        ''' the element.
        ''' </summary>
        Public Sub New(ByVal currentElement As System.Xml.XmlElement)
            Me.New()
            FromXml(currentElement)
        End Sub
    End Class
End Namespace
