' Marks hot key actions with metadata: a default key combination, an image and three flags
' (read-only, user-settable, multiple-object). The only constructor takes all five values
' positionally and writes them through the public properties. Each property is a plain get/set
' over its backing field, so the values can still be changed after construction.
Imports GartaNia.Fundamentals.Enums

Namespace Model.HotKeys
Public Class HotKeyActionAttribute
    Inherits Attribute

    ''' <summary>
    ''' These initial values are always overwritten by the constructor, which assigns every field.
    ''' </summary>
    Private _DefaultKeyData As Keys = Keys.None
    Private _Image As Images = Images.No
    Private _IsReadOnly As Boolean = True
    Private _AllowUserSetting As Boolean = True
    Private _MultipleObject As Boolean = False

    ''' <summary>
    ''' When the attribute is applied, the arguments must be given in this order, because there are
    ''' no optional parameters or other overloads.
    ''' </summary>
    Public Sub New(defaultKeyData As Keys,
                   image As Images,
                   isReadOnly As Boolean,
                   allowUserSetting As Boolean,
                   multipleObject As Boolean)
        Me.DefaultKeyData = defaultKeyData
        Me.Image = image
        Me.IsReadOnly = isReadOnly
        Me.AllowUserSetting = allowUserSetting
        Me.MultipleObject = multipleObject
    End Sub

    Public Property DefaultKeyData As Keys
        Get
            Return _DefaultKeyData
        End Get
        Set
            _DefaultKeyData = Value
        End Set
    End Property

    Public Property Image As Images
        Get
            Return _Image
        End Get
        Set
            _Image = Value
        End Set
    End Property

    Public Property IsReadOnly As Boolean
        Get
            Return _IsReadOnly
        End Get
        Set
            _IsReadOnly = Value
        End Set
    End Property

    Public Property AllowUserSetting As Boolean
        Get
            Return _AllowUserSetting
        End Get
        Set
            _AllowUserSetting = Value
        End Set
    End Property

    Public Property MultipleObject As Boolean
        Get
            Return _MultipleObject
        End Get
        Set
            _MultipleObject = Value
        End Set
    End Property
End Class
End Namespace
