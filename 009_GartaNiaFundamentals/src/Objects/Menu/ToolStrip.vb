Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Objects.Menu
Imports System.Xml

Namespace Objects.Menu
  ''' <summary>
  ''' A toolbar: the tooltip flag plus its items, which are written as the first child element.
  ''' </summary>
  Public Class ToolStrip
    Inherits ObjectBase

    Public Sub New()
      'The overload of ToolStrip.New lets this class be used as an object
    End Sub

    Public Sub New(ByVal currentElement As System.Xml.XmlElement)
      ' Nescessary since element does not require data - only an instance of another element
      Me.New()
      Me.FromXml(currentElement)
    End Sub

#Region " Methods/Functions "
    Public Overrides Sub FromXml(ByVal currentElement As System.Xml.XmlElement)
      MyBase.FromXml(currentElement)
      _ShowToolTips = Me.GetAttributeValueBoolean(currentElement, "showtooltips")
      ' FirstChild must be the element written by Items.ToXml. With no child, Nothing is passed,
      ' and the list's FromXml fails on HasChildNodes. A comment or text node in first place fails
      ' the cast.
      Me.Items.FromXml(CType(currentElement.FirstChild, XmlElement))
    End Sub

    Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
      Dim currentElement As XmlElement = MyBase.ToXml(parentElement)
      Me.SetAttributeValue(currentElement, "showtooltips", Me._ShowToolTips)
      ' This must stay the first child written, because FromXml reads the items back through
      ' FirstChild.
      Me.Items.ToXml(currentElement)
      Return currentElement
    End Function

#End Region

#Region " Properties "
    Private _Items As ToolStripItemList
    Public Property Items() As ToolStripItemList
      Get
        ' Created on first use, so Items never returns Nothing and FromXml and ToXml can use it
        ' directly.
        If Me._Items Is Nothing Then
          Me._Items = New ToolStripItemList()
        End If

        Return Me._Items
      End Get
      Set(ByVal value As ToolStripItemList)
        Me._Items = value
      End Set
    End Property

    Private _ShowToolTips As Boolean
    Public Property ShowToolTips() As Boolean
      Get
        Return Me._ShowToolTips
      End Get
      Set(ByVal value As Boolean)
        Me._ShowToolTips = value
      End Set
    End Property
#End Region
  End Class

  Public Class ToolStripItemList
    Inherits BindingListBase(Of ToolStripItem)

    Public Sub New()
      'The overload of ToolStripItemList.New lets this class be used as an object
    End Sub

    Public Sub New(ByVal currentElement As System.Xml.XmlElement)
      ' Nescessary since element does not require data - only an instance of another element
      Me.New()
      Me.FromXml(currentElement)
    End Sub

#Region " Methods/Functions "
    ''' <summary>
    ''' An element name is matched against the class name. Renaming ToolStripButton or
    ''' ToolStripDropDownButton stops existing XML from loading.
    ''' </summary>
    Public Overrides Sub FromXml(ByVal currentElement As System.Xml.XmlElement)
      If currentElement.HasChildNodes Then
        ' Every child node must be an element. A comment or text node throws InvalidCastException.
        For Each child As XmlElement In currentElement.ChildNodes
          Select Case child.Name
            Case GetType(Menu.ToolStripButton).Name
              Me.Add(New Menu.ToolStripButton(child))

            Case GetType(Menu.ToolStripDropDownButton).Name
              Me.Add(New Menu.ToolStripDropDownButton(child))

            ' Any other name throws, including ToolStripMenuItem. Items added before the throw
            ' stay in the list.
            Case Else
              Throw New NotImplementedException("The ToolStripItem {0} is not implemented in Fundamentals.Objects.Menu.ToolStrip.ToolStripItemList FromXml method.".Replace("{0}", child.Name))
          End Select
        Next
      End If
    End Sub
#End Region
  End Class

#Region " MFC Items "
  ''' <summary>
  ''' Used as base class to all ToolStripItem
  ''' You should avoid direct instance of this object
  ''' </summary>
  Public MustInherit Class ToolStripItem
    Inherits ObjectBase

    Public Sub New()
      'The overload of ToolStripItem.New lets this class be used as an object
    End Sub

    Public Sub New(ByVal currentElement As System.Xml.XmlElement)
      ' Nescessary since element does not require data - only an instance of another element
      Me.New()
      Me.FromXml(currentElement)
    End Sub

#Region " Methods/Functions "
    Public Overrides Sub FromXml(ByVal currentElement As System.Xml.XmlElement)
      MyBase.FromXml(currentElement)
      ' The enum values are stored as integers. A missing attribute gives whatever the integer
      ' reader returns.
      _Job = Me.GetAttributeValueInteger(currentElement, "job")
      _DisplayStyle = Me.GetAttributeValueInteger(currentElement, "displaystyle")
      _Text = Me.GetAttributeValue(currentElement, "text")
      _Image = Me.GetAttributeValueInteger(currentElement, "image")
      _ToolTip = Me.GetAttributeValue(currentElement, "tooltip")
    End Sub

    Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
      Dim currentElement As XmlElement = MyBase.ToXml(parentElement)
      ' The attribute names must match those read in FromXml.
      Me.SetAttributeValue(currentElement, "job", Me._Job)
      Me.SetAttributeValue(currentElement, "displaystyle", Me._DisplayStyle)
      Me.SetAttributeValue(currentElement, "text", Me._Text)
      Me.SetAttributeValue(currentElement, "image", Me._Image)
      Me.SetAttributeValue(currentElement, "tooltip", Me._ToolTip)
      Return currentElement
    End Function
#End Region

#Region " Properties "
    Private _Job As Job
    Public Property Job() As Job
      Get
        Return Me._Job
      End Get
      Set(ByVal value As Job)
        Me._Job = value
      End Set
    End Property

    Private _DisplayStyle As Enums.Menu.ToolStrip.ItemDisplayStyle
    Public Property DisplayStyle() As Enums.Menu.ToolStrip.ItemDisplayStyle
      Get
        Return Me._DisplayStyle
      End Get
      Set(ByVal value As Enums.Menu.ToolStrip.ItemDisplayStyle)
        Me._DisplayStyle = value
      End Set
    End Property

    Private _Text As String
    Public Property Text() As String
      Get
        Return Me._Text
      End Get
      Set(ByVal value As String)
        Me._Text = value
      End Set
    End Property


    Private _Image As Images
    Public Property Image() As Images
      Get
        Return Me._Image
      End Get
      Set(ByVal value As Images)
        Me._Image = value
      End Set
    End Property

    Private _ToolTip As String
    Public Property ToolTip() As String
      Get
        Return Me._ToolTip
      End Get
      Set(ByVal value As String)
        Me._ToolTip = value
      End Set
    End Property
#End Region
  End Class

  Public Class ToolStripButton
    Inherits ToolStripItem

    Public Sub New()
      'The overload of ToolStripButton.New lets this class be used as an object
    End Sub

    Public Sub New(ByVal currentElement As System.Xml.XmlElement)
      ' Nescessary since element does not require data - only an instance of another element
      Me.New()
      Me.FromXml(currentElement)
    End Sub

    ''' <summary>
    ''' Each constructor sets DisplayStyle to match what it was given. Here both image and text are
    ''' shown.
    ''' </summary>
    Public Sub New(ByVal job As Job, ByVal image As Enums.Images, ByVal text As String, ByVal toolTip As String)
      Me.Job = job
      Me.Image = image
      Me.Text = text
      Me.ToolTip = toolTip
      Me.DisplayStyle = Enums.Menu.ToolStrip.ItemDisplayStyle.ImageAndText
    End Sub
    ''' <summary>
    ''' No image is given, so Image keeps the default value of Images.
    ''' </summary>
    Public Sub New(ByVal job As Job, ByVal text As String, ByVal toolTip As String)
      Me.Job = job
      Me.Text = text
      Me.ToolTip = toolTip
      Me.DisplayStyle = Enums.Menu.ToolStrip.ItemDisplayStyle.Text
    End Sub
    ''' <summary>
    ''' No text is given, so Text stays Nothing.
    ''' </summary>
    Public Sub New(ByVal job As Job, ByVal image As Enums.Images, ByVal toolTip As String)
      Me.Job = job
      Me.Image = image
      Me.ToolTip = toolTip
      Me.DisplayStyle = Enums.Menu.ToolStrip.ItemDisplayStyle.Image
    End Sub
  End Class

  Public Class ToolStripDropDownButton
    Inherits ToolStripItem

    Public Sub New()
      'The overload of ToolStripDropDownButton.New lets this class be used as an object
    End Sub

    Public Sub New(ByVal currentElement As System.Xml.XmlElement)
      ' Nescessary since element does not require data - only an instance of another element
      Me.New()
      Me.FromXml(currentElement)
    End Sub

    Public Sub New(ByVal job As Job, ByVal image As Enums.Images, ByVal text As String, ByVal toolTip As String)
      Me.Job = job
      Me.Image = image
      Me.Text = text
      Me.ToolTip = toolTip
      Me.DisplayStyle = Enums.Menu.ToolStrip.ItemDisplayStyle.ImageAndText
    End Sub
    Public Sub New(ByVal job As Job, ByVal text As String, ByVal toolTip As String)
      Me.Job = job
      Me.Text = text
      Me.ToolTip = toolTip
      Me.DisplayStyle = Enums.Menu.ToolStrip.ItemDisplayStyle.Text
    End Sub
    Public Sub New(ByVal job As Job, ByVal image As Enums.Images, ByVal toolTip As String)
      Me.Job = job
      Me.Image = image
      Me.ToolTip = toolTip
      Me.DisplayStyle = Enums.Menu.ToolStrip.ItemDisplayStyle.Image
    End Sub

#Region " Methods/Functions "
    ''' <summary>
    ''' Sub-items are read from the first child, with the same rules as ToolStrip.FromXml.
    ''' </summary>
    Public Overrides Sub FromXml(ByVal currentElement As System.Xml.XmlElement)
      MyBase.FromXml(currentElement)
      Me.Items.FromXml(CType(currentElement.FirstChild, XmlElement))
    End Sub

    Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
      Dim currentElement As XmlElement = MyBase.ToXml(parentElement)
      ' Sub-items are written as a child element so that FromXml finds them as FirstChild.
      Me.Items.ToXml(currentElement)
      Return currentElement
    End Function
