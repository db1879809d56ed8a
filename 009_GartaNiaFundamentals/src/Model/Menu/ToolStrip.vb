' Holds a tool strip's ShowToolTips flag and its list of items. Its only factory, Create, rejects
' a null provider before calling the Friend constructor.
Namespace Model.Menu

  Public Class ToolStrip
    Inherits GartaNia.Fundamentals.Model.GartaNiaObject

    Friend Sub New(ByVal provider As Provider)
      MyBase.new(provider)
    End Sub

    Public Shared Function Create(ByVal provider As Provider) As ToolStrip
      If provider Is Nothing Then
        Throw (New System.ArgumentNullException("provider"))
      End If
      Return New ToolStrip(provider)
    End Function
    Public Overrides Sub Reload()
      'Do nothing
    End Sub

    Private _ShowToolTips As Boolean
    Public Property ShowToolTips() As Boolean
      Get
        Return _ShowToolTips
      End Get
      Set(ByVal value As Boolean)
        _ShowToolTips = value
      End Set
    End Property

    Private _Items As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of ToolStripItem)
    ''' <summary>
    ''' Unlike ContextMenu.Children, this list is not created on demand, so it stays Nothing until a
    ''' caller assigns it.
    ''' </summary>
    Public Property Items() As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of ToolStripItem)
      Get
        Return _Items
      End Get
      Set(ByVal value As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of ToolStripItem))
        _Items = value
      End Set
    End Property

  End Class

End Namespace
