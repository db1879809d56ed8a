' Abstract store for workflow system events with three members to implement, delete, save and load
' all; XML elements become model objects through the model type's own FromXml.
Imports GartaNia.Fundamentals.Model.Workflow

Namespace Model.Providers

    Public MustInherit Class SystemEvent
        Inherits ProviderBase(Of GartaNia.Fundamentals.Model.Workflow.SystemEvent)

        Public MustOverride Sub Delete(id As Integer)
        Public MustOverride Function Save(systemEvent As GartaNia.Fundamentals.Model.Workflow.SystemEvent) As Integer
        Public MustOverride Function LoadAll() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Workflow.SystemEvent)

        ''' <summary>
        ''' Being MustInherit, this class is built only through a subclass constructor that forwards
        ''' its provider here.
        ''' </summary>
        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As GartaNia.Fundamentals.Model.Workflow.SystemEvent
            Return GartaNia.Fundamentals.Model.Workflow.SystemEvent.FromXml(Me.Provider, currentElement)
        End Function

    End Class

End Namespace
