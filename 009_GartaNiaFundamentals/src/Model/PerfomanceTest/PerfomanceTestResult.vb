' Describes one run of a performance test and records its outcome: who ran it, on which PC, when,
' which kind of test, how long it took in milliseconds and whether it succeeded. Most shared test
' and CRUD methods check the provider and then hand the work to provider.PerfomanceTestResult,
' which returns the finished result. The two web-service tests instead build the result here, time
' their calls with Date.Now and set the outcome themselves. Results are written to and read from
' XML attributes through ToXml and FromXml, while statistics arrive from the provider as a
' serialized string that is turned into a TestStatisticsList.
Imports System.Xml.Serialization
Imports System.Text
Imports GartaNia.Fundamentals.Model.Log
Imports GartaNia.Fundamentals.Model.Users
Imports System.Runtime.Serialization

Namespace Model.PerfomanceTest
  Public Class PerfomanceTestResult
    Inherits GartaNiaObject

#Region "Private constants"

    Public Const INSERT_RECORDS_COUNT_FOR_ONE_CALL_SP As Integer = 2000

    ''' <summary>
    ''' Separator the heavy web-service reply places between the server's PC name and its padding
    ''' text; the PC name is everything before its first occurrence.
    ''' </summary>
    Public Const DIVIDER_FOR_LONG_TEXT As String = "<|||>"

    Public Const INSERT_RECORDS_COUNT_ITERATIONS As Integer = 10

    Public Const QUERY_LIKE_COUNT_ITERATIONS As Integer = 200

    Public Const LOAD_ALL_COUNT_ITERATIONS As Integer = 50

    Public Const AB_HEAVYSELECT_COUNT_ITERATIONS As Integer = 10

    Public Const WS_LOT_OF_CALLS_COUNT_ITERATIONS As Integer = 10
    ''' <summary>
    ''' Number of back-to-back calls WSGetEmptyDataFromWebService makes in one timed run; all 500
    ''' calls share one PerfomanceTestResult, so its Duration covers them together.
    ''' </summary>
    Public Const WS_LOT_OF_CALLS_COUNT_SUB_ITERATIONS As Integer = 500

    Public Const WS_GET_HEAVY_DATA_COUNT_ITERATIONS As Integer = 50

    Public Const PING_TO_SERVER_LENGHT_OF_BUFFER As Integer = 65000
    Public Const PING_TO_SERVER_COUNT_ITERATIONS As Integer = 10

    Public Const OUTLOOK_LOAD_ADDIN_TREE_COUNT_ITERATIONS As Integer = 5
    Public Const OUTLOOK_LOAD_ADDIN_TREE_COUNT_SUB_ITERATIONS As Integer = 10

    Public Const DS_HD_CREATE_LOTS_DOCX_DOCUMENTS_TEXT_LENGHT As Integer = 1000
    Public Const DS_HD_CREATE_LOTS_DOCUMENTS_COUNT_ITERATIONS As Integer = 5
    Public Const DS_HD_CREATE_LOTS_DOCUMENTS_COUNT_SUB_ITERATIONS As Integer = 3

    Public Const DS_HD_CREATE_HUGE_DOCUMENT_SIZE_OF_DOCX As Integer = 2000000
    Public Const DS_HD_CREATE_HUGE_DOCUMENTS_COUNT_ITERATIONS As Integer = 20
    Public Const DS_HD_CREATE_HUGE_DOCUMENTS_COUNT_SUB_ITERATIONS As Integer = 3

    Public Const COPY_FROM_CLIENT_TO_HOMEDIRECTORY_COUNT_ITERATIONS As Integer = 20
    Public Const COPY_FROM_CLIENT_TO_HOMEDIRECTORY_COUNT_SUB_ITERATIONS As Integer = 50

    Public Const COPY_FROM_HOMEDIRECTORY_TO_CLIENT_COUNT_ITERATIONS As Integer = 20
    Public Const COPY_FROM_HOMEDIRECTORY_TO_CLIENT_COUNT_SUB_ITERATIONS As Integer = 200

    Public Const COPY_FROM_HOMEDIRECTORY_TO_DOCUMENTSTORE_COUNT_ITERATIONS As Integer = 20
    Public Const COPY_FROM_HOMEDIRECTORY_TO_DOCUMENTSTORE_COUNT_SUB_ITERATIONS As Integer = 50

    Public Const COPY_FROM_DOCUMENTSTORE_TO_HOMEDIRECTORY_COUNT_ITERATIONS As Integer = 20
    Public Const COPY_FROM_DOCUMENTSTORE_TO_HOMEDIRECTORY_COUNT_SUB_ITERATIONS As Integer = 50

    Public Const DOCUMENTSTORE_FOLDER_FOR_COPY As String = "06ede0ee-82d4-4f7f-817b-4c0a645807da"

    Public Const COUNT_OF_EXTENSIONS_OF_TEMPLATE_DOCUMENTS As Integer = 3
    Public Const TEMPLATE_NAME As String = "PerfomanceEvaluation"
    Public Const TEMPLATE_HUGE_NAME As String = "PerfomanceEvaluationHuge"
    Public Const DOCX_TEMPLATE_NAME As String = "PerfomanceEvaluation.docx"
    Public Const PDF_TEMPLATE_NAME As String = "PerfomanceEvaluation.pdf"
    Public Const DOCX_HUGE_TEMPLATE_NAME As String = "PerfomanceEvaluationHuge.docx"
    Public Const XLSX_TEMPLATE_NAME As String = "PerfomanceEvaluation.xlsx"

    ''' <summary>
    ''' Search term handed to the provider's LIKE query in DataBaseQueryLike; being private, callers
    ''' cannot choose another term.
    ''' </summary>
    Private Const SEARCH_LIKE As String = "Eleven"

    ''' <summary>
    ''' Requested length of the text WSGetHeavyDataFromWebService asks the provider for, here 20,000
    ''' characters.
    ''' </summary>
    Private Const WS_HEAVY_DATA_LENGHT_OF_LONG_TEXT As Integer = 20000

    Public Const LONG_STRING_MAX_LENGTH As Integer = 255

    Public Const LONG_STRING As String = "first second third fourth fifth sixth seventh eighth ninth tenth eleventh twelfth thirteenth fourteenth fifteenth sixteenth seventeenth eighteenth nineteenth twentieth twenty-first twenty-second twenty-third twenty-fourth twenty-fifth twenty-sixth twenty-"

