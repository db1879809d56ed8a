' Represents an e-mail conversation as a grouping row. It holds an expanded flag, a subitem count,
' a date period with start and end dates, the senders, the parent e-mail group's id and name, and
' the id of the latest e-mail in the conversation. The expanded flag alone decides the icon, and
' ToXml writes all nine values after the base attributes. Create is the public construction route
' and validates the provider. The class has no tree-loading methods, so callers set its properties
' after Create.
Imports GartaNia.Fundamentals.Enums
Imports System.Xml

Namespace Model.Nodes
    Public Class EmailConversationGroupNode
        Inherits NodeBase

#Region " Constructor "
        Friend Sub New(ByVal provider As Provider)
            MyBase.New(provider)
            Me.NodeType = Enums.NodeType.EmailConversationGroup
        End Sub
#End Region

#Region " DataAccess "
        Public Overloads Shared Function Create(ByVal provider As Provider) As EmailConversationGroupNode
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            Return New EmailConversationGroupNode(provider)
        End Function
#End Region

#Region " Expanded "
        ''' <summary>
        ''' Starts collapsed, so a new node shows the plus icon until a caller sets this to True.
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
        ''' A stored count only. Nothing here computes it or checks it against actual children.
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
        ''' Defaults to Undefined. StartDate and EndDate have no initializer, so until set they hold
        ''' Date's default value (Date.MinValue), and ToXml writes that value as well.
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

#Region " Senders "
        Private _Senders As String
        Public Property Senders() As String
            Get
                Return _Senders
            End Get
            Set(ByVal Value As String)
                _Senders = Value
            End Set
        End Property

#End Region

#Region " ParentEmailGroupId "
        ''' <summary>
        ''' The parent group's id and name are stored independently. Setting one does not update or
        ''' look up the other.
        ''' </summary>
        Private _ParentEmailGroupId As Integer
        Public Property ParentEmailGroupId() As Integer
            Get
                Return _ParentEmailGroupId
            End Get
            Set(ByVal Value As Integer)
                _ParentEmailGroupId = Value
            End Set
        End Property

#End Region

#Region " ParentEmailGroupName "
        Private _ParentEmailGroupName As String
        Public Property ParentEmailGroupName() As String
            Get
                Return _ParentEmailGroupName
            End Get
            Set(ByVal Value As String)
                _ParentEmailGroupName = Value
            End Set
        End Property

#End Region

#Region " LatestEmailIdInConversation "
        ''' <summary>
        ''' Stored as given and serialized as latestEmailIdInConversation. Its default is 0 when the
        ''' caller never assigns it.
        ''' </summary>
        Private _LatestEmailIdInConversation As Integer
        Public Property LatestEmailIdInConversation() As Integer
            Get
                Return _LatestEmailIdInConversation
            End Get
            Set(ByVal Value As Integer)
                _LatestEmailIdInConversation = Value
            End Set
        End Property

#End Region

#Region " Properties "

        ''' <summary>
        ''' TypeNameSingle and TypeNamePlural replace the base names with localized conversation
        ''' labels, looked up on each read.
        ''' </summary>
        Public Overrides ReadOnly Property TypeNameSingle() As String
            Get
                Return Label.GetLabel("@EmailFolder_Conversation")
            End Get
        End Property

        Public Overrides ReadOnly Property TypeNamePlural() As String
            Get
                Return Label.GetLabel("@EmailFolder_Conversations")
            End Get
        End Property

        Public Overrides ReadOnly Property Image() As Enums.Images
            Get
                ' Expanded True gives WholeGroupMinus and False gives WholeGroupPlus. No other
                ' state affects the icon.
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
        ''' Attribute names are camel-cased forms of the property names, so renaming a string here
        ''' changes the attribute name in the output.
        ''' </summary>
        Public Overrides Function ToXml(ByVal parentElement As XmlElement) As XmlElement
            Dim element As XmlElement = MyBase.ToXml(parentElement)
            SetAttribute(element, "expanded", Me.Expanded)
            SetAttribute(element, "subitemsNumber", Me.SubitemsNumber)
            SetAttribute(element, "datePeriod", Me.DatePeriod)
            SetAttribute(element, "startDate", Me.StartDate)
            SetAttribute(element, "endDate", Me.EndDate)
            ' Senders and ParentEmailGroupName are strings with no initializer. They are Nothing
            ' until assigned and are passed to SetAttribute that way.
            SetAttribute(element, "senders", Me.Senders)
            SetAttribute(element, "parentEmailGroupId", Me.ParentEmailGroupId)
            SetAttribute(element, "parentEmailGroupName", Me.ParentEmailGroupName)
            SetAttribute(element, "latestEmailIdInConversation", Me.LatestEmailIdInConversation)
            Return element
        End Function
#End Region
#End Region

    End Class
End Namespace
