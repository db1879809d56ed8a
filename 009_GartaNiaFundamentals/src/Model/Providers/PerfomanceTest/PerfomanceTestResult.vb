Imports GartaNia.Fundamentals.Model.PerfomanceTest
Imports GartaNia.Fundamentals.Model.Providers

Namespace Model.Providers.PerfomanceTest


    ''' <summary>
    ''' Storage contract for performance test runs; database, address book and web service tests
    ''' each have their own members.
    ''' </summary>
    Public MustInherit Class PerfomanceTestResult
        Inherits ProviderBase(Of Model.PerfomanceTest.PerfomanceTestResult)

        'Sletter alle ProPerfServerTestResult rækkerne
        Public MustOverride Function DataBaseClear() As Boolean

        'Inserter testdata, som laves i den lagret procedure i databasen. Returner den tid det tog at køre proceduren fra en side til en anden
        Public MustOverride Function DataBaseInsert(ByVal countOfRecords As Integer) As Model.PerfomanceTest.PerfomanceTestResult


        'Der Udføres en select på Property kolonnen ProPerfServerTestResult tabel ( Like '%searchString%')
        Public MustOverride Function DataBaseQueryLike(ByVal searchString As String) As Model.PerfomanceTest.PerfomanceTestResult

        'Der Udføres en regelmæssig select i ProPerfServerTestResult tabel, alle kolonner
        Public MustOverride Function DataBaseLoadAll() As Model.PerfomanceTest.PerfomanceTestResult


        'Antal rækker i  ProPerfServerTestResult tabel
        Public MustOverride Function DataBaseGetCountRecords() As Integer

        ''' <summary>
        ''' Returns the contact list id and the letter as one String, while AddressBookHeavySelect
        ''' takes them as separate arguments, so the caller must split it in the format the
        ''' implementation writes.
        ''' </summary>
        Public MustOverride Function AddressBookGetTheMostBigContactListIdAndLetter() As String

        Public MustOverride Function AddressBookHeavySelect(ByVal contactListId As Integer, ByVal letter As String) As Model.PerfomanceTest.PerfomanceTestResult

        'Select empty data from webservice
        Public MustOverride Function WSGetEmptyDataFromWebService() As String

        'Select data from webservice with the size
        Public MustOverride Function WSGetHeavyDataFromWebService(ByVal lengthOfText As Integer) As String


        Public MustOverride Function Save(ByVal perfomanceTestResult As Model.PerfomanceTest.PerfomanceTestResult) As Integer

        Public MustOverride Function GetUnsended() As GartaNiaObjectList(Of Model.PerfomanceTest.PerfomanceTestResult)

        ''' <summary>
        ''' The ids arrive as a single string, not a list; their separator is set by the
        ''' implementation.
        ''' </summary>
        Public MustOverride Sub MarkAsSended(ByVal testResultsIdString As String)

        Public MustOverride Function GetTestStatistics() As String

        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' Passes this provider to the model's shared FromXml; the base element-name check is not
        ''' applied.
        ''' </summary>
        Public Overrides Function FromXml(ByVal currentElement As System.Xml.XmlElement) As Model.PerfomanceTest.PerfomanceTestResult
            Return Model.PerfomanceTest.PerfomanceTestResult.FromXml(Provider, currentElement)
        End Function
    End Class
End Namespace
