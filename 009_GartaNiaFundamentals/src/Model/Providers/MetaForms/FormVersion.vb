' Abstract provider for form versions. Subclasses list the versions of a form, load one by id,
' refresh a form's version list, remove history or old designer versions, and roll a form back to
' a version. XML conversion uses the model's FromXml.
Imports GartaNia.Fundamentals.Model.MetaForms
Imports System.Xml

Namespace Model.Providers.MetaForms

  Public MustInherit Class FormVersion
    Inherits ProviderBase(Of GartaNia.Fundamentals.Model.MetaForms.FormVersion)

#Region " Constructor(s) "

    Friend Sub New(provider As Provider)
      MyBase.New(provider)
    End Sub

    Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As GartaNia.Fundamentals.Model.MetaForms.FormVersion
      Return GartaNia.Fundamentals.Model.MetaForms.FormVersion.FromXml(Provider, currentElement)
    End Function

#End Region ' Constructor(s)

    Public MustOverride Function LoadByFormId(formId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MetaForms.FormVersion)
    Public MustOverride Function LoadById(formVersionId As Integer) As GartaNia.Fundamentals.Model.MetaForms.FormVersion
    ''' <summary>
    ''' Takes a Form and returns nothing, so the refreshed list reaches the caller through that form
    ''' object.
    ''' </summary>
    Public MustOverride Sub ReloadVersionList(form As GartaNia.Fundamentals.Model.MetaForms.Form)
    Public MustOverride Sub RemoveHistory(formId As Integer)
    Public MustOverride Sub RemoveOldDesignerVersions(formId As Integer)
    ''' <summary>
    ''' Needs both the form id and the target version id.
    ''' </summary>
    Public MustOverride Sub RollbackVersion(formId As Integer, versionId As Integer)


  End Class

End Namespace
