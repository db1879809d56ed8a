' Abstract data-access contract for agenda function records, covering create, read, update and
' delete plus usage and name checks. It fixes the node type reported through the base class to
' NodeType.AgendaFunction. XML parsing goes through the model type's shared FromXml with this
' provider.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Agenda
Imports System.Xml

Namespace Model.Providers.Agenda

    Public MustInherit Class AgendaFunction
        Inherits ProviderBase(Of GartaNia.Fundamentals.Model.Agenda.AgendaFunction)

        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' Reports NodeType.AgendaFunction for this provider type unless a subclass overrides it
        ''' again.
        ''' </summary>
        Public Overrides ReadOnly Property NodeType As NodeType
            Get
                Return NodeType.AgendaFunction
            End Get
        End Property

        Public Overrides Function FromXml(ByVal currentElement As XmlElement) As GartaNia.Fundamentals.Model.Agenda.AgendaFunction
            Return GartaNia.Fundamentals.Model.Agenda.AgendaFunction.FromXml(Me.Provider, currentElement)
        End Function

        Public MustOverride Function LoadAll() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Agenda.AgendaFunction)
        Public MustOverride Function LoadById(ByVal functionId As Integer) As GartaNia.Fundamentals.Model.Agenda.AgendaFunction
        Public MustOverride Function Save(ByVal agendaFunction As GartaNia.Fundamentals.Model.Agenda.AgendaFunction) As Integer
        Public MustOverride Sub Delete(ByVal functionId As Integer)
        Public MustOverride Function InUse(ByVal functionId As Integer) As Boolean
        ''' <summary>
        ''' The parameter order here is id then name, the reverse of CheckName on the Committee and
        ''' Folder providers, so callers must not swap the arguments.
        ''' </summary>
        Public MustOverride Function CheckName(functionId As Integer, name As String) As Boolean

    End Class

End Namespace