#End Region

#Region "Private variables / Public properties"

    Private _Testid As Integer
    Private _Userid As Integer
    ''' <summary>
    ''' The length limits are published for callers; the setters below do not enforce them, so a
    ''' longer name is stored as given.
    ''' </summary>
    Public Const UserNameMaxLength As Integer = 50
    Private _UserName As String
    Public Const PCNameMaxLength As Integer = 50
    Private _PCName As String
    Private _TestDate As Date
    Private _TestResult As String
    Private _TypeOfTest As TestType
    Private _Duration As Integer
    ''' <summary>
    ''' Starts at NotRunYet so the timed web-service tests can tell after their work whether a
    ''' failure was recorded: only a result still at NotRunYet is promoted to Success.
    ''' </summary>
    Private _TestResultType As TypeTestResult = TypeTestResult.NotRunYet

#End Region

#Region "Create/Initialize"

    ''' <summary>
    ''' Friend, so code outside the assembly goes through Create, which rejects a null provider; the
    ''' web-service tests and FromXml call this constructor directly.
    ''' </summary>
    Friend Sub New(ByVal provider As Provider)
      MyBase.New(provider)
    End Sub

    Public Shared Function Create(ByVal provider As Provider) As PerfomanceTestResult
      ' Some argument checking
      If provider Is Nothing Then Throw New ArgumentNullException("provider")

      Return New PerfomanceTestResult(provider)
    End Function

    ''' <summary>
    ''' Does nothing; the instance keeps its current property values.
    ''' </summary>
    Public Overrides Sub Reload()
    End Sub

    Public Property TestId As Integer
      Get
        Return _Testid
      End Get
      Set(ByVal value As Integer)
        _Testid = value
      End Set
    End Property

    Public Property UserId As Integer
      Get
        Return _Userid
      End Get
      Set(ByVal value As Integer)
        _Userid = value
      End Set
    End Property

    Public Property UserName As String
      Get
        Return _UserName
      End Get
      Set(ByVal value As String)
        _UserName = value
      End Set
    End Property

    Public Property PCName As String
      Get
        Return _PCName
      End Get
      Set(ByVal value As String)
        _PCName = value
      End Set
    End Property

    Public Property TestDate As Date
      Get
        Return _TestDate
      End Get
      Set(ByVal value As Date)
        _TestDate = value
      End Set
    End Property

    Public Property TestResult As String
      Get
        Return _TestResult
      End Get
      Set(ByVal value As String)
        _TestResult = value
      End Set
    End Property

    Public Property TypeOfTest As TestType
      Get
        Return _TypeOfTest
      End Get
      Set(ByVal value As TestType)
        _TypeOfTest = value
      End Set
    End Property

    Public Property Duration As Integer
      Get
        Return _Duration
      End Get
      Set(ByVal value As Integer)
        _Duration = value
      End Set
    End Property

    Public Property TestResultType As TypeTestResult
      Get
        Return _TestResultType
      End Get
      Set(ByVal value As TypeTestResult)
        _TestResultType = value
      End Set
    End Property

    ''' <summary>
    ''' Values are written to XML and read back as plain integers, so an existing member's number
    ''' must not change; 2 is not assigned to any member.
    ''' </summary>
    Public Enum TestType
      None = 0
      DataBaseInsert = 1
      DataBaseQueryLike = 3
      DataBaseLoadAll = 4
      AddressBookHeavySelect = 5
      OutlookLoadAddinTree = 6
      WS_LotOfCalls = 7
      WS_GetHeavyData = 8
      PingToServer = 9
      DS_HD_CreateLotsDocuments = 10
      DS_HD_CreateHugeDocument = 11
      Copy_ClientHomeDirectory = 12
      Copy_HomeDirectoryClient = 13
      Copy_HomeDirectoryDocumentStore = 14
      Copy_DocumentStoreHomeDirectory = 15
        ' Further members that callers use, numbered after the last value in order of first use.
        AddressBookGetInstanceHintsPerContactForOneContactList = 16
        AddressBookLoad = 17
        AddressBookLoadListContacts = 18
            ' Further members that callers use, numbered after the last value in order of first use.
            Unknown = 19
        ' Further members that callers use, numbered after the last value in order of first use.
        SimpleTestEmpty = 20
        UploadDocuments = 21
        UploadDocumentsAsHTML = 22
        CheckHDToDS = 23
        SmallDocument = 24
        BigDocument = 25
        CopyNetworkSendFiles = 26
        CopyNetworkGetFiles = 27
        DocumentStorageSend = 28
        DocumentStorageGet = 29
        InsertXRowsIntoDB = 30
        SelectQueryDB = 31
        ReadingDataFromDB = 32
        AddressBook = 33
        OutlookAddin = 34
        SmallWebServiceCall = 35
        BigWebServiceCall = 36
        PingWebServer = 37
        CopyHDRO_HD = 38
        CopyHD_DS = 39
        CopyHDRO_DS = 40
        DSHDUploadLotsDoc = 41
        CopyHD_HDRO = 42
        DSHDUploadHugeDoc = 43
        Insert = 44
        OutlookLoadTree = 45
        WSGetEmptyDataFromWebService = 46
        WSGetHeavyDataFromWebService = 47
        NetworkByPing = 48
    End Enum

    ''' <summary>
    ''' Also stored as an integer in XML, so existing numbers must stay fixed; the web-service tests
    ''' here only ever set NotRunYet, Failed and Success.
    ''' </summary>
    Public Enum TypeTestResult
      NotRunYet = 0
      InRunning = 1
      Success = 2
      Failed = 3
      Canceled = 4
      ' The state the database provider starts a run in before it knows the outcome.
      Unknown = 5
        ' Further members that callers use, numbered after the last value in order of first use.
        [Error] = 6
        ErrorService = 7
        None = 8
        UnknowResult = 9
        Successful = 10
        OneIterationSuccessfull = 11
        Cancel = 12
    End Enum

#End Region

#Region "XML Serialization"

    ''' <summary>
    ''' Adds the nine result fields as lowercase attributes to the element the base class creates;
    ''' the enums are stored as integers, e.g. a WS_GetHeavyData test writes typeoftest as 8.
    ''' </summary>
    Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
      ' Let the base class serialize common properties and create the XmlElement for this instance
      Dim currentElement = MyBase.ToXml(parentElement)
      ' Set attributes for element and serialize properties
      SetAttribute(currentElement, "testid", TestId)
      SetAttribute(currentElement, "userid", UserId)
      SetAttribute(currentElement, "username", UserName)
      SetAttribute(currentElement, "pcname", PCName)
      SetAttribute(currentElement, "testdate", TestDate)
      SetAttribute(currentElement, "testresult", TestResult)
      SetAttribute(currentElement, "typeoftest", CInt(TypeOfTest))
      SetAttribute(currentElement, "duration", Duration)
      SetAttribute(currentElement, "testresulttype", CInt(TestResultType))
      Return currentElement
    End Function

    Public Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement) As PerfomanceTestResult
      ' Rejects an element whose tag is not the class name, so XML belonging to another object is
      ' not read as a test result.
      If currentElement.Name <> GetType(PerfomanceTestResult).Name Then
        Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(PerfomanceTestResult).Name, currentElement.Name))
      End If

      ' Instantiate a new object
      Dim perfomanceTestResult = New PerfomanceTestResult(provider)
      ' Read the properties from the attributes of the element
      perfomanceTestResult.TestId = SerializableObject.GetInteger(currentElement, "testid")
      perfomanceTestResult.UserId = SerializableObject.GetInteger(currentElement, "userid")
      perfomanceTestResult.UserName = SerializableObject.GetString(currentElement, "username")
      perfomanceTestResult.PCName = SerializableObject.GetString(currentElement, "pcname")
      perfomanceTestResult.TestDate = SerializableObject.GetDate(currentElement, "testdate")
      perfomanceTestResult.TestResult = SerializableObject.GetString(currentElement, "testresult")
      ' CType does not check that the integer names a defined member, so an unknown number such as
      ' 99 is kept as that value rather than rejected.
      perfomanceTestResult.TypeOfTest = CType(SerializableObject.GetInteger(currentElement, "typeoftest"), TestType)
      perfomanceTestResult.Duration = SerializableObject.GetInteger(currentElement, "duration")
      perfomanceTestResult.TestResultType = CType(SerializableObject.GetInteger(currentElement, "testresulttype"), TypeTestResult)
      ' Return the new instance
      Return perfomanceTestResult
    End Function

#End Region

#Region "CRUD"

    ''' <summary>
    ''' Persistence is done entirely by the provider; this returns whatever integer the provider's
    ''' Save returns.
    ''' </summary>
    Public Function Save(provider As Provider) As Integer
      CheckProvider(provider, "Save")
      Return provider.PerfomanceTestResult.Save(Me)
    End Function

    Public Shared Function GetUnsended(provider As Provider) As GartaNiaObjectList(Of PerfomanceTestResult)
      CheckProvider(provider, "GetUnsended")
      Return provider.PerfomanceTestResult.GetUnsended()
    End Function

    ''' <summary>
    ''' The id string is passed to the provider unchanged; no parsing or validation happens here.
    ''' </summary>
    Public Shared Sub MarkAsSended(provider As Provider, testResultsIdString As String)
      CheckProvider(provider, "MarkAsSended")
      provider.PerfomanceTestResult.MarkAsSended(testResultsIdString)
    End Sub