#End Region

#Region " Properties "
    Private _Items As ToolStripMenuItemList
    Public Property Items() As ToolStripMenuItemList
      Get
        ' Created on first use, so Items never returns Nothing.
        If Me._Items Is Nothing Then
          Me._Items = New ToolStripMenuItemList()
        End If

        Return Me._Items
      End Get
      Set(ByVal value As ToolStripMenuItemList)
        Me._Items = value
      End Set
    End Property
#End Region
  End Class

  Public Class ToolStripMenuItem
    Inherits ToolStripItem

    Public Sub New()
      'The overload of ToolStripMenuItem.New lets this class be used as an object
    End Sub

    Public Sub New(ByVal currentElement As System.Xml.XmlElement)
      ' Nescessary since element does not require data - only an instance of another element
      Me.New()
      Me.FromXml(currentElement)
    End Sub

    Public Sub New(ByVal job As Job, ByVal image As Enums.Images, ByVal text As String, ByVal toolTip As String)
      Me.Job = job
      Me.Image = image
      Me.Text = text
      Me.ToolTip = toolTip
      Me.DisplayStyle = Enums.Menu.ToolStrip.ItemDisplayStyle.ImageAndText
    End Sub
    Public Sub New(ByVal job As Job, ByVal text As String, ByVal toolTip As String)
      Me.Job = job
      Me.Text = text
      Me.ToolTip = toolTip
      Me.DisplayStyle = Enums.Menu.ToolStrip.ItemDisplayStyle.Text
    End Sub
    Public Sub New(ByVal job As Job, ByVal image As Enums.Images, ByVal toolTip As String)
      Me.Job = job
      Me.Image = image
      Me.ToolTip = toolTip
      Me.DisplayStyle = Enums.Menu.ToolStrip.ItemDisplayStyle.Image
    End Sub
  End Class

  ''' <summary>
  ''' Holds the entries under a drop-down button.
  ''' </summary>
  Public Class ToolStripMenuItemList
    Inherits BindingListBase(Of ToolStripMenuItem)

    Public Sub New()
      'The overload of ToolStripMenuItemList.New lets this class be used as an object
    End Sub

    Public Sub New(ByVal currentElement As System.Xml.XmlElement)
      ' Nescessary since element does not require data - only an instance of another element
      Me.New()
      Me.FromXml(currentElement)
    End Sub
  End Class
#End Region

End Namespace
