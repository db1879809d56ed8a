' Declares the abstract provider for localization labels, which are keyed by an alias String. It
' covers loading all, customized or single labels, three kinds of search, saving and synchronizing
' labels, deleting labels and their customizations at several levels of scope, and usage and name
' checks. XML parsing goes to the model.
Imports GartaNia.Fundamentals.Enums

Namespace Model.Providers.Localization
Public MustInherit Class Label
    Inherits ProviderBase(Of Model.Localization.Label)

    Public MustOverride Function LoadAll() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Localization.Label)
    Public MustOverride Function LoadCustomizedLabels() As GartaNiaObjectList(Of Model.Localization.Label)
    Public MustOverride Function LoadByAlias(ByVal [alias] As String) As GartaNia.Fundamentals.Model.Localization.Label
    ''' <summary>
    ''' This search and SearchByLanguageShowAll take the same parameters; the implementations decide
    ''' how the two differ. searchEntireText is a Boolean flag that travels with the text.
    ''' </summary>
    Public MustOverride Function SearchByLanguageAndText(ByVal searchText As String, ByVal searchEntireText As Boolean, ByVal language As Languages) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Localization.Label)
    Public MustOverride Function SearchByLanguageShowAll(ByVal searchText As String, ByVal searchEntireText As Boolean, ByVal language As Languages) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Localization.Label)
    ''' <summary>
    ''' Searches on alias text alone, with no language and no entire-text flag.
    ''' </summary>
    Public MustOverride Function SearchAlias(ByVal searchText As String) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Localization.Label)

    Public MustOverride Sub SaveAllLabel(ByVal label As Model.Localization.Label)
    ''' <summary>
    ''' Saves by alias and the model's nested enTypeLabel, with no Label object.
    ''' </summary>
    Public MustOverride Sub SaveByAlias(ByVal labelAlias As String, ByVal typeLabel As Model.Localization.Label.enTypeLabel)
    ''' <summary>
    ''' Accepts a whole label list in one call.
    ''' </summary>
    Public MustOverride Sub SynchronizeXMLAndDataBaseLabels(ByVal labelList As GartaNiaObjectList(Of Model.Localization.Label))

    Public MustOverride Sub Delete(ByVal labelAlias As String)
    ''' <summary>
    ''' Removing customizations comes in three scopes: one label, a list of labels for one language,
    ''' or one label for one language.
    ''' </summary>
    Public MustOverride Sub DeleteCustoms(ByVal label As Model.Localization.Label)
    Public MustOverride Sub DeleteCustomsByListAndLanguage(ByVal labelList As GartaNiaObjectList(Of Model.Localization.Label), ByVal language As Languages)
    Public MustOverride Sub DeleteCustomByLabelAndLanguage(ByVal label As Model.Localization.Label, ByVal language As Languages)

    Public MustOverride Function InUse(ByVal labelAlias As String) As Boolean
    ''' <summary>
    ''' Takes only the alias, unlike the CheckName methods elsewhere that also take an id.
    ''' </summary>
    Public MustOverride Function CheckName(ByVal labelAlias As String) As Boolean

    Public Sub New(ByVal provider As Provider)
        MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' Parsing lives in the model's shared FromXml, which receives the Provider reference and the
    ''' element.
    ''' </summary>
    Public Overrides Function FromXml(ByVal currentElement As System.Xml.XmlElement) As Model.Localization.Label
        Return Model.Localization.Label.FromXml(Provider, currentElement)
    End Function
End Class
End Namespace