#End Region

#Region "Tests / Database"

    Public Shared Function DataBaseClear(provider As Provider) As Boolean
      CheckProvider(provider, "DataBaseClear")
      Return provider.PerfomanceTestResult.DataBaseClear()
    End Function

    ''' <summary>
    ''' countOfRecords is passed through without a range check.
    ''' </summary>
    Public Shared Function DataBaseInsert(provider As Provider, countOfRecords As Integer) As PerfomanceTestResult
      CheckProvider(provider, "DataBaseInsert")
      Return provider.PerfomanceTestResult.DataBaseInsert(countOfRecords)
    End Function

    Public Shared Function DataBaseQueryLike(provider As Provider) As PerfomanceTestResult
      CheckProvider(provider, "DataBaseQueryLike")
      Return provider.PerfomanceTestResult.DataBaseQueryLike(SEARCH_LIKE)
    End Function

    Public Shared Function DataBaseLoadAll(provider As Provider) As PerfomanceTestResult
      CheckProvider(provider, "DataBaseLoadAll")
      Return provider.PerfomanceTestResult.DataBaseLoadAll()
    End Function

    Public Shared Function DataBaseGetCountRecords(provider As Provider) As Integer
      CheckProvider(provider, "DataBaseGetCountRecords")
      Return provider.PerfomanceTestResult.DataBaseGetCountRecords()
    End Function

    Public Shared Function AddressBookGetTheMostBigContactListIdAndLetter(provider As Provider) As String
      CheckProvider(provider, "AddressBookGetTheMostBigContactListIdAndLetter")
      Return provider.PerfomanceTestResult.AddressBookGetTheMostBigContactListIdAndLetter()
    End Function

    Public Shared Function AddressBookHeavySelect(provider As Provider, contactListId As Integer, letter As String) As PerfomanceTestResult
      CheckProvider(provider, "AddressBookHeavySelect")
      Return provider.PerfomanceTestResult.AddressBookHeavySelect(contactListId, letter)
    End Function

    ''' <summary>
    ''' Times WS_LOT_OF_CALLS_COUNT_SUB_ITERATIONS sequential calls as one result recorded under
    ''' TestType.WS_LotOfCalls. Each reply is treated as a PC name; the first non-empty reply is
    ''' kept and later ones are ignored.
    ''' </summary>
    Public Shared Function WSGetEmptyDataFromWebService(provider As Provider) As PerfomanceTestResult
      CheckProvider(provider, "WSGetEmptyDataFromWebService")
      Dim perfomanceTestResult As New PerfomanceTestResult(provider)
      perfomanceTestResult.UserId = provider.UserId
      ' The display-name lookup and the other setup happen before the timer starts on the next
      ' lines, so they are not counted in Duration.
      perfomanceTestResult.UserName = UserInformation.LoadById(provider, provider.UserId).DisplayName
      perfomanceTestResult.TestDate = Date.Now
      perfomanceTestResult.TypeOfTest = TestType.WS_LotOfCalls
      Dim pcName As String = String.Empty
      Dim dateTime_Before As Date = Date.Now
      For i As Integer = 0 To WS_LOT_OF_CALLS_COUNT_SUB_ITERATIONS - 1
        Try
          Dim pcNameLong = provider.PerfomanceTestResult.WSGetEmptyDataFromWebService()
          If String.IsNullOrEmpty(pcName) AndAlso Not String.IsNullOrEmpty(pcNameLong) Then
            pcName = pcNameLong
          End If
        Catch exx As Exception
          Dim ex As New Exception("Exception in method WSGetEmptyDataFromWebService", exx)
          LogException.LogFromServer(provider, ex, True)
          perfomanceTestResult.TestResultType = TypeTestResult.Failed
          Exit For
        End Try
      Next
      Dim ts As New TimeSpan
      ts = Date.Now.Subtract(dateTime_Before)
      ' CInt rounds the elapsed milliseconds to the nearest integer, e.g. 1234.6 ms becomes 1235.
      perfomanceTestResult.Duration = CInt(ts.TotalMilliseconds)
      If perfomanceTestResult.TestResultType = TypeTestResult.NotRunYet Then
        perfomanceTestResult.TestResultType = TypeTestResult.Success
      End If

      ' If no call returned a name, for example because the first call threw, the local machine
      ' name is recorded instead.
      If Not String.IsNullOrEmpty(pcName) Then
        perfomanceTestResult.PCName = pcName
      Else
        perfomanceTestResult.PCName = Environment.MachineName
      End If
      Return perfomanceTestResult
    End Function

    ''' <summary>
    ''' Times a single call that asks for WS_HEAVY_DATA_LENGHT_OF_LONG_TEXT characters; the reply is
    ''' read as the PC name, then the divider, then the text.
    ''' </summary>
    Public Shared Function WSGetHeavyDataFromWebService(provider As Provider) As PerfomanceTestResult
      CheckProvider(provider, "WSGetHeavyDataFromWebService")
      Dim perfomanceTestResult As New PerfomanceTestResult(provider)
      perfomanceTestResult.UserId = provider.UserId
      perfomanceTestResult.UserName = UserInformation.LoadById(provider, provider.UserId).DisplayName
      perfomanceTestResult.TestDate = Date.Now
      perfomanceTestResult.TypeOfTest = TestType.WS_GetHeavyData
      Dim dateTime_Before As Date = Date.Now
      Dim pcName As String = String.Empty
      Try
        Dim result = provider.PerfomanceTestResult.WSGetHeavyDataFromWebService(WS_HEAVY_DATA_LENGHT_OF_LONG_TEXT)

        ' Example: the reply "SRV01<|||>aaaa..." gives index 5 and pcName "SRV01"; a reply without
        ' the divider leaves pcName empty, so the local machine name is used.
        If Not String.IsNullOrEmpty(result) AndAlso result.Contains(DIVIDER_FOR_LONG_TEXT) Then
          Dim index = result.IndexOf(DIVIDER_FOR_LONG_TEXT)
          pcName = result.Substring(0, index)
        End If
        If Not String.IsNullOrEmpty(pcName) Then
          perfomanceTestResult.PCName = pcName
        Else
          perfomanceTestResult.PCName = Environment.MachineName
        End If
      Catch exx As Exception
        Dim ex As New Exception("Exception in method WSGetHeavyDataFromWebService", exx)
        LogException.LogFromServer(provider, ex, True)
        perfomanceTestResult.TestResultType = TypeTestResult.Failed
      End Try
      Dim ts As New TimeSpan
      ts = Date.Now.Subtract(dateTime_Before)
      perfomanceTestResult.Duration = CInt(ts.TotalMilliseconds)
      If perfomanceTestResult.TestResultType = TypeTestResult.NotRunYet Then
        perfomanceTestResult.TestResultType = TypeTestResult.Success
      End If
      Return perfomanceTestResult
    End Function

    ''' <summary>
    ''' Plain data carrier serialized with XmlSerializer, which needs the public read/write
    ''' properties and the implicit parameterless constructor; TypeOfTest is a plain Integer here,
    ''' unlike the enum on the outer class.
    ''' </summary>
    Public Class TestStatistics
      Public Property TypeOfTest As Integer
      Public Property AverageDuration As Integer
      Public Property CountOfTests As Integer
      Public Property LastPreviouseDuration As Integer

      ''' <summary>
      ''' Returns Nothing for blank input, and also when deserialization throws or yields another
      ''' type, because the exception is swallowed; callers must check for Nothing.
      ''' </summary>
      Public Shared Function FromXML(ByVal currentElement As String) As TestStatistics
        If String.IsNullOrEmpty(currentElement.Trim()) Then
          Return Nothing
        Else
          Dim result As TestStatistics = Nothing
          Try
            Using stringReader As New System.IO.StringReader(currentElement)
              Dim xmlSerializer As New System.Xml.Serialization.XmlSerializer(GetType(TestStatistics))
              Dim obj As Object = xmlSerializer.Deserialize(stringReader)
              result = TryCast(obj, TestStatistics)
            End Using
          Catch ex As Exception
          End Try
          Return result
        End If
      End Function

      ''' <summary>
      ''' Returns the serialized text; if serialization throws, the exception is swallowed and the
      ''' function returns Nothing because ToXML is never assigned.
      ''' </summary>
      Public Function ToXML() As String
        Try
          Dim xmlSerializer As New System.Xml.Serialization.XmlSerializer(GetType(TestStatistics))

          Using stringWriter As New System.IO.StringWriter()
            xmlSerializer.Serialize(stringWriter, Me, Nothing)
            ToXML = stringWriter.ToString
            stringWriter.Close()
          End Using
        Catch ex As Exception
        End Try
      End Function
    End Class

    ''' <summary>
    ''' List type whose Deserialize turns the provider's string into TestStatistics items; the
    ''' data-contract handling comes from the base class.
    ''' </summary>
    <Serializable>
    <CollectionDataContract>
    Public Class TestStatisticsList
      Inherits DataContractSerializedList(Of TestStatistics, TestStatisticsList)

    End Class

    ''' <summary>
    ''' A Nothing or empty reply from the provider yields Nothing rather than an empty list, so
    ''' callers must handle that case separately.
    ''' </summary>
    Public Shared Function GetTestStatistics(provider As Provider) As TestStatisticsList

      CheckProvider(provider, "GetTestStatistics")
      Dim result = provider.PerfomanceTestResult.GetTestStatistics()
      If String.IsNullOrEmpty(result) Then
        Return Nothing
      Else
        Return TestStatisticsList.Deserialize(result)
      End If

    End Function

    ''' <summary>
    ''' Guard shared by the CRUD and test methods; the exception text names the calling method so
    ''' the failing entry point can be identified.
    ''' </summary>
    Private Shared Sub CheckProvider(provider As Provider, nameOfMethod As String)
      If provider Is Nothing Then Throw New ArgumentNullException($"provider is empty in {nameOfMethod}")
    End Sub

#End Region

#Region "CreateXMLDocument"

    ''' <summary>
    ''' Builds a small standalone document with a utf-8 declaration and one root gartania holding
    ''' one item element with id, stringCol and dateCol attributes. dateCol uses Date.ToString, so
    ''' its text follows the current culture.
    ''' </summary>
    Public Shared Function CreateXMLDocument(id As Integer, stringCol As String, dateCol As Date, ByRef errorDescr As String) As System.Xml.XmlDocument
      Try
        Dim xmlDoc As New System.Xml.XmlDocument()
        Dim xmlDeclaration As System.Xml.XmlDeclaration = xmlDoc.CreateXmlDeclaration("1.0", "utf-8", String.Empty)

        ' create a new element:
        Dim element As System.Xml.XmlElement = xmlDoc.CreateElement("gartania")
        ' The document is still empty here, so DocumentElement is Nothing and InsertBefore makes
        ' the declaration the first node; the root is appended after it.
        xmlDoc.InsertBefore(xmlDeclaration, xmlDoc.DocumentElement)
        xmlDoc.AppendChild(element)

        Dim childParent As System.Xml.XmlElement = xmlDoc.CreateElement("item")
        childParent.SetAttribute("id", id.ToString)
        ' set or query some attributes:
        childParent.SetAttribute("stringCol", stringCol)
        childParent.SetAttribute("dateCol", dateCol.ToString)

        xmlDoc.DocumentElement.AppendChild(childParent)
        Return xmlDoc
      Catch ex As Exception
        errorDescr = ex.ToString()
        Return Nothing
      End Try
    End Function

#End Region

#Region "ToDebugString"

    ''' <summary>
    ''' Builds multi-line text for logging; a Nothing argument gives a fixed message instead of
    ''' throwing. TestId, TestResult and TestResultType are not included.
    ''' </summary>
    Public Shared Function ToDebugString(perfomanceTestResult As PerfomanceTestResult) As String
      If perfomanceTestResult Is Nothing Then
        Return "Empty PerfomanceTestResult"
      End If


      Dim sb As New StringBuilder()
      With perfomanceTestResult
        sb.AppendLine("PerfomanceTestResult")
        sb.AppendLine($"UserId - {.UserId}")
        sb.AppendLine($"UserName - {.UserName}")
        sb.AppendLine($"PCName - {.PCName}")
        sb.AppendLine($"TestDate - {.TestDate.ToShortDateString() & " " & .TestDate.ToShortTimeString}")
        sb.AppendLine($"TypeOfTest - {.TypeOfTest.ToString}")
        ' n0 groups thousands without decimals using the current culture, e.g. 12345 shows as
        ' 12,345 under en-US.
        sb.AppendLine($"Duration - {.Duration.ToString("n0")} millisecodns")
      End With
      Return sb.ToString()
    End Function

#End Region

  End Class

End Namespace
