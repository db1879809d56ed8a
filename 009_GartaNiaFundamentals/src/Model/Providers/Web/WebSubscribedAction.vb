' Abstract store for subscribed web actions: subclasses implement delete, load by id, save and a
' parameterless load of available actions, and FromXml hands parsing to the model class.
Imports GartaNia.Fundamentals.Model.Web
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Part
Imports GartaNia.Fundamentals.Model.Folder
Imports GartaNia.Fundamentals.Model.Providers

Namespace Model.Providers.Web

    Public MustInherit Class WebSubscribedAction
        Inherits ProviderBase(Of GartaNia.Fundamentals.Model.Web.WebSubscribedAction)

        Public MustOverride Sub Delete(webSubscribedActionId As Integer)
        Public MustOverride Function LoadById(webSubscribedActionId As Integer) As GartaNia.Fundamentals.Model.Web.WebSubscribedAction
        Public MustOverride Function Save(webSubscribedAction As GartaNia.Fundamentals.Model.Web.WebSubscribedAction) As Integer
        ''' <summary>
        ''' LoadAvailable takes no arguments, so the selection of available actions lives wholly in
        ''' the implementation.
        ''' </summary>
        Public MustOverride Function LoadAvailable() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Web.WebSubscribedAction)

        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' Passes Me.Provider with the element to the model type's shared parser.
        ''' </summary>
        Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As GartaNia.Fundamentals.Model.Web.WebSubscribedAction
            Return GartaNia.Fundamentals.Model.Web.WebSubscribedAction.FromXml(Me.Provider, currentElement)
        End Function
    End Class

End Namespace
