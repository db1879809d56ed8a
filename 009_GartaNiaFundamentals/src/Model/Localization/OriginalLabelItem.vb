' Builds a label item of the original kind. In either constructor, the item registers itself in
' the given Label through the label's indexer, keyed by the language's Languages value.
Namespace Model.Localization
  Public Class OriginalLabelItem
    Inherits LabelItem

#Region "Methods"
    Friend Sub New(provider As Provider, label As Label, language As Language)
      MyBase.New(provider, label, language)
      TypeLabelItem = enTypeLabelItem.OriginalType

      ' Runs after the base constructor and the type assignment, so the label receives an item
      ' that is already initialised.
      label(language.cpb) = Me
    End Sub

    Friend Sub New(provider As Provider, label As Label, language As Language, text As String)
      MyBase.New(provider, label, language, text)

      label(language.cpb) = Me
    End Sub

    Public Shared Function Create(provider As Provider, label As Label, language As Language, text As String) As OriginalLabelItem
      If provider Is Nothing Then Throw New ArgumentNullException("provider")

      Return New OriginalLabelItem(provider, label, language, text)
    End Function

    Public Shared Function Create(provider As Provider, label As Label, language As Language) As OriginalLabelItem
      If provider Is Nothing Then Throw New ArgumentNullException("provider")

      Return New OriginalLabelItem(provider, label, language)
    End Function
#End Region
  End Class
End Namespace
