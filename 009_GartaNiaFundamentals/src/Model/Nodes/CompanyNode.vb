Imports System.Xml
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.AddressBook
Imports GartaNia.Fundamentals.Model.Icon
Imports GartaNia.Fundamentals.Model.Users
Namespace Model.Nodes
''' <summary>
''' Address book company node. It carries display data, loads its icon lazily, and writes the
''' contact fields to XML.
''' </summary>
Public Class CompanyNode
    Inherits NodeBase

    ''' <summary>
    ''' 0 means no icon, and Icon then returns Nothing.
    ''' </summary>
    Public Property IconId As Integer = 0

    Private _Icon As Model.Icon.Icon
    ''' <summary>
    ''' Gets the icon of this company
    ''' </summary>
    ''' <value>An <see cref="Model.Icon.Icon">Icon</see> object.</value>
    ''' <returns>An <see cref="Model.Icon.Icon">Icon</see> object.</returns>
    ''' <remarks>All specifications from <see cref="Model.Icon.Icon.LoadById">LoadById</see> are applied to this property</remarks>
    Public ReadOnly Property Icon() As Model.Icon.Icon
        Get
            ' The icon loads only once. While the cache is filled, later changes to IconId are
            ' ignored.
            If _Icon Is Nothing AndAlso Me.IconId > 0 Then
                ' TryCast yields Nothing when Provider is not a database provider, and that
                ' Nothing is passed on to LoadById.
                Dim provider = TryCast(Me.Provider, Model.Providers.Database.Provider)
                _Icon = Model.Icon.Icon.LoadById(provider, Me.IconId, True)
                ' A failed load is replaced by a new empty Icon, so the cache is filled and the
                ' load is not retried on the next read.
                If _Icon Is Nothing Then _Icon = Model.Icon.Icon.Create(Me.Provider)
            End If
            Return _Icon
        End Get
    End Property


    Public Property HasNotes As Boolean

    Private _primaryAddress As Model.Users.Address

    ''' <summary>
    ''' Gets the primary address of a company
    ''' </summary>
    ''' <remarks></remarks>
    Public Property PrimaryAddress() As Model.Users.Address
        Get
            Return _primaryAddress
        End Get
        Set(value As Model.Users.Address)
            _primaryAddress = value
        End Set
    End Property

    ''' <summary>
    ''' Returns an empty string rather than Nothing when there is no primary address, so callers can
    ''' bind to it directly.
    ''' </summary>
    Public ReadOnly Property PrimaryAddressDisplay() As String
        Get
            If PrimaryAddress Is Nothing Then
                Return String.Empty
            Else
                Return PrimaryAddress.AddressDisplay
            End If
        End Get
    End Property

    ''' <summary>
    ''' Requires IsValid as well as presence, so a company can have a PrimaryAddress while this
    ''' property is False.
    ''' </summary>
    ReadOnly Property HasPrimaryAddress As Boolean
        Get
            If PrimaryAddress IsNot Nothing AndAlso PrimaryAddress.IsValid Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property
    Public Property ContactTypeId As Integer

    ''' <summary>
   ''' With this property it can be determined if the current company is a shortcut of another contact.
   ''' </summary>
   ''' <value>A boolean value.</value>
   ''' <returns>A boolean value.</returns>
   ''' <remarks></remarks>
    Public Property IsShortcut As Boolean

    Public Property Account As String

    ''' <summary>
    ''' Defaults to NoSyncronized, spelled as the enum member is, for nodes built without a company.
    ''' </summary>
    Public Property SynchronizeSource As SynchronizeSource = GartaNia.Fundamentals.Enums.SynchronizeSource.NoSyncronized

    Friend Sub New(provider As Model.Provider)
        MyBase.New(provider)
        Me.NodeType = Enums.NodeType.Company
    End Sub

    Public Overloads Shared Function Create(provider As Model.Provider) As CompanyNode
        If provider Is Nothing Then Throw New ArgumentNullException("provider")
        Return New CompanyNode(provider)
    End Function

    ''' <summary>
      ''' Creates a new instance of the <see cref="CompanyNode"/> class..
      ''' </summary>
      ''' <param name="provider">The provider to use.</param>
      ''' <param name="company">The <see cref="Company">company</see> to base this node on.</param>
      ''' <returns>The newly created instance of <see cref="CompanyNode"/>.</returns>
      ''' <exception cref="ArgumentNullException">An exception is thrown, if <paramref name="provider"/> is <c>Nothing</c>.</exception>
      ''' <remarks></remarks>
    Public Overloads Shared Function Create(provider As Model.Provider, company As Model.AddressBook.Company) As CompanyNode
        ' Only provider is checked. The members of company are read directly, so callers must pass
        ' a company.
        If provider Is Nothing Then Throw New ArgumentNullException("provider")
        ' IconId is copied but the cached Icon is not, so the first read of Icon loads it from
        ' this id.
        Return New CompanyNode(provider) With {
            .Id = company.ContactId,
            .Name = company.DisplayName,
            .Disabled = company.Disabled,
           .SynchronizeSource = company.SynchronizeSource,
            .IconId = company.IconId,
            .HasNotes = company.HasNotes,
            .ContactTypeId = company.ContactTypeId,
            .PrimaryAddress = company.PrimaryAddress,
            .IsShortcut = company.IsShortcut,
            .Account = company.Account
        }
    End Function

    ''' <summary>
    ''' Gets the <see cref="Enums.Images">icon</see> for this node.
    ''' </summary>
    ''' <value>An <see cref="Enums.Images">Images</see> value.</value>
    ''' <returns>An <see cref="Enums.Images">Images</see> value.</returns>
    ''' <remarks></remarks>
       Public Overrides ReadOnly Property Image() As Enums.Images
           Get
               Return Enums.Images.Company
           End Get
       End Property

    ''' <summary>
     ''' Generates an XML-Element that contains the @ElementName and the current property-values as attributes.
     ''' </summary>
     ''' <param name="parentElement">The parent.</param>
     ''' <returns>An XmlElement</returns>
     ''' <remarks></remarks>
    Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement
        Dim element = MyBase.ToXml(parentElement)
        SetAttribute(element, "iconId", Me.IconId)
        SetAttribute(element, "contactTypeId", Me.ContactTypeId)
        SetAttribute(element, "isShortcut", Me.IsShortcut)
        ' The address is written only when present, using its own ToXml with "primaryAddress" as
        ' the name.
        If Me.PrimaryAddress IsNot Nothing Then Me.PrimaryAddress.ToXml(element, "primaryAddress")
        SetAttribute(element, "account", Me.Account)
        Return element
    End Function

    ''' <summary>
    ''' The type names come from labels, so they follow the label language on every read.
    ''' </summary>
    Public Overrides ReadOnly Property TypeNameSingle As String
        Get
            Return Label.GetLabel("@general_company")
        End Get
    End Property

    Public Overrides ReadOnly Property TypeNamePlural As String
        Get
            Return Label.GetLabel("@general_companies")
        End Get
    End Property

End Class
End Namespace
