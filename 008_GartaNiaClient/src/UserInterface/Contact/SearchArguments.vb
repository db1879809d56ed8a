' The arguments of an address book search, written from their uses in this part.
Imports GartaNia.Fundamentals.Enums

Namespace UserInterface.Contact

    ''' <summary>
    ''' What an address book search looks for: the table, the text, the contact type, the stored
    ''' search and filter, the e-mails and phone numbers, and the picture of its tree node.
    ''' </summary>
    Public Class SearchArguments

        Public Sub New(tableId As TableId, searchFor As String, contactTypeId As Integer, nodeText As String, parent As Object,
                       searchPreferences As Fundamentals.Model.Preferences.AddressBookSearchUserPreferences,
                       searchFilter As Fundamentals.Model.SearchFilter.SearchFilter,
                       lookForEmails As ArrayList, lookForPhones As ArrayList, image As Image)
            Me.TableId = tableId
            Me.SearchFor = searchFor
            Me.ContactTypeId = contactTypeId
            Me.NodeText = nodeText
            Me.Parent = parent
            Me.SearchPreferences = searchPreferences
            Me.SearchFilter = searchFilter
            Me.LookForEmails = lookForEmails
            Me.LookForPhones = lookForPhones
            Me.Image = image
            If searchPreferences IsNot Nothing Then
                ColumnView = searchPreferences.ColumnView
            End If
        End Sub

        Public Property TableId As TableId
        Public Property SearchFor As String
        Public Property ContactTypeId As Integer
        Public Property NodeText As String
        Public Property Parent As Object
        Public Property SearchPreferences As Fundamentals.Model.Preferences.AddressBookSearchUserPreferences
        Public Property SearchFilter As Fundamentals.Model.SearchFilter.SearchFilter
        Public Property LookForEmails As ArrayList
        Public Property LookForPhones As ArrayList
        Public Property Image As Image
        ''' <summary>The column view of the result list (a Model.AddressBook.ColumnView value).</summary>
        Public Property ColumnView As Integer

        ''' <summary>
        ''' The same search: same table, contact type and text (the text without regard to case).
        ''' </summary>
        Public Overrides Function Equals(obj As Object) As Boolean
            Dim other As SearchArguments = TryCast(obj, SearchArguments)
            If other Is Nothing Then Return False
            Return TableId = other.TableId AndAlso ContactTypeId = other.ContactTypeId AndAlso
                String.Equals(If(SearchFor, String.Empty), If(other.SearchFor, String.Empty), StringComparison.OrdinalIgnoreCase)
        End Function

        Public Overrides Function GetHashCode() As Integer
            Return TableId.GetHashCode() Xor ContactTypeId.GetHashCode() Xor If(SearchFor, String.Empty).ToLowerInvariant().GetHashCode()
        End Function

        ''' <summary>
        ''' The text of the search's tree node: the searched text, and the node text it searched in.
        ''' </summary>
        Public Function ToStringShortInfo(format As String) As String
            If String.IsNullOrEmpty(NodeText) Then
                Return If(SearchFor, String.Empty)
            End If
            Return String.Format(If(String.IsNullOrEmpty(format), "{0} ({1})", format), SearchFor, NodeText)
        End Function

    End Class

End Namespace
