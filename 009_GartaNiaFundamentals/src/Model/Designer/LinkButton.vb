' Represents a designer button tied to a user-defined menu by the menu's id. Only the id is stored
' in XML. The Menu property loads the menu from the provider on first access and caches it, and
' Reload drops that cache so the next access loads it again, for example after MenuId changes.
' MenuTitle reads and writes through that cached menu.
Imports GartaNia.Fundamentals.Enums.Designer
Imports System.Xml
Namespace Model.Designer
Public Class LinkButton
    Inherits XamlControl

    Private _MenuId As Integer
    Private _Menu As Model.Menu.UserDefinedMenu

    Public Overrides ReadOnly Property FieldType As Enums.Designer.BaseFieldType
        Get
            Return BaseFieldType.LinkButton
        End Get
    End Property

    Public Overrides ReadOnly Property FieldTypeLabel As String
        Get
            Return Fundamentals.Label.GetLabel("@General_LinkButton")
        End Get
    End Property

    Public Overrides ReadOnly Property TagName As String
        Get
            Return "LinkButton"
        End Get
    End Property

    Public Property MenuId As Integer
        Get
            Return _MenuId
        End Get
        Set(value As Integer)
            _MenuId = value
        End Set
    End Property

    Public ReadOnly Property Menu As Model.Menu.UserDefinedMenu
        Get
            If _Menu Is Nothing Then
                _Menu = Model.Menu.UserDefinedMenu.LoadById(Me.Provider, Me.MenuId)
            End If
            If _Menu Is Nothing Then
                _Menu = Model.Menu.UserDefinedMenu.Create(Me.Provider)
                _Menu.Title = Fundamentals.Label.GetLabel("@custom_none")
            End If
            Return _Menu
        End Get
    End Property

    ''' <summary>
    ''' Setting the title changes only the cached menu object; nothing here saves it, and Reload
    ''' discards it.
    ''' </summary>
    Public Property MenuTitle As String
        Get
            Return Me.Menu.Title
        End Get
        Set(value As String)
            Me.Menu.Title = value
        End Set
    End Property

    Public Sub New(ByVal provider As Provider)
        MyBase.New(provider)
    End Sub
    Public Overrides Function ToXml(parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
        Dim xElement = MyBase.ToXml(parentElement)
        ' adding the XamlControl-specific attributes
        Me.BaseToXml(xElement)
        SetAttribute(xElement, "menuId", Me.MenuId)
        Return xElement
    End Function
    Public Overloads Shared Function FromXml(provider As Provider, currentElement As XmlElement) As LinkButton

        If currentElement.Name <> GetType(LinkButton).Name Then
            Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(LinkButton).Name, currentElement.Name))
        End If

        Dim item As New LinkButton(provider)
        XamlControl.BaseFromXml(provider, currentElement, item)
        ' A "menuId" attribute takes precedence; otherwise a "menu" attribute is read through
        ' UserDefinedMenu.FromXml and only its id is kept, or 0 if nothing loads. With neither
        ' attribute, MenuId stays 0.
        If currentElement.Attributes("menuId") IsNot Nothing Then
            item.MenuId = SerializableObject.GetInteger(currentElement, "menuId")
        ElseIf currentElement.Attributes("menu") IsNot Nothing Then
            Dim loadedMenu = Model.Menu.UserDefinedMenu.FromXml(provider, currentElement, "menu")
            If loadedMenu IsNot Nothing Then item.MenuId = loadedMenu.MenuId Else item.MenuId = 0
        End If
        Return item
    End Function

    ''' <summary>
    ''' Clears only the cached menu; MenuId is kept.
    ''' </summary>
    Public Overrides Sub Reload()
        Me._Menu = Nothing
    End Sub
End Class
End Namespace
