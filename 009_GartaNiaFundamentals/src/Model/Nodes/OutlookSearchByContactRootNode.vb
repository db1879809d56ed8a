' Outlook contact-search root node, with a Search helper that checks the text against the loaded
' DtSearch validation rules before forwarding it to provider.NodeBase.OutlookSearchByContact.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Interfaces
Imports GartaNia.Fundamentals.Exceptions
Imports GartaNia.Fundamentals.Model.DtSearch
Imports GartaNia.Fundamentals.SharedMethods

Namespace Model.Nodes
    Public Class OutlookSearchByContactRootNode
        Inherits OutlookBase
        Friend Sub New(ByVal provider As Provider)
            MyBase.New(provider)
            Me.NodeType = NodeType.SearchByContactRoot
        End Sub
        Public Shared Function Create(ByVal provider As Provider) As OutlookSearchByContactRootNode
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return New OutlookSearchByContactRootNode(provider)
        End Function


        Public Shared Function Search(ByVal provider As Provider, ByVal searchText As String, ByVal partId As Integer, ByRef errorMessage As String,
                                      Optional ByVal skipFuzzinessSearch As Boolean = False) As NodeBase
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            ' Rules are checked in list order and the first failing one wins: its ErrorMessage
            ' goes into errorMessage and Nothing is returned without searching. For example, if
            ' the second of three rules fails, the third is never checked. If LoadAll returns
            ' Nothing, the search runs without validation. On success errorMessage is left
            ' untouched.
            Dim dtSearchValidationRules As GartaNiaObjectList(Of DtSearchQueryValidationRule) = DtSearchQueryValidationRule.LoadAll(provider)
            If dtSearchValidationRules IsNot Nothing Then
                For Each rule As DtSearchQueryValidationRule In dtSearchValidationRules
                    If rule.Validate(searchText) = False Then
                        errorMessage = rule.ErrorMessage
                        Return Nothing
                    End If
                Next
            End If
            ' The third argument is fixed to an empty string, while partId and skipFuzzinessSearch
            ' are passed as the caller gave them.
            Return provider.NodeBase.OutlookSearchByContact(searchText, partId, "", skipFuzzinessSearch)
        End Function

        Public Overrides ReadOnly Property Image() As GartaNia.Fundamentals.Enums.Images
            Get
                Return Images.Unknown
            End Get
        End Property

    End Class
End Namespace
