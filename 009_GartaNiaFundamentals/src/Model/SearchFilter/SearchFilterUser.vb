' Abstract base for search filters that select by a list of users. It keeps that list in a
' protected field, so subclasses can serialize it and replace it directly. Each subclass overrides
' ToFilter and passes UserList with its own field name to shared conversion helpers.
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Users

Namespace Model.SearchFilter

  Public MustInherit Class SearchFilterUser
    Inherits SearchFilterItem
    ''' <summary>
    ''' The list starts empty, but the setter or a subclass can set it to Nothing, so direct readers
    ''' test for Nothing.
    ''' </summary>
    Protected _UserList As New GartaNiaObjectList(Of User)

#Region " Constructors "

    ''' +++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    ''' <summary>
    ''' Constructor for internal use
    ''' </summary>
    ''' +++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Friend Sub New(ByVal provider As Fundamentals.Model.Provider)
      MyBase.New(provider)
    End Sub

#End Region

#Region " Properties "

    Public Property UserList() As GartaNiaObjectList(Of User)
      Get
        ' The getter substitutes a new empty list for Nothing, so callers of UserList always
        ' receive a list.
        If _UserList Is Nothing Then _UserList = New GartaNiaObjectList(Of User)
        Return _UserList
      End Get
      Set(ByVal Value As GartaNiaObjectList(Of User))
        _UserList = Value
      End Set
    End Property

#End Region

#Region " ToFilter and ToUser Filter "

    ''' +++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    ''' <summary>
    ''' Get the string filter representation for the filter
    ''' </summary>
    ''' +++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Public Overrides ReadOnly Property ToFilter(ByVal skipXFilter As Boolean, ByVal noiseWords As List(Of String)) As String
      Get
        ' This is the fallback for the base class. It yields no clause and ignores both
        ' parameters.
        Return String.Empty
      End Get
    End Property

#End Region

    Public Overrides Sub Clear()
      If Not _UserList Is Nothing Then _UserList.Clear()
    End Sub

  End Class

End Namespace
