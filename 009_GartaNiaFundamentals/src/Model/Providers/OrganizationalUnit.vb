Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model

Namespace Model.Providers

    ''' <summary>
    ''' Contract for organisational units: root creation, name checks, CRUD, moves, sorting and
    ''' indexing queries.
    ''' </summary>
    Public MustInherit Class OrganizationalUnit
        Inherits ProviderBase(Of GartaNia.Fundamentals.Model.OrganizationalUnit)

#Region " Constructors "

        Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

#End Region

#Region " Public "

        ''' <summary>
        ''' Returns an Integer. LoadRoot is the separate call that returns the root as an object.
        ''' </summary>
        Public MustOverride Function CreateRoot() As Integer
        ''' <summary>
        ''' candidateName is ByRef, so the implementation can write a proposed name back into the
        ''' caller's variable, in addition to the String it returns. copyPrompt exists only in this
        ''' variant.
        ''' </summary>
        Public MustOverride Function CheckName(ByVal id As Integer, ByVal parentId As Integer, ByVal nodeType As NodeType, ByVal parentType As NodeType, ByVal name As String, ByVal extension As String, ByVal copyPrompt As String, ByRef candidateName As String, relativePath As String) As String
        ''' <summary>
        ''' This variant replaces copyPrompt with a CheckNameActionType. candidateName is still
        ''' ByRef.
        ''' </summary>
        Public MustOverride Function CheckNameLikeInWindows(ByVal id As Integer, ByVal parentId As Integer, ByVal nodeType As NodeType, ByVal parentType As NodeType, ByVal name As String, ByVal extension As String, ByRef candidateName As String, relativePath As String, ByVal checkNameAction As CheckNameActionType) As String
        Public MustOverride Sub Delete(ByVal organizationalUnitId As Integer)
        Public MustOverride Function InUse(ByVal organizationalUnitId As Integer) As Boolean
        ''' <summary>
        ''' logAction has no default here, unlike OUFolder.LoadById, so every caller must choose.
        ''' </summary>
        Public MustOverride Function LoadById(ByVal organizationalUnitId As Integer, ByVal logAction As Boolean) As GartaNia.Fundamentals.Model.OrganizationalUnit
        Public MustOverride Function LoadRoot() As GartaNia.Fundamentals.Model.OrganizationalUnit
        ''' <summary>
        ''' Unlike OUFolder.Move, this takes no destination node type.
        ''' </summary>
        Public MustOverride Sub Move(ByVal organizationalUnitId As Integer, ByVal moveToId As Integer, Optional ByVal logEntryData As String = "")
        Public MustOverride Function Save(ByVal organizationalUnit As GartaNia.Fundamentals.Model.OrganizationalUnit) As Integer
        ''' <summary>
        ''' tableId is a plain Integer here, not the TableId enum used elsewhere.
        ''' </summary>
        Public MustOverride Function IsNeedsIndexing(ByVal tableId As Integer, ByVal recordId As Integer) As Boolean
        Public MustOverride Function SearchByTitle(ByVal searchString As String) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.OrganizationalUnit)
        Public MustOverride Function CreateLinkToDNO(ByVal OUId As Integer, ByVal action As TypeDNOShortcutAction) As String
        ''' <summary>
        ''' LoadLevel returns one level of children. SaveSorting takes such a list back and returns
        ''' a Boolean.
        ''' </summary>
        Public MustOverride Function LoadLevel(ByVal ParentId As Integer, ByVal useDefaultsorting As Boolean) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.OrganizationalUnit)
        Public MustOverride Function SaveSorting(ByVal items As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.OrganizationalUnit)) As Boolean
        Public MustOverride Function IsParentDiscarded(ByVal id As Integer, ByVal nodeType As NodeType) As Boolean

        ''' <summary>
        ''' Rebuilds a unit from XML through the model's factory, passing this object's Provider
        ''' along.
        ''' </summary>
        Public Overrides Function FromXml(ByVal currentElement As System.Xml.XmlElement) As GartaNia.Fundamentals.Model.OrganizationalUnit
            Return GartaNia.Fundamentals.Model.OrganizationalUnit.FromXml(Me.Provider, currentElement)
        End Function

#End Region

    End Class

End Namespace
