Imports System.Xml
Imports GartaNia.Fundamentals.Enums

Namespace Model.Menu

  ''' <summary>
  ''' Represents a toolstrip button, similar as the system.windows.ToolStripButton
  ''' </summary>
  ''' <remarks>The text of the toolstrip item is the Text property. This type of toolstrip item does not support a dropdown.</remarks>
  Public Class ToolStripButton
    Inherits Menu.ToolStripItem
    Friend Sub New(ByVal provider As Provider)
      MyBase.new(provider)
    End Sub
    Public Shared Function Create(ByVal provider As Provider) As ToolStripButton
      If provider Is Nothing Then
        Throw (New System.ArgumentNullException("provider"))
      End If
      Return New ToolStripButton(provider)
    End Function
  End Class

  ''' <summary>
  ''' Represenst a toolstrip dropdownbutton, similar as the system.windows.toolstripmenuitem
  ''' </summary>
  ''' <remarks>The type of the toolstrip dropdownbutton can have sub items, which are serialized under the tag "items".</remarks>
  Public Class ToolStripDropDownButton
    Inherits Menu.ToolStripItem
    Friend Sub New(ByVal provider As Provider)
      MyBase.new(provider)
    End Sub
    ''' <summary>
    ''' Stays Nothing until assigned. ToXml writes the items element only when it is set.
    ''' </summary>
    Private _Items As GartaNiaObjectList(Of ToolStripMenuItem)

    Public Property Items() As GartaNiaObjectList(Of ToolStripMenuItem)
      Get
        Return _Items
      End Get
      Set(ByVal value As GartaNiaObjectList(Of ToolStripMenuItem))
        _Items = value
      End Set
    End Property

    Public Shared Function Create(ByVal provider As Provider) As ToolStripDropDownButton
      If provider Is Nothing Then
        Throw (New System.ArgumentNullException("provider"))
      End If
      Return New ToolStripDropDownButton(provider)
    End Function
  End Class

  ''' <summary>
  ''' Represents a toolstrip menuitem, similar as the system.windows.toolstripMenuItem
  ''' </summary>
  ''' <remarks>The text of the toolstrip item is the Text property. This type of toolstrip item does not support a dropdown.</remarks>
  Public Class ToolStripMenuItem
    Inherits Menu.ToolStripItem
    Friend Sub New(ByVal provider As Provider)
      MyBase.new(provider)
    End Sub
    Public Shared Function Create(ByVal provider As Provider) As ToolStripMenuItem
      If provider Is Nothing Then
        Throw (New System.ArgumentNullException("provider"))
      End If
      Return New ToolStripMenuItem(provider)
    End Function

  End Class

  ''' <summary>
  ''' Represents an abstract toolstrip item, similar as the system.windows.toolstripitem
  ''' </summary>
  ''' <remarks>It is also posible to derive new classes from this class. Members added in a derived class are not serialized.</remarks>
  Public MustInherit Class ToolStripItem
    Inherits Model.GartaNiaObject

    ''' <summary>
    ''' Public, unlike the Friend constructors of the derived classes, so derived classes can be
    ''' declared outside this assembly.
    ''' </summary>
    Public Sub New(ByVal provider As Provider)
      MyBase.New(provider)
    End Sub

    Private _Job As Job
    ''' <summary>Gets or sets the job to be executed</summary>
    Public Property Job() As Job
      Get
        Return _Job
      End Get
      Set(ByVal value As Job)
        _Job = value
      End Set
    End Property

    Private _DisplayStyle As Enums.Menu.ToolStrip.ItemDisplayStyle
    ''' <summary>Gets or sets how the ToolStripItem is showed, whether image, text, both, or inherited from the parent.</summary>
    Public Property DisplayStyle() As Enums.Menu.ToolStrip.ItemDisplayStyle
      Get
        Return _DisplayStyle
      End Get
      Set(ByVal value As Enums.Menu.ToolStrip.ItemDisplayStyle)
        _DisplayStyle = value
      End Set
    End Property

    Private _Text As String
    ''' <summary>
    ''' Gets or sets the text displayed on the item.
    ''' </summary>
    ''' <value>The text displayed on the item.</value>
    Public Property Text() As String
      Get
        Return _Text
      End Get
      Set(ByVal value As String)
        _Text = value
      End Set
    End Property

    Private _Image As Fundamentals.Enums.Images
    ''' <summary>
    ''' Gets or sets the image of the item.
    ''' </summary>
    Public Property Image() As Fundamentals.Enums.Images
      Get
        Return _Image
      End Get
      Set(ByVal value As Fundamentals.Enums.Images)
        _Image = value
      End Set
    End Property

    Private _ToolTip As String
    ''' <summary>
    ''' Gets or sets the text displayed when the mouse pointer rests on a toolstripButton control.
    ''' </summary>
    Public Property ToolTip As String
      Get
        Return _ToolTip
      End Get
      Set(value As String)
        _ToolTip = value
      End Set
    End Property

#Region "SERIALIZATION"
    ''' <summary>
    ''' Writes the backing fields directly. Items inside a drop-down are written through this same
    ''' method, each under its own class name.
    ''' </summary>
    Public Overrides Function ToXml(ByVal parentElement As XmlElement) As XmlElement
      Dim currentElement As XmlElement = MyBase.ToXml(parentElement)
      'Save properties
      SetAttribute(currentElement, "job", _Job)
      SetAttribute(currentElement, "displayStyle", _DisplayStyle)
      SetAttribute(currentElement, "text", _Text)
      SetAttribute(currentElement, "image", _Image)
      SetAttribute(currentElement, "toolTip", _ToolTip)

      ' Child items are handled by a type test here rather than an override in
      ' ToolStripDropDownButton. Another subclass with children would need its own branch to have
      ' them written.
      If TypeOf Me Is ToolStripDropDownButton Then
        'Save child items
        If DirectCast(Me, ToolStripDropDownButton).Items IsNot Nothing Then
          DirectCast(Me, ToolStripDropDownButton).Items.ToXml(currentElement, "items")
        End If
      End If

      Return currentElement
    End Function
    ''' <summary>
    ''' Read ToolstripItem properties from the xmlelement
    ''' </summary>
    ''' <param name="currentElement">the xmlelement to read from</param>
    ''' <remarks>The tag name of the xmlelement can be "ToolStripButton", "ToolStripDropDownButton" or "ToolStripMenuItem".</remarks>
    Public Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As XmlElement) As ToolStripItem
      Dim item As ToolStripItem
      If currentElement.Name = GetType(ToolStripMenuItem).Name Then
        item = New ToolStripMenuItem(provider)
      ElseIf currentElement.Name = GetType(ToolStripButton).Name Then
        item = New ToolStripButton(provider)
      ElseIf currentElement.Name = GetType(ToolStripDropDownButton).Name Then
        item = New ToolStripDropDownButton(provider)
      Else
        item = New ToolStripButton(provider)
      End If
      'load properties
      item.Job = DirectCast(GetInteger(currentElement, "job"), Job)
      item.DisplayStyle = DirectCast(GetInteger(currentElement, "displayStyle"), Enums.Menu.ToolStrip.ItemDisplayStyle)
      item.Text = GetString(currentElement, "text")
      item.Image = DirectCast(GetInteger(currentElement, "image"), Fundamentals.Enums.Images)
      item.ToolTip = GetString(currentElement, "toolTip")

      If TypeOf item Is ToolStripDropDownButton AndAlso currentElement.Item("items") IsNot Nothing Then
        'Load child items
        DirectCast(item, ToolStripDropDownButton).Items = New GartaNiaObjectList(Of ToolStripMenuItem)
        For Each child As XmlElement In currentElement.Item("items").ChildNodes
          DirectCast(item, ToolStripDropDownButton).Items.Add(DirectCast(FromXml(provider, child), ToolStripMenuItem))
        Next
      End If

      Return item
    End Function
#End Region
    Public Overrides Sub Reload()
      'Do nothing
    End Sub
  End Class

End Namespace
