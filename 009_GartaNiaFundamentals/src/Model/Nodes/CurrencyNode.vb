' Models a currency in the node tree, with three flags that drive both its icon and its XML form.
' Create builds the node, and ToXml appends the flags to the base element. LoadTreeLevel fetches
' the Currency children of a parent through the provider's NodeBase loader, and LoadTreeRoot makes
' the labelled virtual root above them.
Imports GartaNia.Fundamentals.Model
Namespace Model.Nodes
    Public Class CurrencyNode
        Inherits NodeBase

        Friend Sub New(ByVal provider As Provider)
            MyBase.New(provider)
            NodeType = Enums.NodeType.Currency
        End Sub

        Public Shared Function Create(ByVal provider As Provider) As CurrencyNode
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return New CurrencyNode(provider)
        End Function

        ''' <summary>
        ''' Extends the element that NodeBase.ToXml produces, so the base attributes come first and
        ''' the three flags are added to the same element. A reader must look for hasRate,
        ''' isQuoteCurrency and enabled under these exact names.
        ''' </summary>
        Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
            Dim el As System.Xml.XmlElement = MyBase.ToXml(parentElement)

            SetAttribute(el, "hasRate", Me.HasRate)
            SetAttribute(el, "isQuoteCurrency", Me.IsQuoteCurrency)
            SetAttribute(el, "enabled", Me.Enabled)

            Return el
        End Function

        ''' <summary>
        ''' The quote-currency check wins over Enabled, so a quote currency shows the Currency icon
        ''' even when it is disabled. Otherwise a disabled currency shows CurrencyDisabled and an
        ''' enabled one shows OK.
        ''' </summary>
        Public Overrides ReadOnly Property Image() As Enums.Images
            Get
                If IsQuoteCurrency Then
                    Return Enums.Images.Currency
                Else
                    If Not Enabled Then
                        Return Enums.Images.CurrencyDisabled
                    Else
                        Return Enums.Images.OK
                    End If
                End If
            End Get
        End Property

        ''' <summary>
        ''' HasRate has no effect on the icon; it is only carried through to XML.
        ''' </summary>
        Private _HasRate As Boolean
        Public Property HasRate() As Boolean
            Get
                Return _HasRate
            End Get
            Set(ByVal value As Boolean)
                _HasRate = value
            End Set
        End Property

        Private _IsQuoteCurrency As Boolean
        Public Property IsQuoteCurrency() As Boolean
            Get
                Return _IsQuoteCurrency
            End Get
            Set(ByVal value As Boolean)
                _IsQuoteCurrency = value
            End Set
        End Property

        Private _Enabled As Boolean
        Public Property Enabled() As Boolean
            Get
                Return _Enabled
            End Get
            Set(ByVal value As Boolean)
                _Enabled = value
            End Set
        End Property

        Public Shared Function LoadTreeLevel(ByVal provider As Provider, ByVal parentId As Integer, ByVal parentType As Enums.NodeType) As GartaNiaObjectList(Of NodeBase)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            provider.NodeBase.LoadTreeLevel(parentId, parentType, Enums.NodeType.Currency)

            Return provider.NodeBase.LoadTreeLevel(parentId, parentType, Enums.NodeType.Currency)
        End Function

        Public Shared Function LoadTreeRoot(ByVal provider As Provider) As VirtualNode

            Dim node As New VirtualNode(provider, Enums.VirtualNodeType.Currency)
            node.Name = Label.GetLabel("@Currency_Currencies", provider)
            node.HasChildren = True
            node.Parent = Enums.VirtualNodeType.Currency

            Return node
        End Function
    End Class
End Namespace
