' Abstract contract for persisting custom time periods. Subclasses implement loading all items,
' one by id or one by name, and also saving, deleting and a name check. XML conversion is
' delegated to the model's shared FromXml with the inherited Provider.
Imports GartaNia.Fundamentals.Model

Namespace Model.Providers
    ''' <summary>
    ''' Contract for custom time periods.
    ''' </summary>
    Public MustInherit Class CustomTimePeriod
        Inherits ProviderBase(Of Model.CustomTimePeriod)

        Public MustOverride Function LoadAll(loadOnlyEnabledItems As Boolean) As Model.GartaNiaObjectList(Of Model.CustomTimePeriod)
        ''' <summary>
        ''' Save and Delete both return an Integer, and each implementation sets what that number
        ''' means.
        ''' </summary>
        Public MustOverride Function Save(customTimePeriod As Model.CustomTimePeriod) As Integer
        Public MustOverride Function Delete(customTimePeriodId As Integer) As Integer
        ''' <summary>
        ''' LoadByName and CheckName both work on the name alone, with no id argument.
        ''' </summary>
        Public MustOverride Function LoadByName(name As String) As Model.CustomTimePeriod
        Public MustOverride Function LoadById(ByVal id As Integer) As Model.CustomTimePeriod
        Public MustOverride Function CheckName(ByVal name As String) As Boolean

        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' The parsing rules live in the model type, and this override only supplies the provider.
        ''' </summary>
        Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As Model.CustomTimePeriod
            Return Model.CustomTimePeriod.FromXml(Provider, currentElement)
        End Function
    End Class
End Namespace
