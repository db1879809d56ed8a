' Passes agenda note save, delete and load-by-parent calls to the web service through Execute.
' Notes are serialized to XML on save, and a list is parsed from the reply XML on load.
Imports GartaNia.Fundamentals.Model.Providers.WebService
Imports GartaNia.Fundamentals.Model.Providers

Namespace Model.Providers.Webservice.Agenda
    Public Class AgendaNote
        Inherits GartaNia.Fundamentals.Model.Providers.Agenda.AgendaNote

        Public Sub New(ByVal provider As GartaNia.Fundamentals.Model.Providers.WebService.Provider)
            MyBase.New(provider)
        End Sub

#Region "Private properties"

        Private ReadOnly Property WebServiceProvider() As GartaNia.Fundamentals.Model.Providers.WebService.Provider
            Get
                Return Me.Provider
            End Get
        End Property

#End Region

        Public Overrides Function Save(AgendaNote As GartaNia.Fundamentals.Model.Agenda.AgendaNote) As Integer
            Dim request As New Provider.Request()
            ' The parameter keys here, AgendaNote and AgendaNoteId, start with a capital letter,
            ' unlike the lower-case-first keys in the other methods of this document.
            request.Parameters.Add("AgendaNote", AgendaNote.ToXmlString())

            ' The reply text is converted to the Integer result implicitly on return, so
            ' non-numeric text throws InvalidCastException.
            Return WebServiceProvider.Execute(Enums.Job.AgendaNoteSave, request).ToString()
        End Function

        Public Overrides Sub Delete(AgendaNoteId As Integer)
            Dim request As New Provider.Request()
            request.Parameters.Add("AgendaNoteId", AgendaNoteId)

            WebServiceProvider.Execute(Enums.Job.AgendaNoteDelete, request)
        End Sub

        Public Overrides Function LoadByParent(parentId As Integer, parentType As Enums.NodeType) As Model.GartaNiaObjectList(Of Model.Agenda.AgendaNote)
            Dim request As New Provider.Request()
            request.Parameters.Add("parentId", parentId)
            ' Unlike SaveStatus, parentType is added without CInt, so the request receives the
            ' enum value itself. Together with parentId it names the node whose notes are loaded.
            request.Parameters.Add("parentType", parentType)
            Dim response As Provider.Response = WebServiceProvider.Execute(Enums.Job.AgendaNoteLoadByParentId, request)

            ' A null reply returns Nothing. Otherwise the parsed list is returned directly, with
            ' no intermediate variable.
            If response.ServerReturnedNull Then Return Nothing
            Return GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Agenda.AgendaNote).FromXmlString(Me.Provider.AgendaNote, response.ToString)

        End Function

    End Class
End Namespace
