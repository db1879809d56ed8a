' Holds the settings for three move activities (document, form and file) as data-contract classes
' that derive from ActivityData and add only stored properties. Every added property is a
' DataMember, so DataContractSerializer round-trips exactly these values plus whatever
' ActivityData contributes. No method here reads or changes them. MoveDocumentActivityData and
' MoveFileActivityData carry the same target fields: parent, relative-path flag, levels-up count,
' path items, root node type and root record id. MoveFormActivityData carries only the parent.
Imports System.Runtime.Serialization

#Region "MoveDocumentActivityData"
''' <summary>
''' Serializable serves binary formatters, which save every field; DataContract limits
''' DataContractSerializer to the DataMember properties.
''' </summary>
<Serializable()> _
<DataContract()> _
Public Class MoveDocumentActivityData
    Inherits ActivityData

#Region "Properties"
    Private _ParentId As Integer
    <DataMember()> _
    Public Property ParentId() As Integer
        Get
            Return _ParentId
        End Get
        Set(ByVal value As Integer)
            _ParentId = value
        End Set
    End Property

    Private _ParentType As Fundamentals.Enums.NodeType
    <DataMember()> _
    Public Property ParentType() As Fundamentals.Enums.NodeType
        Get
            Return _ParentType
        End Get
        Set(ByVal value As Fundamentals.Enums.NodeType)
            _ParentType = value
        End Set
    End Property

    Private _IsRelativePath As Boolean
    <DataMember()> _
    Public Property IsRelativePath() As Boolean
        Get
            Return _IsRelativePath
        End Get
        Set(ByVal value As Boolean)
            _IsRelativePath = value
        End Set
    End Property

    Private _LevelsUpCount As Integer
    <DataMember()> _
    Public Property LevelsUpCount() As Integer
        Get
            Return _LevelsUpCount
        End Get
        Set(ByVal value As Integer)
            _LevelsUpCount = value
        End Set
    End Property

    ''' <summary>
    ''' The New initializer runs only when the object is constructed in code. DataContractSerializer
    ''' does not run initializers on deserialization, so a deserialized instance holds whatever list
    ''' the data supplied, or Nothing if the member was absent.
    ''' </summary>
    Private _PathItemList As New UITypeEditors.Common.PathItemList()
    <DataMember()> _
    Public Property PathItemList() As UITypeEditors.Common.PathItemList
        Get
            Return _PathItemList
        End Get
        Set(ByVal value As UITypeEditors.Common.PathItemList)
            ' The setter accepts Nothing without a check, so the construction-time list is not
            ' guaranteed to survive.
            _PathItemList = value
        End Set
    End Property
    ''' <summary>
    ''' Stored as a plain Integer, unlike ParentType, which uses the NodeType enum, so no enum
    ''' conversion happens when it is read or written.
    ''' </summary>
    Private _RootNodeType As Integer
    <DataMember()> _
    Public Property RootNodeType() As Integer
        Get
            Return _RootNodeType
        End Get
        Set(ByVal value As Integer)
        _RootNodeType = value
        End Set
    End Property
    Private _RootRecordId As Integer
    <DataMember()> _
    Public Property RootRecordId() As Integer
        Get
            Return _RootRecordId
        End Get
        Set(ByVal value As Integer)
            _RootRecordId = value
        End Set
    End Property
#End Region
End Class
#End Region
#Region "MoveFormActivityData"
''' <summary>
''' Carries only the parent target; unlike the document and file variants, it has no path or root
''' fields.
''' </summary>
<Serializable()> _
<DataContract()> _
Public Class MoveFormActivityData
    Inherits ActivityData

    Private _ParentId As Integer
    <DataMember()> _
    Public Property ParentId() As Integer
        Get
            Return _ParentId
        End Get
        Set(ByVal value As Integer)
            _ParentId = value
        End Set
    End Property

    Private _ParentType As Fundamentals.Enums.NodeType
    <DataMember()> _
    Public Property ParentType() As Fundamentals.Enums.NodeType
        Get
            Return _ParentType
        End Get
        Set(ByVal value As Fundamentals.Enums.NodeType)
            _ParentType = value
        End Set
    End Property
End Class
#End Region
#Region "MoveFileActivityData"
''' <summary>
''' Has the same stored members as MoveDocumentActivityData but is a separate class, so a change to
''' one is not reflected in the other.
''' </summary>
<Serializable()> _
<DataContract()> _
Public Class MoveFileActivityData
    Inherits ActivityData

#Region "Properties"
    Private _ParentId As Integer
    <DataMember()> _
    Public Property ParentId() As Integer
        Get
            Return _ParentId
        End Get
        Set(ByVal value As Integer)
            _ParentId = value
        End Set
    End Property

    Private _ParentType As Fundamentals.Enums.NodeType
    <DataMember()> _
    Public Property ParentType() As Fundamentals.Enums.NodeType
        Get
            Return _ParentType
        End Get
        Set(ByVal value As Fundamentals.Enums.NodeType)
            _ParentType = value
        End Set
    End Property

    Private _IsRelativePath As Boolean
    <DataMember()> _
    Public Property IsRelativePath() As Boolean
        Get
            Return _IsRelativePath
        End Get
        Set(ByVal value As Boolean)
            _IsRelativePath = value
        End Set
    End Property

    Private _LevelsUpCount As Integer
    <DataMember()> _
    Public Property LevelsUpCount() As Integer
        Get
            Return _LevelsUpCount
        End Get
        Set(ByVal value As Integer)
            _LevelsUpCount = value
        End Set
    End Property

    ''' <summary>
    ''' There is no initializer here, so PathItemList is Nothing on a new instance until a caller
    ''' assigns it; readers must handle Nothing.
    ''' </summary>
    Private _PathItemList As UITypeEditors.Common.PathItemList
    <DataMember()> _
    Public Property PathItemList() As UITypeEditors.Common.PathItemList
        Get
            Return _PathItemList
        End Get
        Set(ByVal value As UITypeEditors.Common.PathItemList)
            _PathItemList = value
        End Set
    End Property

    Private _RootNodeType As Integer
    <DataMember()> _
    Public Property RootNodeType() As Integer
        Get
            Return _RootNodeType
        End Get
        Set(ByVal value As Integer)
            _RootNodeType = value
        End Set
    End Property
    Private _RootRecordId As Integer
    <DataMember()> _
    Public Property RootRecordId() As Integer
        Get
            Return _RootRecordId
        End Get
        Set(ByVal value As Integer)
            _RootRecordId = value
        End Set
    End Property

#End Region
End Class
#End Region
