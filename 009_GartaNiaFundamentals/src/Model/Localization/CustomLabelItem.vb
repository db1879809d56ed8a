' A LabelItem that marks itself as the custom variant and attaches itself to its Label when
' constructed. Both constructors set TypeLabelItem to CustomType and store the item in
' label.CustomLabels under language.cpb, so creating the object is enough to register it. The
' shared Create overloads check the provider before building an instance; the Languages overload
' first resolves a Language through the per-provider cache. Delete, DeleteList and LoadByLanguage
' pass straight to provider.CustomLabelItem and, being Shadows, replace the base members only when
' called through this class.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Db

Namespace Model.Localization
    Public Class CustomLabelItem
        Inherits LabelItem


#Region "Create"

#Region "Without Text"
        Friend Sub New(ByVal provider As Provider, label As Label, language As Language)
            MyBase.New(provider, label, language)
            ' let label to know that this is a customLabel
            TypeLabelItem = enTypeLabelItem.CustomType
            label.CustomLabels(language.cpb) = Me
        End Sub
#End Region

#Region "With Text"
        Friend Sub New(ByVal provider As Provider, label As Label, language As Language, text As String)
            MyBase.New(provider, label, language, text)
            ' let label to know that this is a customLabel
            TypeLabelItem = enTypeLabelItem.CustomType
            label.CustomLabels(language.cpb) = Me
        End Sub
#End Region

#End Region

#Region "Delete"
        Public Shared Shadows Sub Delete(ByVal provider As Provider, ByVal labelItemId As Integer)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            provider.CustomLabelItem.Delete(labelItemId)
        End Sub

        Public Shared Shadows Sub DeleteList(ByVal provider As Provider, ByVal labelItemList As GartaNiaObjectList(Of LabelItem))
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            ' A Nothing or empty list returns without calling the provider.
            If (labelItemList Is Nothing) OrElse (labelItemList.Count = 0) Then Return
            provider.CustomLabelItem.DeleteList(labelItemList)
        End Sub
#End Region

#Region "LoadByLanguage"
        Public Shared Shadows Function LoadByLanguage(ByVal provider As Provider, ByVal language As Languages) As GartaNiaObjectList(Of CustomLabelItem)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.CustomLabelItem.LoadByLanguage(language)
        End Function
#End Region

#Region "Create"
        Public Shared Shadows Function Create(ByVal provider As Provider, label As Label, language As Languages, text As String) As CustomLabelItem
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            ' Looks up the Language object for the enum value in the provider's language cache,
            ' then defers to the Language overload.
            Dim language2 As Language = Localization.Language.LanguagesCasheDict(provider)(language)
            Return Create(provider, label, language2, text)
        End Function

        Public Shared Shadows Function Create(ByVal provider As Provider, label As Label, language As Language, text As String) As CustomLabelItem
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return New CustomLabelItem(provider, label, language, text)
        End Function

        Public Shared Shadows Function Create(ByVal provider As Provider, label As Label, language As Language) As CustomLabelItem
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return New CustomLabelItem(provider, label, language)
        End Function

#End Region
    End Class

End Namespace
