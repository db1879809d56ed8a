' Folder node for a contact type. It holds the same four icon ids as ContactTypeItemNode, each
' with an icon that is loaded lazily and cached, and one helper for a user-tree level and one for
' the administration root. Icons load only for ids above zero and fall back to a created Icon when
' the load returns Nothing. ResetIcons clears the caches so that changed ids take effect.
Imports System.Xml
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Icon
Namespace Model.Nodes
Public Class ContactTypeNode
    Inherits NodeBase

    ''' <summary>
    ''' Friend, so instances come from Create, which throws on a null provider.
    ''' </summary>
    Friend Sub New(provider As Model.Provider)
        MyBase.New(provider)
        Me.NodeType = Enums.NodeType.ContactType
    End Sub

    Public Overloads Shared Function Create(provider As Model.Provider) As ContactTypeNode
        If provider Is Nothing Then Throw New ArgumentNullException("provider")
        Return New ContactTypeNode(provider)
    End Function


    Public Overrides ReadOnly Property Image() As Enums.Images
        Get
            Return Enums.Images.Folder
        End Get
    End Property

    ''' <summary>
    ''' A value of 0 or less means ListIcon stays Nothing.
    ''' </summary>
    Public Property ListIconId As Integer = 0

    Private _ListIcon As Model.Icon.Icon
    Public ReadOnly Property ListIcon() As Model.Icon.Icon
        Get
            ' The cached icon takes precedence, so a later change to ListIconId is ignored until
            ' ResetIcons.
            If _ListIcon Is Nothing AndAlso Me.ListIconId > 0 Then
                Dim provider = TryCast(Me.Provider, Model.Providers.Database.Provider)
                _ListIcon = Model.Icon.Icon.LoadById(provider, Me.ListIconId, True)
                ' Guarantees a non-null icon whenever the id is positive.
                If _ListIcon Is Nothing Then _ListIcon = Model.Icon.Icon.Create(Me.Provider)
            End If

            Return _ListIcon
        End Get
    End Property

    Public Property CompanyIconId As Integer = 0

    Private _CompanyIcon As Model.Icon.Icon
    Public ReadOnly Property CompanyIcon() As Model.Icon.Icon
        Get
            ' Same load-once rule as ListIcon, keyed on CompanyIconId.
            If _CompanyIcon Is Nothing AndAlso Me.CompanyIconId > 0 Then
                Dim provider = TryCast(Me.Provider, Model.Providers.Database.Provider)
                _CompanyIcon = Model.Icon.Icon.LoadById(provider, Me.CompanyIconId, True)
                If _CompanyIcon Is Nothing Then _CompanyIcon = Model.Icon.Icon.Create(Me.Provider)
            End If

            Return _CompanyIcon
        End Get
    End Property

    Public Property PrimaryPersonIconId As Integer = 0


    Private _PrimaryPersonIcon As Model.Icon.Icon

    Public ReadOnly Property PrimaryPersonIcon() As Model.Icon.Icon
        Get
            ' Loads only while the cache is empty and the id is above zero.
            If _PrimaryPersonIcon Is Nothing AndAlso Me.PrimaryPersonIconId > 0 Then
                Dim provider = TryCast(Me.Provider, Model.Providers.Database.Provider)
                _PrimaryPersonIcon = Model.Icon.Icon.LoadById(provider, Me.PrimaryPersonIconId, True)
                If _PrimaryPersonIcon Is Nothing Then _PrimaryPersonIcon = Model.Icon.Icon.Create(Me.Provider)
            End If
            Return _PrimaryPersonIcon
        End Get
    End Property


    Public Property PersonIconId As Integer = 0

    Private _PersonIcon As Model.Icon.Icon

    Public ReadOnly Property PersonIcon() As Model.Icon.Icon
        Get
            ' Same pattern; a failed load is replaced by a created Icon.
            If _PersonIcon Is Nothing AndAlso Me.PersonIconId > 0 Then
                Dim provider = TryCast(Me.Provider, Model.Providers.Database.Provider)
                _PersonIcon = Model.Icon.Icon.LoadById(provider, Me.PersonIconId, True)
                If _PersonIcon Is Nothing Then _PersonIcon = Model.Icon.Icon.Create(Me.Provider)
            End If
            Return _PersonIcon
        End Get
    End Property

    ''' <summary>
    ''' Loads ContactType children of the given parent in TreeType.UserTree; a null provider throws.
    ''' </summary>
    Public Overloads Shared Function LoadTreeLevel(provider As Model.Provider, parentId As Integer, parentType As Enums.NodeType) As GartaNiaObjectList(Of NodeBase)
        If provider Is Nothing Then Throw New ArgumentNullException("provider")
        Return provider.NodeBase.LoadTreeLevel(parentId, parentType, Enums.NodeType.ContactType, Enums.TreeType.UserTree, 0, 0, Enums.NodeType.None, False, "", -2, 0, Enums.NodeType.None, 0, True, True, False, False, "", False, False, False)
    End Function

    ''' <summary>
    ''' Root for contact type administration, with Parent set to AddressBookAdministration; no null
    ''' check is made on the provider.
    ''' </summary>
    Public Overloads Shared Function LoadTreeRoot(provider As Model.Provider) As VirtualNode
        Dim root = New VirtualNode(provider, Enums.VirtualNodeType.ContactTypeAdministration)
        root.Name = Label.GetLabel("@addressbook_contacttype")
        root.HasChildren = True
        root.Parent = CInt(Enums.VirtualNodeType.AddressBookAdministration)
        Return root
    End Function

    ''' <summary>
    ''' Serializes the ids rather than the loaded icons, so the element is the same whether or not
    ''' any icon was read.
    ''' </summary>
    Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement
        Dim element As XmlElement = MyBase.ToXml(parentElement)
        SetAttribute(element, "listIconId", Me.ListIconId)
        SetAttribute(element, "companyIconId", Me.CompanyIconId)
        SetAttribute(element, "primaryPersonIconId", Me.PrimaryPersonIconId)
        SetAttribute(element, "personIconId", Me.PersonIconId)
        Return element
    End Function


     ''' <summary>
     ''' Keeps the ids and drops the four cached icons, forcing a reload on the next read.
     ''' </summary>
     Public Sub ResetIcons()
        _ListIcon = Nothing
        _CompanyIcon = Nothing
        _PrimaryPersonIcon = Nothing
        _PersonIcon = Nothing
    End Sub
End Class
End Namespace
