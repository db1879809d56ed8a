' Abstract base for filters that hold a list of contacts. It gives each instance an empty list,
' produces no query text of its own, and Clear empties the list in place.
Imports GartaNia.Fundamentals.Model.AddressBook

Namespace Model.SearchFilter
Public MustInherit Class SearchFilterContact
    Inherits SearchFilterItem

    Friend Sub New(ByVal provider As Model.Provider)
        MyBase.New(provider)

        ' Assigned through the property, so every subclass starts with a non-Nothing empty list.
        Me.ContactList = (New GartaNiaObjectList(Of Contact))
    End Sub

    Private _ContactList As GartaNiaObjectList(Of Contact)
    Public Property ContactList() As GartaNiaObjectList(Of Contact)
        Get
            Return _ContactList
        End Get
        Set(ByVal value As GartaNiaObjectList(Of Contact))
            _ContactList = value
        End Set
    End Property

#Region "Filter"

    Public Overrides ReadOnly Property ToFilter(ByVal skipXFilter As Boolean, ByVal noiseWords As List(Of String)) As String
        Get
            Return String.Empty
        End Get
    End Property
#End Region

#Region "Fundamentals"
    Public Overrides Sub Clear()
        ' Checked for Nothing because the ContactList setter accepts it.
        If Me.ContactList IsNot Nothing Then Me.ContactList.Clear()

    End Sub
#End Region
End Class
End Namespace
