' Declares how a storage provider reports SQL Server facts: current server information, current
' database size, and a total size of all documents computed for a given configuration.
Imports GartaNia.Fundamentals.Model.PerfomanceTest
Imports GartaNia.Fundamentals.Model.Providers
Imports GartaNia.Fundamentals.Model.Configuration

Namespace Model.Providers.PerfomanceTest

    Public MustInherit Class SQLServerSystemInfo
        Inherits ProviderBase(Of Model.PerfomanceTest.SQLServerSystemInfo)


        Public MustOverride Function GetCurrentServerInfo() As Model.PerfomanceTest.SQLServerSystemInfo

        Public MustOverride Function GetCurrentDatabaseSize() As Long

        ''' <summary>
        ''' Gives two results: the total size through the ByRef sizeAllDocuments argument and a
        ''' DateTime as the function value.
        ''' </summary>
        Public MustOverride Function CalculateSizeAllDocuments(initializerConfigEnum As ConfigurationEnum, ByRef sizeAllDocuments As Long) As DateTime


        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Overrides Function FromXml(ByVal currentElement As System.Xml.XmlElement) As Model.PerfomanceTest.SQLServerSystemInfo
            Return Model.PerfomanceTest.SQLServerSystemInfo.FromXml(Provider, currentElement)
        End Function
    End Class
End Namespace
