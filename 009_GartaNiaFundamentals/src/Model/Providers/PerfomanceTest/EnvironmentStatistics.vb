' Declares the storage contract for environment statistics: saving a snapshot, saving and loading
' system disk data, and tracking which snapshots still have to be sent. GetUnsended returns the
' pending list, MarkAsSended receives their identifiers packed in one string, and
' LoadLastStatistics and GetLatestDateSendReport expose the most recent state.
Imports GartaNia.Fundamentals.Model.PerfomanceTest
Imports GartaNia.Fundamentals.Model.Providers

Namespace Model.Providers.PerfomanceTest

    Public MustInherit Class EnvironmentStatistics
        Inherits ProviderBase(Of Model.PerfomanceTest.EnvironmentStatistics)

        Public MustOverride Function Save(ByVal environmentStatistics As Model.PerfomanceTest.EnvironmentStatistics) As Integer

        Public MustOverride Function SaveSystemDisks(ByVal systemDisks As Model.PerfomanceTest.SystemDisks) As Integer

        Public MustOverride Function LoadSystemDisks() As Model.PerfomanceTest.SystemDisks

        Public MustOverride Function GetUnsended() As GartaNiaObjectList(Of Model.PerfomanceTest.EnvironmentStatistics)

        Public MustOverride Sub MarkAsSended(environmentStatisticsIdString As String)


        Public MustOverride Function LoadLastStatistics() As Model.PerfomanceTest.EnvironmentStatistics

        Public MustOverride Function GetLatestDateSendReport() As DateTime

        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub


        ''' <summary>
        ''' Overrides the base reader so every ProviderBase XML path builds the model through its
        ''' shared FromXml with this provider.
        ''' </summary>
        Public Overrides Function FromXml(ByVal currentElement As System.Xml.XmlElement) As Model.PerfomanceTest.EnvironmentStatistics
            Return Model.PerfomanceTest.EnvironmentStatistics.FromXml(Provider, currentElement)
        End Function
    End Class
End Namespace
