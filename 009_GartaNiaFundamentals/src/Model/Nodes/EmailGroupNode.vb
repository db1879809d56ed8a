' Represents an e-mail group row in a grouped list: an expanded flag, a subitem count, a date
' period, and the start and end dates that bound it. Its icon follows the expanded flag, and its
' type names come from localized e-mail-group labels. ToXml appends the five values after the base
' attributes. Create validates the provider and constructs the node, and the class defines no tree
' loaders. It carries the same first five fields as the conversation group node but no senders,
' parent group or latest-email id.
Imports GartaNia.Fundamentals.Enums
Imports System.Xml

Namespace Model.Nodes
    Public Class EmailGroupNode
        Inherits NodeBase

#Region " Constructor "
        Friend Sub New(ByVal provider As Provider)
            MyBase.New(provider)
            Me.NodeType = Enums.NodeType.EmailGroup
        End Sub
#End Region

#Region " DataAccess "
        Public Overloads Shared Function Create(ByVal provider As Provider) As EmailGroupNode
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            Return New EmailGroupNode(provider)
        End Function
#End Region

#Region " Expanded "
        ''' <summary>
        ''' False by default, so a new group is shown collapsed with the plus icon.
        ''' </summary>
        Private _Expanded As Boolean = False
        Public Property Expanded() As Boolean
            Get
                Return _Expanded
            End Get
            Set(ByVal Value As Boolean)
                _Expanded = Value
            End Set
        End Property

#End Region

#Region " SubitemsNumber "
        ''' <summary>
        ''' A plain stored count, serialized as subitemsNumber. This class does not compute it from
        ''' children.
        ''' </summary>
        Private _SubitemsNumber As Integer
        Public Property SubitemsNumber() As Integer
            Get
                Return _SubitemsNumber
            End Get
            Set(ByVal Value As Integer)
                _SubitemsNumber = Value
            End Set
        End Property

#End Region

#Region " DatePeriod "
        ''' <summary>
        ''' Starts at Undefined. The dates beside it are stored without checks against each other or
        ''' against the period.
        ''' </summary>
        Private _DatePeriod As EmailGroupDatePeriod = Enums.EmailGroupDatePeriod.Undefined
        Public Property DatePeriod() As EmailGroupDatePeriod
            Get
                Return _DatePeriod
            End Get
            Set(ByVal Value As EmailGroupDatePeriod)
                _DatePeriod = Value
            End Set
        End Property

#End Region

#Region " StartDate "
        ''' <summary>
        ''' With no initializer, this holds Date.MinValue until set, and ToXml writes it regardless.
        ''' </summary>
        Private _StartDate As Date
        Public Property StartDate() As Date
            Get
                Return _StartDate
            End Get
            Set(ByVal Value As Date)
                _StartDate = Value
            End Set
        End Property

#End Region

#Region " EndDate "
        Private _EndDate As Date
        Public Property EndDate() As Date
            Get
                Return _EndDate
            End Get
            Set(ByVal Value As Date)
                _EndDate = Value
            End Set
        End Property

#End Region

#Region " Properties "

        ''' <summary>
        ''' Both type names are read from the label store on every access rather than cached.
        ''' </summary>
        Public Overrides ReadOnly Property TypeNameSingle() As String
            Get
                Return Label.GetLabel("@General_EmailGroup")
            End Get
        End Property

        Public Overrides ReadOnly Property TypeNamePlural() As String
            Get
                Return Label.GetLabel("@General_EmailGroups")
            End Get
        End Property

        Public Overrides ReadOnly Property Image() As Enums.Images
            Get
                ' The icon flips with Expanded: True shows WholeGroupMinus and False shows
                ' WholeGroupPlus.
                If Me.Expanded Then
                    Return Enums.Images.WholeGroupMinus
                Else
                    Return Enums.Images.WholeGroupPlus
                End If

            End Get
        End Property

#End Region

#Region " Functions / Subs "

#Region " ToXml "
        ''' <summary>
        ''' The base element is created first and these attributes are appended to it. The order of
        ''' the SetAttribute calls only sets the attribute order in the output.
        ''' </summary>
        Public Overrides Function ToXml(ByVal parentElement As XmlElement) As XmlElement
            Dim element As XmlElement = MyBase.ToXml(parentElement)
            SetAttribute(element, "expanded", Me.Expanded)
            SetAttribute(element, "subitemsNumber", Me.SubitemsNumber)
            SetAttribute(element, "datePeriod", Me.DatePeriod)
            SetAttribute(element, "startDate", Me.StartDate)
            SetAttribute(element, "endDate", Me.EndDate)
            Return element
        End Function
#End Region
#End Region

    End Class
End Namespace
