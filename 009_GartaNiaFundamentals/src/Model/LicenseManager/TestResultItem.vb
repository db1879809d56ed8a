' Carries one performance test result: which test was run, the user and PC that ran it, when it
' ran, the result text, the duration, the installation and the report date. ToXml writes it as
' attributes on an XML element, and FromXml rebuilds a new instance from such an element. Save
' hands it to the provider together with a customer name and a database name. The test type is an
' enum from the PerfomanceTest model and travels through XML as its integer value.
Imports System
Imports System.Xml
Imports GartaNia.Fundamentals.Model.PerfomanceTest
Imports Microsoft.VisualBasic

Namespace Model.LicenseManager

    ''' <summary>
    ''' Generated entity class for the table 'TestResultItem'
    ''' </summary>
    Public Class TestResultItem
        Inherits GartaNiaObject

        ''' <summary>
        ''' Creates a new instance of the TestResultItem class.
        ''' </summary>
        Friend Sub New(provider As Provider)
            MyBase.New(provider)
            ' InstallationId is set to 0 explicitly; the other fields keep their type defaults (0,
            ' Nothing, or the zero DateTime).
            _InstallationId = 0
        End Sub

        ''' <summary>
        ''' Creates a new instance of the TestResultItem class.
        ''' </summary>
        Public Shared Function Create(provider As Provider) As TestResultItem
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return New TestResultItem(provider)
        End Function

#Region " Reload "

        ''' <summary>
        ''' Empty override; Reload leaves the object unchanged.
        ''' </summary>
        Public Overrides Sub Reload()
        End Sub

#End Region

#Region " Class Property Declarations "

        Private _Testid As Integer

        Public Property TestId() As Integer
            Get
                Return _Testid
            End Get
            Set(value As Integer)
                _Testid = value
            End Set
        End Property

        Private _ClientTestId As Integer

        Public Property ClientTestId() As Integer
            Get
                Return _ClientTestId
            End Get
            Set(value As Integer)
                _ClientTestId = value
            End Set
        End Property

        Private _TypeOfTest As PerfomanceTest.PerfomanceTestResult.TestType

        Public Property TypeOfTest() As Model.PerfomanceTest.PerfomanceTestResult.TestType
            Get
                Return _TypeOfTest
            End Get
            Set(value As Model.PerfomanceTest.PerfomanceTestResult.TestType)
                _TypeOfTest = value
            End Set
        End Property

        Private _Userid As Integer

        Public Property UserId() As Integer
            Get
                Return _Userid
            End Get
            Set(value As Integer)
                _Userid = value
            End Set
        End Property

        ''' <summary>
        ''' UserNameMaxLength and PCNameMaxLength are not enforced by this class.
        ''' </summary>
        Public Const UserNameMaxLength As Integer = 50

        Private _UserName As String

        Public Property UserName() As String
            Get
                Return _UserName
            End Get
            Set(value As String)
                _UserName = value
            End Set
        End Property

        Public Const PCNameMaxLength As Integer = 50

        Private _PCName As String

        Public Property PCName() As String
            Get
                Return _PCName
            End Get
            Set(value As String)
                _PCName = value
            End Set
        End Property

        Private _TestDate As DateTime

        Public Property TestDate() As DateTime
            Get
                Return _TestDate
            End Get
            Set(value As DateTime)
                _TestDate = value
            End Set
        End Property

        Private _TestResult As String

        Public Property TestResult() As String
            Get
                Return _TestResult
            End Get
            Set(value As String)
                _TestResult = value
            End Set
        End Property

        Private _Duration As Integer

        Public Property Duration() As Integer
            Get
                Return _Duration
            End Get
            Set(value As Integer)
                _Duration = value
            End Set
        End Property

        Private _InstallationId As Integer

        Public Property InstallationId() As Integer
            Get
                Return _InstallationId
            End Get
            Set(value As Integer)
                _InstallationId = value
            End Set
        End Property

        Private _ReportDate As DateTime

        Public Property ReportDate() As DateTime
            Get
                Return _ReportDate
            End Get
            Set(value As DateTime)
                _ReportDate = value
            End Set
        End Property

#End Region

#Region " Methods required by SerializableObject class "
        ''' <summary>
        ''' Writes the current object to an XML element.
        ''' </summary>
        ''' <param name="parentElement">The parent XML element.</param>
        Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement
            ' All attribute names here are lower case and must match those in FromXml exactly;
            ' they differ in casing from the property names.
            Dim currentElement As XmlElement = MyBase.ToXml(parentElement)

            SetAttribute(currentElement, "testid", TestId)
            SetAttribute(currentElement, "clienttestid", ClientTestId)
            ' The enum is written as its integer value so that FromXml can turn it back with
            ' CType; renumbering TestType members would change what already stored XML means.
            SetAttribute(currentElement, "typeoftest", CInt(TypeOfTest))
            SetAttribute(currentElement, "userid", UserId)
            SetAttribute(currentElement, "username", UserName)
            SetAttribute(currentElement, "pcname", PCName)
            ' Dates are written here and read back through the base helpers SetAttribute and
            ' GetDate, so their text format is whatever those helpers use.
            SetAttribute(currentElement, "testdate", TestDate)
            SetAttribute(currentElement, "testresult", TestResult)
            SetAttribute(currentElement, "duration", Duration)

            SetAttribute(currentElement, "installationid", InstallationId)
            SetAttribute(currentElement, "reportdate", ReportDate)

            Return currentElement
        End Function


        ''' <summary>
        ''' Reads the current object from an XML element and returns an instance of the current class.
        ''' </summary>
        ''' <param name="currentElement">The XML element to read from.</param>
        ''' <param name="provider">The provider instance.</param>
        ''' <returns>The current object.</returns>
        Public Shared Function FromXml(provider As Provider, currentElement As System.Xml.XmlElement) As TestResultItem
            ' The element must be named TestResultItem exactly; any other name raises
            ' ArgumentException, and the message gives the expected and the actual tag.
            If currentElement.Name <> GetType(TestResultItem).Name Then
                Throw New System.ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(TestResultItem).Name, currentElement.Name))
            End If

            Dim instance As New TestResultItem(provider)

            instance.TestId = GetInteger(currentElement, "testid")
            instance.ClientTestId = GetInteger(currentElement, "clienttestid")
            ' CType from Integer to an enum does not check that the number is a defined member, so
            ' an unknown value comes through as it is instead of failing.
            instance.TypeOfTest = CType(GetInteger(currentElement, "typeoftest"), Model.PerfomanceTest.PerfomanceTestResult.TestType)
            instance.UserId = GetInteger(currentElement, "userid")
            instance.UserName = GetString(currentElement, "username")
            instance.PCName = GetString(currentElement, "pcname")
            instance.TestDate = GetDate(currentElement, "testdate")
            instance.TestResult = GetString(currentElement, "testresult")
            instance.Duration = GetInteger(currentElement, "duration")

            instance.InstallationId = GetInteger(currentElement, "installationid")

            instance.ReportDate = GetDate(currentElement, "reportdate")

            Return instance
        End Function
#End Region

#Region "Save"

        Public Shared Function Save(provider As Provider, testResultItem As TestResultItem, customerName As String, databaseName As String) As Integer
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            ' The customer name and database name are passed alongside the item because the item
            ' itself has no such fields. The provider's result is returned and is not copied into
            ' TestId here.
            Return provider.TestResultItem.Save(testResultItem, customerName, databaseName)
        End Function
#End Region

    End Class

End Namespace
