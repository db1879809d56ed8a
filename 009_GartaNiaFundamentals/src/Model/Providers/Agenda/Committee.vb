' Abstract data-access contract for committees, covering loading, saving, deleting and renaming,
' plus external republishing by year. XML parsing is concrete and delegates to the model type's
' shared FromXml with this provider.
Imports GartaNia.Fundamentals.Model.Agenda
Imports System.Xml

Namespace Model.Providers.Agenda

    Public MustInherit Class Committee
        Inherits ProviderBase(Of GartaNia.Fundamentals.Model.Agenda.Committee)

        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Overrides Function FromXml(ByVal currentElement As XmlElement) As GartaNia.Fundamentals.Model.Agenda.Committee
            Return GartaNia.Fundamentals.Model.Agenda.Committee.FromXml(Me.Provider, currentElement)
        End Function

        Public MustOverride Function LoadById(ByVal id As Integer) As GartaNia.Fundamentals.Model.Agenda.Committee
        Public MustOverride Function LoadAll() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Agenda.Committee)
        Public MustOverride Function LoadAllAllowed() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Agenda.Committee)
        Public MustOverride Function Save(ByVal committee As GartaNia.Fundamentals.Model.Agenda.Committee) As Integer
        Public MustOverride Sub Delete(ByVal id As Integer)
        ''' <summary>
        ''' The name check takes the name first and then the id, the reverse of AgendaFunction's
        ''' CheckName, so callers must match the arguments by position with care.
        ''' </summary>
        Public MustOverride Function CheckName(ByVal name As String, ByVal id As Integer) As Boolean
        Public MustOverride Sub UpdateName(ByVal id As Integer, ByVal name As String)
        ''' <summary>
        ''' Each external-publishing member takes a year, so it works on one committee and year at a
        ''' time. GenerateAndSaveExternalHtmlFile takes the Committee object and a current date and
        ''' time supplied by the caller, rather than an id.
        ''' </summary>
        Public MustOverride Sub RepublishExternally(ByVal id As Integer, ByVal year As Integer)
        Public MustOverride Sub RecreateExternalFoldersStructure(ByVal id As Integer, ByVal year As Integer)
        Public MustOverride Sub GenerateAndSaveExternalHtmlFile(ByVal committee As GartaNia.Fundamentals.Model.Agenda.Committee, ByVal year As Integer, ByVal currentDateTime As Date)

    End Class

End Namespace
