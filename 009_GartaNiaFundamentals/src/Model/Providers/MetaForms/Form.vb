' Abstract provider for forms. Subclasses load forms by id, type, kind, parent, main form, name,
' version or rule, save and delete them, manage defaults and attachments between forms, and
' refresh a form in place. Several list loads take the model's own SortType to order results. The
' Friend constructor limits subclasses to this assembly or those granted access, and XML elements
' become Form models through the model's FromXml.
Imports GartaNia.Fundamentals.Enums.Designer
Imports GartaNia.Fundamentals.Model.MetaForms
Imports System.Xml

Namespace Model.Providers.MetaForms

  Public MustInherit Class Form
    Inherits ProviderBase(Of GartaNia.Fundamentals.Model.MetaForms.Form)

#Region " Constructor(s) "

    Friend Sub New(provider As Provider)
      MyBase.New(provider)
    End Sub

    Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As GartaNia.Fundamentals.Model.MetaForms.Form
      Return GartaNia.Fundamentals.Model.MetaForms.Form.FromXml(Provider, currentElement)
    End Function

#End Region ' Constructor(s)

    Public MustOverride Function LoadByFormId(formId As Integer) As GartaNia.Fundamentals.Model.MetaForms.Form
    Public MustOverride Function LoadByType(type As FormType, sortType As GartaNia.Fundamentals.Model.MetaForms.Form.SortType) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MetaForms.Form)
    Public MustOverride Function LoadByTypeWithTitle(type As FormType, sortType As GartaNia.Fundamentals.Model.MetaForms.Form.SortType) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MetaForms.Form)
    Public MustOverride Function LoadByTypeAndKind(type As FormType, formKind As FormKind, sortType As GartaNia.Fundamentals.Model.MetaForms.Form.SortType) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MetaForms.Form)
    ''' <summary>
    ''' A Sub that takes the form and returns nothing, so any reloaded data can reach the caller
    ''' only through that same instance.
    ''' </summary>
    Public MustOverride Sub Reload(form As GartaNia.Fundamentals.Model.MetaForms.Form)
    Public MustOverride Function Save(Form As GartaNia.Fundamentals.Model.MetaForms.Form) As Integer
    Public MustOverride Function InUse(formId As Integer) As Boolean
    Public MustOverride Sub Delete(formId As Integer)
    Public MustOverride Function CheckName(id As Integer, name As String, type As FormType) As Boolean
    Public MustOverride Function LoadByParentId(parentId As Integer, sortType As GartaNia.Fundamentals.Model.MetaForms.Form.SortType) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MetaForms.Form)
    Public MustOverride Sub SetFormAsStarted(formId As Integer)
    Public MustOverride Function LoadByMainFormId(mainFormId As Integer, sortType As GartaNia.Fundamentals.Model.MetaForms.Form.SortType) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MetaForms.Form)
    ''' <summary>
    ''' ExistUserForm and LoadUserForm take the same FormKind: the first gives a Boolean check, the
    ''' second gives the form itself.
    ''' </summary>
    Public MustOverride Function ExistUserForm(formKind As FormKind) As Boolean
    Public MustOverride Function LoadUserForm(formKind As FormKind) As GartaNia.Fundamentals.Model.MetaForms.Form
    ''' <summary>
    ''' Needs both the form id and a version id to choose which form data is loaded.
    ''' </summary>
    Public MustOverride Function LoadByFormIdVersionId(formId As Integer, versionId As Integer) As GartaNia.Fundamentals.Model.MetaForms.Form
    Public MustOverride Function LoadAllNewDesign() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MetaForms.Form)
    Public MustOverride Sub UpdateFormFieldUsage(formId As Integer)
    ''' <summary>
    ''' Virtual contacts have their own default setter and loader, separate from SetFormAsDefault
    ''' and LoadDefault.
    ''' </summary>
    Public MustOverride Sub SetFormAsDefaultForVirtualContact(formId As Integer)
    Public MustOverride Function LoadDefaultForVirtualContact() As GartaNia.Fundamentals.Model.MetaForms.Form
    ''' <summary>
    ''' Defaults are keyed by form type and kind together, so LoadDefault must be given the same
    ''' pair used here.
    ''' </summary>
    Public MustOverride Sub SetFormAsDefault(formId As Integer, type As FormType, formKind As FormKind)
    Public MustOverride Function LoadDefault(type As FormType, formKind As FormKind) As GartaNia.Fundamentals.Model.MetaForms.Form
    Public MustOverride Function LoadAttachedForms(formId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MetaForms.Form)
    ''' <summary>
    ''' Replaces attachments from one String of ids. AttachForm and DetachForm instead change a
    ''' single form id and attached form id pair, and CanAttachForm takes that same pair.
    ''' </summary>
    Public MustOverride Sub UpdateAttachedForms(formId As Integer, attachedFormIds As String)
    Public MustOverride Sub AttachForm(formId As Integer, attachedFormId As Integer)
    Public MustOverride Sub DetachForm(formId As Integer, attachedFormId As Integer)
    Public MustOverride Function CanAttachForm(formId As Integer, attachedFormId As Integer) As Boolean
    ''' <summary>
    ''' The name lookup also takes a FormType, so the same name is looked up separately for each
    ''' type.
    ''' </summary>
    Public MustOverride Function LoadByName(type As FormType, name As String) As GartaNia.Fundamentals.Model.MetaForms.Form
    Public MustOverride Function LoadByRuntimeMFRuleId(ruleId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MetaForms.Form)

  End Class

End Namespace
