' Abstract store for web password reset records, loadable by id, by a string token or all at once,
' and saved or deleted by subclasses; XML elements are parsed by the model class through its
' shared FromXml.
Imports GartaNia.Fundamentals.Model.Web
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Folder
Imports GartaNia.Fundamentals.Model.WFForm
Imports GartaNia.Fundamentals.Model.Workflow
Imports GartaNia.Fundamentals.Model.Providers

Namespace Model.Providers.Web

    Public MustInherit Class WebPasswordReset
        Inherits ProviderBase(Of GartaNia.Fundamentals.Model.Web.WebPasswordReset)

        Public MustOverride Sub Delete(webPasswordResetId As Integer)
        Public MustOverride Function Save(webPasswordReset As GartaNia.Fundamentals.Model.Web.WebPasswordReset) As Integer
        Public MustOverride Function LoadById(webPasswordResetId As Integer) As GartaNia.Fundamentals.Model.Web.WebPasswordReset
        ''' <summary>
        ''' Lookup by token is the one member here keyed by a String rather than an Integer id.
        ''' </summary>
        Public MustOverride Function LoadByToken(token As String) As GartaNia.Fundamentals.Model.Web.WebPasswordReset
        Public MustOverride Function LoadAll() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebPasswordReset)

        ''' <summary>
        ''' Constructed only by a subclass, since the class is MustInherit.
        ''' </summary>
        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As GartaNia.Fundamentals.Model.Web.WebPasswordReset
            Return GartaNia.Fundamentals.Model.Web.WebPasswordReset.FromXml(Me.Provider, currentElement)
        End Function
    End Class

End Namespace
