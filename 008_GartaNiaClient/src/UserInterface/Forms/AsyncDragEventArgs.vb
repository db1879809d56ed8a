' Holds the details of one drag-and-drop operation as event arguments: the COM data object, the
' raw key state, the cursor coordinates, the proposed and allowed drop effects, and three flags.
' Every value is fixed by the constructor except Effect. Effect is the only property with a
' setter, so a handler can write back the drop effect it settles on.
Namespace UserInterface.Forms
Public Class AsyncDragEventArgs
    Inherits EventArgs

    ''' <summary>
    ''' This is the COM IDataObject from System.Runtime.InteropServices.ComTypes, not the Windows
    ''' Forms IDataObject, so callers read it through COM formats.
    ''' </summary>
    Private _Data As System.Runtime.InteropServices.ComTypes.IDataObject
    Private _Effect As DragDropEffects
    ''' <summary>
    ''' Kept as the unsigned value passed in, with no mapping to Keys or MouseButtons flags.
    ''' </summary>
    Private _KeyState As UInteger
    Private _X As Int32
    Private _Y As Int32
    Private _AllowedEffects As DragDropEffects
    Private _IsAsync As Boolean
    Private _IsNewOutlook As Boolean
    Private _IsLegacyOutlook As Boolean

    Public ReadOnly Property Data As System.Runtime.InteropServices.ComTypes.IDataObject
        Get
            Return _Data
        End Get
    End Property

    ''' <summary>
    ''' The one writable member, so a handler can change the effect after the object is built.
    ''' </summary>
    Public Property Effect As DragDropEffects
        Get
            Return _Effect
        End Get
        Set(ByVal value As DragDropEffects)
            _Effect = value
        End Set
    End Property

    Public ReadOnly Property KeyState As UInteger
        Get
            Return _KeyState
        End Get
    End Property

    Public ReadOnly Property X As Integer
        Get
            Return _X
        End Get
    End Property
    Public ReadOnly Property Y As Integer
        Get
            Return _Y
        End Get
    End Property

    Public ReadOnly Property AllowedEffects As DragDropEffects
        Get
            Return _AllowedEffects
        End Get
    End Property

    Public ReadOnly Property IsAsync As Boolean
        Get
            Return _IsAsync
        End Get
    End Property

    Public ReadOnly Property IsNewOutlook As Boolean
        Get
            Return _IsNewOutlook
        End Get
    End Property

    Public ReadOnly Property IsLegacyOutlook As Boolean
        Get
            Return _IsLegacyOutlook
        End Get
    End Property

    Public Sub New(ByVal data As System.Runtime.InteropServices.ComTypes.IDataObject, ByVal keyState As UInteger, ByVal x As Int32, ByVal y As Int32, ByVal effect As DragDropEffects, ByVal allowedEffects As DragDropEffects, ByVal isAsync As Boolean, ByVal isNewOutlook As Boolean, ByVal isLegacyOutlook As Boolean)
        _Data = data
        _KeyState = keyState
        _X = x
        _Y = y
        ' Goes through the property instead of the field; the setter only assigns, so the result
        ' is the same.
        Me.Effect = effect
        _AllowedEffects = allowedEffects
        _IsAsync = isAsync
        _IsNewOutlook = isNewOutlook
        _IsLegacyOutlook = isLegacyOutlook
    End Sub
End Class
End Namespace
