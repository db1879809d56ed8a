' Reads and writes a form layout held as XAML-like XML, turning each element into a tree of
' control objects and back again. TabControl is the entry point: it finds the first TabControl
' element in a document or string, and XamlControl.FromXml then walks the tree recursively. Each
' child element of a container goes through GetXamlControl, and each child of a TabControl becomes
' a TabItem. XamlControl.FromXml and ToXml handle both the attributes every control shares and,
' through type tests on Me, the extra attributes of particular subclasses, so most subclasses only
' supply TagName, FieldType and FieldTypeLabel. ToXml mirrors FromXml, writing each child under
' the element returned for its parent.
Imports System.Xml

Namespace Objects.Designer.Xaml

    ''' <summary>
    ''' Base of every layout control here. A subclass that needs new persisted attributes must
    ''' either be added to the type-test blocks in FromXml and ToXml or override them the way
    ''' TabItem and BuiltInControl do. Without that, its values are lost on a save and reload.
    ''' </summary>
    Public MustInherit Class XamlControl
        Inherits ObjectBase

        Public Sub New()
        End Sub
        ''' <summary>
        ''' Loads the element as soon as base construction is done. FromXml is overridable, so a
        ''' subclass override runs here as well.
        ''' </summary>
        Public Sub New(currentElement As XmlElement)
            MyBase.New()

            Me.FromXml(currentElement)
        End Sub

        ''' <summary>
        ''' Every concrete subclass supplies these three members. TabControl also uses TagName to
        ''' find its own element in a document.
        ''' </summary>
        Public MustOverride ReadOnly Property FieldType As Enums.Designer.BaseFieldType

        Public MustOverride ReadOnly Property FieldTypeLabel As String

        Public MustOverride ReadOnly Property TagName As String

        ''' <summary>
        ''' Reads the shared attributes first, then the subclass-specific ones, then the child
        ''' elements. Mandatory and readOnly become False when absent. visibleRowCount and
        ''' displayRowCount become 3 and 1 when absent.
        ''' </summary>
        Public Overrides Sub FromXml(currentElement As XmlElement)
            MyBase.FromXml(currentElement)

            _BaseFieldAlias = GetAttributeValue(currentElement, "BaseFieldAlias")
            _Column = GetAttributeValueInteger(currentElement, "Grid.Column")
            _ColumnSpan = GetAttributeValueInteger(currentElement, "Grid.ColumnSpan")
            _Row = GetAttributeValueInteger(currentElement, "Grid.Row")
            _RowSpan = GetAttributeValueInteger(currentElement, "Grid.RowSpan")
            _ToolTip = GetAttributeValue(currentElement, "ToolTip")
            _Label = GetAttributeValue(currentElement, "Label")

            ' Checks that the attribute is present, so the default is used only when it is
            ' missing. Example: an element with no visibleRowCount gets 3, while
            ' visibleRowCount="5" gets 5.
            If currentElement.Attributes("visibleRowCount") IsNot Nothing Then
                _VisibleRowCount = GetAttributeValueInteger(currentElement, "visibleRowCount")
            Else
                _VisibleRowCount = 3
            End If

            If currentElement.Attributes("displayRowCount") IsNot Nothing Then
                _DisplayRowCount = GetAttributeValueInteger(currentElement, "displayRowCount")
            Else
                _DisplayRowCount = 1
            End If

            ' The integer is converted to the enum without checking it against the members, so an
            ' unknown number is kept as it stands and written back unchanged by ToXml.
            _BuiltInField = CType(GetAttributeValueInteger(currentElement, "BuiltInField"), Enums.Designer.BuiltInField)

            If currentElement.HasAttribute("Mandatory") Then
                _IsMandatory = GetAttributeValueBoolean(currentElement, "Mandatory")
            Else
                _IsMandatory = False
            End If

            If currentElement.HasAttribute("readOnly") Then
                _ReadOnly = GetAttributeValueBoolean(currentElement, "readOnly")
            Else
                _ReadOnly = False
            End If

            ' lineNumber is assigned only when present. Otherwise the field stays 0 and the
            ' LineNumber getter reports 3.
            If TypeOf Me Is MultiLineText Then
                If currentElement.Attributes("lineNumber") IsNot Nothing Then
                    CType(Me, MultiLineText).LineNumber = GetAttributeValueInteger(currentElement, "lineNumber")
                End If
                If currentElement.HasAttribute("expression") Then
                    CType(Me, MultiLineText).Expression = GetAttributeValueString(currentElement, "expression")
                End If
                If currentElement.HasAttribute("expressionSample") Then
                    CType(Me, MultiLineText).ExpressionSample = GetAttributeValueString(currentElement, "expressionSample")
                End If
            End If

            ' TextBox and MultiLineText use the same expression attribute names. They are separate
            ' classes, so only one of these blocks applies to a given control.
            If TypeOf Me Is TextBox AndAlso currentElement.HasAttribute("expression") Then
                CType(Me, TextBox).Expression = GetAttributeValueString(currentElement, "expression")
            End If
            If TypeOf Me Is TextBox AndAlso currentElement.HasAttribute("expressionSample") Then
                CType(Me, TextBox).ExpressionSample = GetAttributeValueString(currentElement, "expressionSample")
            End If

            ' When a bound is missing it becomes the full Int32 range. Example: only maxValue="10"
            ' gives MinValue = Int32.MinValue and MaxValue = 10. These reads are not wrapped in
            ' Try, unlike the Double ones below.
            If TypeOf Me Is [Integer] AndAlso currentElement.HasAttribute("minValue") Then
                CType(Me, [Integer]).MinValue = GetAttributeValueInteger(currentElement, "minValue")
            ElseIf TypeOf Me Is [Integer] Then
                CType(Me, [Integer]).MinValue = Int32.MinValue
            End If
            If TypeOf Me Is [Integer] AndAlso currentElement.HasAttribute("maxValue") Then
                CType(Me, [Integer]).MaxValue = GetAttributeValueInteger(currentElement, "maxValue")
            ElseIf TypeOf Me Is [Integer] Then
                CType(Me, [Integer]).MaxValue = Int32.MaxValue
            End If
            If TypeOf Me Is [Integer] AndAlso currentElement.HasAttribute("pattern") Then
                CType(Me, [Integer]).Pattern = GetAttributeValueString(currentElement, "pattern")
            End If

            ' If reading either bound throws, the exception is caught and the bound falls back to
            ' the widest Double value, exactly as if the attribute were absent.
            If TypeOf Me Is [Double] AndAlso currentElement.HasAttribute("minValue") Then
                Try
                    CType(Me, [Double]).MinValue = GetAttributeValueDouble(currentElement, "minValue")
                Catch ex As Exception
                    CType(Me, [Double]).MinValue = Double.MinValue
                End Try
            ElseIf TypeOf Me Is [Double] Then
                CType(Me, [Double]).MinValue = Double.MinValue
            End If
            If TypeOf Me Is [Double] AndAlso currentElement.HasAttribute("maxValue") Then
                Try
                    CType(Me, [Double]).MaxValue = GetAttributeValueDouble(currentElement, "maxValue")
                Catch ex As Exception
                    CType(Me, [Double]).MaxValue = Double.MaxValue
                End Try
            ElseIf TypeOf Me Is [Double] Then
                CType(Me, [Double]).MaxValue = Double.MaxValue
            End If
            If TypeOf Me Is [Double] AndAlso currentElement.HasAttribute("pattern") Then
                CType(Me, [Double]).Pattern = GetAttributeValueString(currentElement, "pattern")
            End If

            ' The integer stored in Filter is converted to FilterType without a range check. ToXml
            ' writes it back with CInt.
            If TypeOf Me Is PartPicker AndAlso currentElement.HasAttribute("Filter") Then
                CType(Me, PartPicker).Filter = CType(GetAttributeValueInteger(currentElement, "Filter"), FilterType)
            End If

            If TypeOf Me Is PartPicker AndAlso currentElement.HasAttribute("relatedTo") Then
                CType(Me, PartPicker).RelatedTo = GetAttributeValueString(currentElement, "relatedTo")
            End If

            ' The attribute is read as a string and parsed by the settings helper. ToXml writes
            ' the same setting back as its integer value.
            If TypeOf Me Is Designer.Xaml.UserPicker AndAlso currentElement.HasAttribute(Model.Designer.XamlControl.PROPERTYNAME_COPY_DOCUMENT_PARTS_TO_PARENT_Attribute) Then
                Dim setting = Model.Setting.Values.ExtractSettingForCopyDocumentPartsToParentFromString(GetAttributeValueString(currentElement, Model.Designer.XamlControl.PROPERTYNAME_COPY_DOCUMENT_PARTS_TO_PARENT_Attribute))
                CType(Me, Designer.Xaml.UserPicker).CopyDocumentPartsToParent = setting
            End If

            If currentElement.HasChildNodes Then
                If TypeOf Me Is XamlContainerControl Then
                    ' Handle Controls
                    For Each currentNode In currentElement.ChildNodes
                        ' Only element nodes are loaded. A comment or text node among the
                        ' children is skipped.
                        If Not TypeOf currentNode Is XmlElement Then Continue For
                        Dim currentNodeElement As XmlElement = currentNode
                        Dim newXamlControl As XamlControl
                        ' Chooses the subclass by element name. An unrecognised name throws, which
                        ' ends the whole load.
                        newXamlControl = GetXamlControl(currentNodeElement)
                        ' The child is put into Controls before its own attributes are read.
                        CType(Me, XamlContainerControl).Controls.Add(newXamlControl)
                        ' Recurses: a child that is itself a container loads its own children
                        ' here, so the recursion goes as deep as the XML nesting.
                        newXamlControl.FromXml(currentNodeElement)
                    Next
                End If
                ' TabControl derives from XamlControl, not XamlContainerControl, so at most one of
                ' these two loops runs. Every child element of a TabControl becomes a TabItem,
                ' whatever its name; comments and text are skipped.
                If TypeOf Me Is TabControl Then
                    ' Handle Items
                    For Each currentNode In currentElement.ChildNodes
                        If Not TypeOf currentNode Is XmlElement Then Continue For
                        Dim currentNodeElement As XmlElement = currentNode
                        Dim newTabItem As TabItem = New TabItem
                        CType(Me, TabControl).Items.Add(newTabItem)
                        ' TabItem.FromXml calls this same method first, which loads the tab's
                        ' child controls, and then reads ContentType and Header.
                        newTabItem.FromXml(currentNodeElement)
                    Next
                End If
            End If
            ' Runs after the items are loaded. The HideNotes setter only stores the flag, so the
            ' order relative to the items doesn't change the stored value.
            If TypeOf Me Is Designer.Xaml.TabControl AndAlso currentElement.HasAttribute("hideNotes") Then
                CType(Me, Designer.Xaml.TabControl).HideNotes = GetAttributeValueBoolean(currentElement, "hideNotes")
            End If

        End Sub

        ''' <summary>
        ''' Adds the shared attributes, then the subclass-specific ones, to the element returned by
        ''' the base. Children are written by passing ownXml as their parent, so they nest under
        ''' this element.
        ''' </summary>
        Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement
            Dim ownXml As XmlElement = MyBase.ToXml(parentElement)
            SetAttributeValue(ownXml, "BaseFieldAlias", _BaseFieldAlias)
            SetAttributeValue(ownXml, "Grid.Column", _Column)
            SetAttributeValue(ownXml, "Grid.ColumnSpan", _ColumnSpan)
            SetAttributeValue(ownXml, "Grid.Row", _Row)
            SetAttributeValue(ownXml, "Grid.RowSpan", _RowSpan)
            SetAttributeValue(ownXml, "ToolTip", _ToolTip)
            SetAttributeValue(ownXml, "Label", _Label)
            ' Enums are written as integers, matching the integer conversion used when reading
            ' them.
            SetAttributeValue(ownXml, "BuiltInField", CInt(_BuiltInField))
            SetAttributeValue(ownXml, "Mandatory", _IsMandatory)
            SetAttributeValue(ownXml, "readOnly", _ReadOnly)
            ' visibleRowCount is written only for ContactSelector and ItemSelector built-in
            ' fields, and displayRowCount only for ExternalLookup. Any other control reloads with
            ' the defaults 3 and 1. The fields are written, not the getters, so a 0 read from XML
            ' is written as 0 unless a getter has already replaced it.
            If Me.BuiltInField = Enums.Designer.BuiltInField.ContactSelector Or Me.BuiltInField = Enums.Designer.BuiltInField.ItemSelector Then
                SetAttributeValue(ownXml, "visibleRowCount", _VisibleRowCount)
            End If
            If Me.BuiltInField = Enums.Designer.BuiltInField.ExternalLookup Then
                SetAttributeValue(ownXml, "displayRowCount", _DisplayRowCount)
            End If

            If TypeOf Me Is MultiLineText Then
                ' The LineNumber getter turns an unset 0 into 3, and the Expression getters hand
                ' over an empty string in place of Nothing.
                SetAttributeValue(ownXml, "lineNumber", CType(Me, MultiLineText).LineNumber)
                SetAttributeValue(ownXml, "expression", CType(Me, MultiLineText).Expression)
                SetAttributeValue(ownXml, "expressionSample", CType(Me, MultiLineText).ExpressionSample)
            End If

            If TypeOf Me Is TextBox Then
                SetAttributeValue(ownXml, "expression", CType(Me, TextBox).Expression)
                SetAttributeValue(ownXml, "expressionSample", CType(Me, TextBox).ExpressionSample)
            End If
            If TypeOf Me Is DateTimePicker Then
                SetAttributeValue(ownXml, "allowedEmptyDate", CType(Me, DateTimePicker).AllowedEmptyDate)
            End If

            ' The full-range defaults chosen in FromXml are written out as explicit values, so a
            ' reload keeps the same bounds.
            If TypeOf Me Is [Integer] Then
                SetAttributeValue(ownXml, "minValue", CType(Me, [Integer]).MinValue)
                SetAttributeValue(ownXml, "maxValue", CType(Me, [Integer]).MaxValue)
                SetAttributeValue(ownXml, "pattern", CType(Me, [Integer]).Pattern)
            End If
            If TypeOf Me Is [Double] Then
                SetAttributeValue(ownXml, "minValue", CType(Me, [Double]).MinValue)
                SetAttributeValue(ownXml, "maxValue", CType(Me, [Double]).MaxValue)
                SetAttributeValue(ownXml, "pattern", CType(Me, [Double]).Pattern)
            End If
            If TypeOf Me Is PartPicker Then
                SetAttributeValue(ownXml, "Filter", CInt(CType(Me, PartPicker).Filter))
                SetAttributeValue(ownXml, "relatedTo", CType(Me, PartPicker).RelatedTo)
            End If
            If TypeOf Me Is Designer.Xaml.UserPicker Then
                SetAttributeValue(ownXml, Model.Designer.XamlControl.PROPERTYNAME_COPY_DOCUMENT_PARTS_TO_PARENT_Attribute, CInt(CType(Me, Designer.Xaml.UserPicker).CopyDocumentPartsToParent))
            End If

            ' The two branches exclude each other: TabControl is not an XamlContainerControl.
            If TypeOf Me Is XamlContainerControl Then
                ' Handle Controls
                Dim currentXamlContainerControl As XamlContainerControl
                currentXamlContainerControl = CType(Me, XamlContainerControl)
                For Each currentXamlControl In currentXamlContainerControl.Controls
                    currentXamlControl.ToXml(ownXml)
                Next
            ElseIf TypeOf Me Is TabControl Then
                ' Handle Items
                Dim currentTabControl As TabControl
                currentTabControl = CType(Me, TabControl)
                For Each currentTabItem In currentTabControl.Items
                    currentTabItem.ToXml(ownXml)
                Next
                ' The value written here comes from the HideNotes getter. The TabControl ToXml
                ' override then writes the stored field in its place.
                SetAttributeValue(ownXml, "hideNotes", CType(Me, TabControl).HideNotes)
            End If

            Return ownXml
        End Function

        Private _Column As Integer
        Private _ColumnSpan As Integer
        Private _Row As Integer
        Private _RowSpan As Integer
        ''' <summary>
        ''' Starts as an empty string, but FromXml assigns whatever GetAttributeValue returns.
        ''' </summary>
        Private _ToolTip As String = String.Empty
        Private _Label As String

        Private _BaseFieldAlias As String
        Private _BuiltInField As Enums.Designer.BuiltInField
        Private _IsMandatory As Boolean
        Private _ReadOnly As Boolean

        ''' <summary>
        ''' 0 means unset for both counts. Their getters replace 0 with 3 and 1.
        ''' </summary>
        Private _VisibleRowCount As Integer
        Private _DisplayRowCount As Integer
        Public Property IsMandatory As Boolean
            Get
                Return _IsMandatory
            End Get
            Set(value As Boolean)
                _IsMandatory = value
            End Set
        End Property
        Public Property [ReadOnly] As Boolean
            Get
                Return _ReadOnly
            End Get
            Set(value As Boolean)
                _ReadOnly = value
            End Set
        End Property

        Public Property Column As Integer
            Get
                Return _Column
            End Get
            Set(value As Integer)
                _Column = value
            End Set
        End Property

        Public Property ColumnSpan As Integer
            Get
                Return _ColumnSpan
            End Get
            Set(value As Integer)
                _ColumnSpan = value
            End Set
        End Property

        Public Property Row As Integer
            Get
                Return _Row
            End Get
            Set(value As Integer)
                _Row = value
            End Set
        End Property

        Public Property RowSpan As Integer
            Get
                Return _RowSpan
            End Get
            Set(value As Integer)
                _RowSpan = value
            End Set
        End Property

        Public Property ToolTip As String
            Get
                Return _ToolTip
            End Get
            Set(value As String)
                _ToolTip = value
            End Set
        End Property

        Public Property Label As String
            Get
                Return _Label
            End Get
            Set(value As String)
                _Label = value
            End Set
        End Property

        Public Property BaseFieldAlias As String
            Get
                Return _BaseFieldAlias
            End Get
            Set(value As String)
                _BaseFieldAlias = value
            End Set
        End Property

        Public Property BuiltInField As Enums.Designer.BuiltInField
            Get
                Return _BuiltInField
            End Get
            Set(value As Enums.Designer.BuiltInField)
                _BuiltInField = value
            End Set
        End Property

        Public Property VisibleRowCount As Integer
            Get
                ' Reading the property writes 3 into the field when it holds 0, so the getter has
                ' a side effect. Example: after VisibleRowCount = 0, the getter returns 3, and a
                ' later ToXml for a ContactSelector also writes 3.
                If _VisibleRowCount = 0 Then _VisibleRowCount = 3
                Return _VisibleRowCount
            End Get
            Set(value As Integer)
                _VisibleRowCount = value
            End Set
        End Property

        Public Property DisplayRowCount As Integer
            Get
                ' Same lazy default as VisibleRowCount, using 1. Example: an ExternalLookup with
                ' the field at 0 reads back 1 and stores 1.
                If _DisplayRowCount = 0 Then _DisplayRowCount = 1
                Return _DisplayRowCount
            End Get
            Set(value As Integer)
                _DisplayRowCount = value
            End Set
        End Property

        ''' <summary>
        ''' Matches the element name against class names from GetType(...).Name, not against
        ''' TagName. Example: TextBox has TagName "Text" but is matched only by an element named
        ''' "TextBox", and RadioButtonList is matched by "RadioButtonList", not "RadioButton". Any
        ''' other name throws an exception that includes the element name.
        ''' </summary>
        Private Shared Function GetXamlControl(xml As XmlNode) As XamlControl
            Select Case xml.Name
                Case GetType(TabItem).Name
                    Return New TabItem
                Case GetType(Grid).Name
                    Return New Grid
                Case GetType(Label).Name
                    Return New Label
                Case GetType(TextBox).Name
                    Return New TextBox
                Case GetType([Integer]).Name
                    Return New [Integer]
                Case GetType([Double]).Name
                    Return New [Double]
                Case GetType(MultiLineText).Name
                    Return New MultiLineText
                Case GetType(RadioButtonList).Name
                    Return New RadioButtonList
                Case GetType(CheckBox).Name
                    Return New CheckBox
                Case GetType(ComboBox).Name
                    Return New ComboBox
                Case GetType(DateTimePicker).Name
                    Return New DateTimePicker
                Case GetType(GroupPicker).Name
                    Return New GroupPicker
                Case GetType(Designer.Xaml.UserPicker).Name
                    Return New Designer.Xaml.UserPicker
                Case GetType(PartPicker).Name
                    Return New PartPicker
                Case GetType(Link).Name
                    Return New Link
                Case GetType(ContactSelector).Name
                    Return New ContactSelector
                Case GetType(ItemSelector).Name
                    Return New ItemSelector
                Case GetType(ExternalLookup).Name
                    Return New ExternalLookup
                Case GetType(SimpleGrid).Name
                    Return New SimpleGrid
                Case GetType(BuiltInControl).Name
                    Return New BuiltInControl
                Case Else
                    Throw New Exception($"Control type {xml.Name} not implemented in GetXamlControl method")
            End Select
        End Function

        ''' <summary>
        ''' Depends only on BuiltInField, not on the control's class. The thirteen listed values
        ''' return True, and every other value, including numbers outside the enum, returns False.
        ''' </summary>
        Public ReadOnly Property FieldTypeSupportsSpanning As Boolean
            Get
                Select Case BuiltInField
                    Case Enums.Designer.BuiltInField.Description,
                         Enums.Designer.BuiltInField.CheckBoxList,
                         Enums.Designer.BuiltInField.Keywords,
                         Enums.Designer.BuiltInField.RadioButtonList,
                         Enums.Designer.BuiltInField.Combobox,
                         Enums.Designer.BuiltInField.Remarks,
                         Enums.Designer.BuiltInField.Address,
                         Enums.Designer.BuiltInField.ExternalLookup,
                         Enums.Designer.BuiltInField.SimpleGrid,
                         Enums.Designer.BuiltInField.ContactSelector,
                         Enums.Designer.BuiltInField.ItemSelector,
                         Enums.Designer.BuiltInField.SignatureBox,
                         Enums.Designer.BuiltInField.Link

                        Return True
                    Case Else
                        Return False
                End Select
            End Get
        End Property

        ''' <summary>
        ''' Overloads hides the base Clone behind a narrower return type by casting the base result.
        ''' A call made through an ObjectBase reference reaches the base Clone instead.
        ''' </summary>
        Public Overloads Function Clone() As XamlControl
            Return CType(MyBase.Clone, XamlControl)
        End Function

        ''' <summary>
        ''' Stored by number in the Filter attribute, so these numeric values must stay fixed for
        ''' existing layouts to load as before.
        ''' </summary>
        Public Enum FilterType
            All = 0
            OnlyCompanies = 1
            OnlyPersons = 2
            RelatedCompanies = 3
        End Enum

    End Class

    ''' <summary>
    ''' Holds child controls. XamlControl.FromXml fills Controls and XamlControl.ToXml writes them,
    ''' in list order.
    ''' </summary>
    Public MustInherit Class XamlContainerControl
        Inherits XamlControl

        Protected Sub New()
        End Sub

        Private _Controls As List(Of XamlControl)
        Public ReadOnly Property Controls As List(Of XamlControl)
            Get
                ' Created on first access and then reused, so callers never get Nothing and can
                ' add to the returned list directly, as FromXml does.
                If _Controls Is Nothing Then _Controls = New List(Of XamlControl)
                Return _Controls
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Root of a layout. Its items are TabItems, not general controls, and it adds the hideNotes
    ''' flag.
    ''' </summary>
    Public Class TabControl
        Inherits XamlControl

        Public Sub New(xmlDocument As XmlDocument)
            MyBase.New()

            ' GetElementsByTagName searches the whole document in document order, so the first
            ' TabControl is used even if it is nested. If none is found, the object stays empty:
            ' Items is empty, and HideNotes reports True because there is no note tab.
            Dim tabControlNodes As XmlNodeList = xmlDocument.GetElementsByTagName(Me.TagName)
            If tabControlNodes IsNot Nothing AndAlso tabControlNodes.Count > 0 Then
                Dim xmlTabControl As XmlElement = tabControlNodes.Item(0)

                ' The XAML Layout usually contains only a single TabControl row. We are extracting this. Any other "root" stuff
                ' is being ignored. We call the FromXml of the TabControl and recursively all Children (have a look at the Children parsing
                ' code in the FromXml() method of XamlControl).
                Me.FromXml(xmlTabControl)
            End If
        End Sub

        Public Sub New(xaml As String)
            MyBase.New()

            Dim xmlDocument As XmlDocument = New XmlDocument
            ' LoadXml throws on malformed XML before any search takes place.
            xmlDocument.LoadXml(xaml)

            Dim tabControlNodes As XmlNodeList = xmlDocument.GetElementsByTagName(Me.TagName)
            If tabControlNodes IsNot Nothing AndAlso tabControlNodes.Count > 0 Then
                Dim xmlTabControl As XmlElement = tabControlNodes.Item(0)

                ' The XAML Layout usually contains only a single TabControl row. We are extracting this. Any other "root" stuff
                ' is being ignored. We call the FromXml of the TabControl and recursively all Children (have a look at the Children parsing
                ' code in the FromXml() method of XamlControl).
                Me.FromXml(xmlTabControl)
            End If
        End Sub

        ''' <summary>
        ''' For building a layout in code. Nothing is loaded.
        ''' </summary>
        Public Sub New()
        End Sub

        Private _Items As List(Of TabItem)

        Public ReadOnly Property Items As List(Of TabItem)
            Get
                ' Created lazily like XamlContainerControl.Controls, so the list is never Nothing.
                If _Items Is Nothing Then _Items = New List(Of TabItem)
                Return _Items
            End Get
        End Property
        Public Overrides ReadOnly Property TagName As String
            Get
                Return "TabControl"
            End Get
        End Property
        Public Overrides ReadOnly Property FieldType As Enums.Designer.BaseFieldType
            Get
                Return Enums.Designer.BaseFieldType.TabControl
            End Get
        End Property
        Public Overrides ReadOnly Property FieldTypeLabel As String
            Get
                ' A fixed text rather than a looked-up label, the same as TabItem and Grid.
                Return "no matter"
            End Get
        End Property

        Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement
            Dim ownXml As XmlElement = MyBase.ToXml(parentElement)
            ' Replaces the derived value that the base wrote with the stored flag. Example: with
            ' _HideNotes False and no note tab, the base writes True and this line writes False. A
            ' reload then keeps the flag False, and the getter derives True again.
            SetAttributeValue(ownXml, "hideNotes", _HideNotes)
            Return ownXml
        End Function

        Private _HideNotes As Boolean
        Public Property HideNotes As Boolean
            Get
                ' True when the flag is set or when no tab holds note content. Setting False
                ' therefore only shows through while a note tab exists.
                Return _HideNotes OrElse Not HasNoteTab()
            End Get
            Set(value As Boolean)
                _HideNotes = value
            End Set
        End Property

        ''' <summary>
        ''' Checks if there is a note tab control present,
        ''' meaning the value can only be TRUE, if "NOTE" or "SYSTEM TABLE" tab controls are present in xaml layout
        ''' </summary>
        Public Function HasNoteTab() As Boolean
            ' Returns on the first tab whose ContentType is one of the six note or system values,
            ' and returns False when Items is empty.
            For Each tabItem In Items
                If tabItem.ContentType = Enums.Designer.ContentType.Note OrElse
                   tabItem.ContentType = Enums.Designer.ContentType.NoteChild OrElse
                   tabItem.ContentType = Enums.Designer.ContentType.NoteGroup OrElse
                   tabItem.ContentType = Enums.Designer.ContentType.SystemProperty OrElse
                   tabItem.ContentType = Enums.Designer.ContentType.ExternalNote OrElse
                   tabItem.ContentType = Enums.Designer.ContentType.ExternalNoteGroup Then
                    Return True
                End If
            Next

            Return False
        End Function

    End Class

    ''' <summary>
    ''' A container tab. Besides its child controls it carries ContentType, which HasNoteTab tests,
    ''' and Header.
    ''' </summary>
    Public Class TabItem
        Inherits XamlContainerControl

        Public Sub New()
            MyBase.New
        End Sub
        Private _Header As String
        Public Property Header As String
            Get
                Return _Header
            End Get
            Set(value As String)
                _Header = value
            End Set
        End Property
        Private _ContentType As Enums.Designer.ContentType
        Public Property ContentType As Enums.Designer.ContentType
            Get
                Return _ContentType
            End Get
            Set(value As Enums.Designer.ContentType)
                _ContentType = value
            End Set
        End Property
        Public Overrides ReadOnly Property TagName As String
            Get
                Return "TabItem"
            End Get
        End Property

        Public Overrides Sub FromXml(currentElement As XmlElement)
            MyBase.FromXml(currentElement)
            ' The base call has already loaded the shared attributes and the child controls. The
            ' content type is converted from an integer without a range check.
            _ContentType = CType(GetAttributeValueInteger(currentElement, "ContentType"), Enums.Designer.ContentType)
            _Header = GetAttributeValue(currentElement, "Header")
        End Sub

        Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement
            Dim ownXml As XmlElement = MyBase.ToXml(parentElement)
            ' Written after the base has added the shared attributes and children. Attribute order
            ' on the element does not affect the children.
            SetAttributeValue(ownXml, "ContentType", CInt(_ContentType))
            SetAttributeValue(ownXml, "Header", _Header)
            Return ownXml
        End Function

        Public Overrides ReadOnly Property FieldType As Enums.Designer.BaseFieldType
            Get
                ' Reports the same BaseFieldType as TabControl and Grid, so FieldType alone does
                ' not tell these three apart.
                Return Enums.Designer.BaseFieldType.TabControl
            End Get
        End Property
        Public Overrides ReadOnly Property FieldTypeLabel As String
            Get
                Return "no matter"
            End Get
        End Property

    End Class

    ''' <summary>
    ''' A container with no attributes of its own. Its children load and save through
    ''' XamlContainerControl.Controls.
    ''' </summary>
    Public Class Grid
        Inherits XamlContainerControl

        Public Sub New()
        End Sub
        Public Overrides ReadOnly Property TagName As String
            Get
                Return "Grid"
            End Get
        End Property
        Public Overrides ReadOnly Property FieldType As Enums.Designer.BaseFieldType
            Get
                Return Enums.Designer.BaseFieldType.TabControl
            End Get
        End Property
        Public Overrides ReadOnly Property FieldTypeLabel As String
            Get
                Return "no matter"
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Its TagName "Text" differs from the class name that GetXamlControl matches on.
    ''' </summary>
    Public Class TextBox
        Inherits XamlControl

        Public Sub New()
        End Sub
        Public Overrides ReadOnly Property TagName As String
            Get
                Return "Text"
            End Get
        End Property
        Public Overrides ReadOnly Property FieldType As Enums.Designer.BaseFieldType
            Get
                Return Enums.Designer.BaseFieldType.Text
            End Get
        End Property
        Public Overrides ReadOnly Property FieldTypeLabel As String
            Get
                Return Global.GartaNia.Fundamentals.Label.GetLabel("@designer_textbox")
            End Get
        End Property

        Private _Expression As String
        Public Property Expression As String
            Get
                ' Returns an empty string in place of Nothing, so callers and ToXml never receive
                ' Nothing from this property.
                If _Expression Is Nothing Then
                    Return String.Empty
                Else
                    Return _Expression
                End If
            End Get
            Set(value As String)
                _Expression = value
            End Set
        End Property

        Private _ExpressionSample As String
        Public Property ExpressionSample As String
            Get
                If _ExpressionSample Is Nothing Then
                    Return String.Empty
                Else
                    Return _ExpressionSample
                End If
            End Get
            Set(value As String)
                _ExpressionSample = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Its line count, expression and sample are read and written by the type-test blocks in
    ''' XamlControl.
    ''' </summary>
    Public Class MultiLineText
        Inherits XamlControl

        Public Sub New()
        End Sub
        Public Overrides ReadOnly Property TagName As String
            Get
                Return "MultiLineText"
            End Get
        End Property

        Private _LineNumber As Integer
        Public Property LineNumber As Integer
            Get
                ' For an Integer, comparing with Nothing is comparing with 0. A field that was
                ' never set, lineNumber="0", and LineNumber = 0 all read back as 3.
                If _LineNumber = Nothing Then
                    Return 3
                Else
                    Return _LineNumber
                End If

            End Get
            Set(value As Integer)
                _LineNumber = value
            End Set
        End Property

        Public Overrides ReadOnly Property FieldType As Enums.Designer.BaseFieldType
            Get
                Return Enums.Designer.BaseFieldType.MultiLineText
            End Get
        End Property

        Public Overrides ReadOnly Property FieldTypeLabel As String
            Get
                Return Global.GartaNia.Fundamentals.Label.GetLabel("@designer_multilinetextbox")
            End Get
        End Property

        Private _Expression As String
        Public Property Expression As String
            Get
                ' Same normalisation as in TextBox: Nothing is reported as an empty string.
                If _Expression Is Nothing Then
                    Return String.Empty
                Else
                    Return _Expression
                End If
            End Get
            Set(value As String)
                _Expression = value
            End Set
        End Property

        Private _ExpressionSample As String
        Public Property ExpressionSample As String
            Get
                If _ExpressionSample Is Nothing Then
                    Return String.Empty
                Else
                    Return _ExpressionSample
                End If
            End Get
            Set(value As String)
                _ExpressionSample = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' FromXml sets the bounds to the full Int32 range when they are missing. An instance built in
    ''' code without FromXml keeps 0 and 0 until they are assigned.
    ''' </summary>
    Public Class [Integer]
        Inherits XamlControl

        Public Sub New()
        End Sub
        Public Overrides ReadOnly Property TagName As String
            Get
                Return "Integer"
            End Get
        End Property
        Public Overrides ReadOnly Property FieldType As Enums.Designer.BaseFieldType
            Get
                Return Enums.Designer.BaseFieldType.Number
            End Get
        End Property

        Public Overrides ReadOnly Property FieldTypeLabel As String
            Get
                Return Global.GartaNia.Fundamentals.Label.GetLabel("@designer_integer")
            End Get
        End Property

        Private _MinValue As Integer
        Private _MaxValue As Integer
        Private _Pattern As String = String.Empty
        Public Property MinValue As Integer
            Get
                Return _MinValue
            End Get
            Set(value As Integer)
                _MinValue = value
            End Set
        End Property
        Public Property MaxValue As Integer
            Get
                Return _MaxValue
            End Get
            Set(value As Integer)
                _MaxValue = value
            End Set
        End Property

        Public Property Pattern As String
            Get
                Return _Pattern
            End Get
            Set(value As String)
                _Pattern = value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Like Integer, but with Double bounds. Missing or unreadable bounds become Double.MinValue
    ''' and Double.MaxValue in FromXml, while the fields start at 0.
    ''' </summary>
    Public Class [Double]
        Inherits XamlControl

        Public Sub New()
        End Sub
        Public Overrides ReadOnly Property TagName As String
            Get
                Return "Double"
            End Get
        End Property
        Public Overrides ReadOnly Property FieldType As Enums.Designer.BaseFieldType
            Get
                Return Enums.Designer.BaseFieldType.[Double]
            End Get
        End Property
        Public Overrides ReadOnly Property FieldTypeLabel As String
            Get
                Return Global.GartaNia.Fundamentals.Label.GetLabel("@designer_double")
            End Get
        End Property

        Private _MinValue As Double
        Private _MaxValue As Double
        Private _Pattern As String = String.Empty
        Public Property MinValue As Double
            Get
                Return _MinValue
            End Get
            Set(value As Double)
                _MinValue = value
            End Set
        End Property
        Public Property MaxValue As Double
            Get
                Return _MaxValue
            End Get
            Set(value As Double)
                _MaxValue = value
            End Set
        End Property

        Public Property Pattern As String
            Get
                Return _Pattern
            End Get
            Set(value As String)
                _Pattern = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Adds a pattern attribute by overriding FromXml and ToXml instead of using the type-test
    ''' blocks in the base.
    ''' </summary>
    Public Class BuiltInControl
        Inherits XamlControl

        Public Overrides Sub FromXml(currentElement As XmlElement)
            MyBase.FromXml(currentElement)
            ' Reads pattern whether or not the attribute is present, replacing the empty-string
            ' initial value with whatever GetAttributeValueString returns.
            Me.Pattern = GetAttributeValueString(currentElement, "pattern")
        End Sub

        Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement
            Dim ownXml As XmlElement = MyBase.ToXml(parentElement)
            ' Runs after the base has written the shared attributes, so the pattern is added to
            ' the same element.
            SetAttributeValue(ownXml, "pattern", Me.Pattern)
            Return ownXml
        End Function

        Public Sub New()
        End Sub

        Public Overrides ReadOnly Property TagName As String
            Get
                Return "BuiltInControl"
            End Get
        End Property
        Public Overrides ReadOnly Property FieldType As Enums.Designer.BaseFieldType
            Get
                Return Enums.Designer.BaseFieldType.BuiltInControl
            End Get
        End Property
        Public Overrides ReadOnly Property FieldTypeLabel As String
            Get
                Return Global.GartaNia.Fundamentals.Label.GetLabel("@Fieldtype_BuildInField")
            End Get
        End Property

        Private _Pattern As String = String.Empty
        Public Property Pattern As String
            Get
                Return _Pattern
            End Get
            Set(value As String)
                _Pattern = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Only the identity members are supplied. The shared attributes are handled entirely by
    ''' XamlControl.
    ''' </summary>
    Public Class CheckBox
        Inherits XamlControl

        Public Sub New()
        End Sub
        Public Overrides ReadOnly Property TagName As String
            Get
                Return "CheckBox"
            End Get
        End Property
        Public Overrides ReadOnly Property FieldType As Enums.Designer.BaseFieldType
            Get
                Return Enums.Designer.BaseFieldType.CheckBox
            End Get
        End Property
        Public Overrides ReadOnly Property FieldTypeLabel As String
            Get
                Return Global.GartaNia.Fundamentals.Label.GetLabel("@designer_checkbox")
            End Get
        End Property

    End Class
    ''' <summary>
    ''' Only the identity members are supplied. The shared attributes are handled entirely by
    ''' XamlControl.
    ''' </summary>
    Public Class ComboBox
        Inherits XamlControl

        Public Sub New()
        End Sub
        Public Overrides ReadOnly Property TagName As String
            Get
                Return "ComboBox"
            End Get
        End Property
        Public Overrides ReadOnly Property FieldType As Enums.Designer.BaseFieldType
            Get
                Return Enums.Designer.BaseFieldType.Combobox
            End Get
        End Property
        Public Overrides ReadOnly Property FieldTypeLabel As String
            Get
                Return Global.GartaNia.Fundamentals.Label.GetLabel("@designer_combobox")
            End Get
        End Property

    End Class
    ''' <summary>
    ''' Its TagName is "RadioButton", while GetXamlControl matches elements named "RadioButtonList".
    ''' </summary>
    Public Class RadioButtonList
        Inherits XamlControl

        Public Sub New()
        End Sub
        Public Overrides ReadOnly Property TagName As String
            Get
                Return "RadioButton"
            End Get
        End Property
        Public Overrides ReadOnly Property FieldType As Enums.Designer.BaseFieldType
            Get
                Return Enums.Designer.BaseFieldType.RadioButton
            End Get
        End Property
        Public Overrides ReadOnly Property FieldTypeLabel As String
            Get
                Return Global.GartaNia.Fundamentals.Label.GetLabel("@designer_radiobutton")
            End Get
        End Property

    End Class

End Namespace
