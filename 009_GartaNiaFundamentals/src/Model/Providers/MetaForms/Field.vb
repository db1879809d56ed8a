' Abstract provider for form fields. Subclasses load fields by id, type, form, id or name list and
' special purpose, report usage, check names, delete, and create predefined field sets. The
' constructor is Friend, so only types in the same assembly, or assemblies granted access, can
' derive from it. XML elements become Field models through the model's FromXml, with this provider
' passed along.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Enums.Designer
Imports GartaNia.Fundamentals.Model.MetaForms
Imports System.Xml

Namespace Model.Providers.MetaForms

  Public MustInherit Class Field
    Inherits ProviderBase(Of GartaNia.Fundamentals.Model.MetaForms.Field)

#Region " Constructor(s) "

    Friend Sub New(provider As Provider)
      MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' Named in full because the simple name Field inside this class binds to the provider class,
    ''' not the model.
    ''' </summary>
    Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As GartaNia.Fundamentals.Model.MetaForms.Field
      Return GartaNia.Fundamentals.Model.MetaForms.Field.FromXml(Provider, currentElement)
    End Function

#End Region ' Constructor(s)

    Public MustOverride Function Save(field As GartaNia.Fundamentals.Model.MetaForms.Field) As Integer
    Public MustOverride Function LoadByFieldId(fieldId As Integer) As GartaNia.Fundamentals.Model.MetaForms.Field
    Public MustOverride Function LoadByType(type As BaseFieldType, includeOutlook As Boolean) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MetaForms.Field)
    Public MustOverride Function LoadOutlookFields() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MetaForms.Field)
    Public MustOverride Function LoadByFormId(formId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MetaForms.Field)
    Public MustOverride Function LoadAll() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MetaForms.Field)
    Public MustOverride Function LoadAllNumeric() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MetaForms.Field)
    ''' <summary>
    ''' InUse answers with a Boolean. IsUsedOnForms, declared next, returns an Integer array for the
    ''' same field id instead.
    ''' </summary>
    Public MustOverride Function InUse(fieldId As Integer) As Boolean
    Public MustOverride Function IsUsedOnForms(fieldId As Integer) As Integer()
    ''' <summary>
    ''' Takes a field name rather than an id, together with a value id, and returns the text for
    ''' that value as a String.
    ''' </summary>
    Public MustOverride Function LoadTextFromValue(name As String, valueId As Integer) As String
    Public MustOverride Function CheckName(fieldId As Integer, name As String, type As BaseFieldType) As Boolean
    Public MustOverride Sub Delete(fieldId As Integer)
    ''' <summary>
    ''' The id list here and the name list in LoadByNameList each arrive as one String, so their
    ''' delimiter format is agreed between callers and the implementing subclass.
    ''' </summary>
    Public MustOverride Function LoadByIdList(fieldIdList As String) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MetaForms.Field)
    Public MustOverride Function LoadByNameList(fieldNameList As String) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MetaForms.Field)
    ''' <summary>
    ''' LoadResponsibleFormFieldId returns only the Integer id, while LoadResponsibleField returns
    ''' the whole Field model.
    ''' </summary>
    Public MustOverride Function LoadResponsibleFormFieldId() As Integer
    Public MustOverride Function LoadResponsibleField() As GartaNia.Fundamentals.Model.MetaForms.Field
    Public MustOverride Function LoadAllForSearch(type As BaseFieldType) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MetaForms.Field)
    Public MustOverride Function LoadForArchiving(usage As ArchivingFieldUsage) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MetaForms.Field)
    Public MustOverride Function IsLastCompanyPicker(fieldId As Integer) As Boolean
    Public MustOverride Function LoadMirrorField() As GartaNia.Fundamentals.Model.MetaForms.Field
    ''' <summary>
    ''' Takes a list of names as one String and returns an Integer count for each name, keyed by
    ''' that name.
    ''' </summary>
    Public MustOverride Function LoadItemsCountByFieldNameList(nameList As String) As GartaNiaDictionary(Of String, Integer)
    ''' <summary>
    ''' These three Create subs take no input and return nothing, so what they create is fixed
    ''' entirely by the implementation.
    ''' </summary>
    Public MustOverride Sub CreateStateArchiveFields()
    Public MustOverride Sub CreateInvoiceFields()
    Public MustOverride Sub CreateMailroomFields()
    Public MustOverride Function LoadFieldsForDocumentDistribution() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MetaForms.Field)
    ''' <summary>
    ''' Applies one IncludeUsersType value, identified by a user picker name, across all forms.
    ''' </summary>
    Public MustOverride Sub UP_ApplyIncludeUsersToAllMetaforms(userPickerName As String, includeUsersValue As IncludeUsersType)

  End Class

End Namespace
