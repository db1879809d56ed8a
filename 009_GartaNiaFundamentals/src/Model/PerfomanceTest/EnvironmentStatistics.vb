' Represents one stored environment-statistics record: an id, a system-info text and a report
' date. It round-trips through XML and hands every storage call to provider.EnvironmentStatistics.
' Each storage wrapper first runs CheckProvider, so a null provider raises ArgumentNullException
' before any store access. GetEnvironmentInfoFromEnvironmentStatistics loads the latest record, or
' creates a blank one, and parses its SystemInfo into an EnvironmentInfo. When parsing reports an
' error or throws, it falls back to a fresh EnvironmentInfo stamped only with
' Common.MergedVersion. The chosen record is returned to the caller through a ByRef argument.
Option Explicit On
Option Strict On
Option Infer Off

Imports System.Security.Permissions
Imports System.Runtime.InteropServices
Imports System.Configuration
Imports System.Data
Imports System.Int32
Imports System.Xml

Imports GartaNia.Fundamentals.Model.Log
Imports GartaNia.Fundamentals.Model.GartaNiaModel

Namespace Model.PerfomanceTest
    Public Class EnvironmentStatistics
        Inherits GartaNiaObject

#Region "Constructor"
        ''' <summary>
        ''' Friend, so callers outside the assembly obtain instances through Create or FromXml.
        ''' </summary>
        Friend Sub New(ByVal provider As Provider)
            MyBase.New(provider)

        End Sub


        ''' <summary>
        ''' Rejects a null provider up front; the returned record keeps default values: StatisticsId
        ''' 0, SystemInfo Nothing and ReportDate the default Date.
        ''' </summary>
        Public Shared Function Create(ByVal provider As Provider) As EnvironmentStatistics
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            Dim statistics As EnvironmentStatistics =
                New EnvironmentStatistics(provider)

            Return statistics
        End Function

#End Region

#Region "SQL-Commands"

#End Region

#Region "Methods"

        '
        ' See base class
        '
        Public Overrides Sub Reload()
            '
            ' There is nothing to reload with a statistics 
            ' item; this method is therefore overriden and
            ' does nothing
            '
        End Sub

#End Region

#Region "Properties"

        Private _StatisticsId As Integer
        Public Property StatisticsId() As Integer
            Get
                Return _StatisticsId
            End Get
            Set(ByVal value As Integer)
                _StatisticsId = value
            End Set
        End Property

        Private _SystemInfo As String
        Public Property SystemInfo() As String
            Get
                Return _SystemInfo
            End Get
            Set(ByVal value As String)
                _SystemInfo = value
            End Set
        End Property

        Private _ReportDate As Date
        Public Property ReportDate() As Date
            Get
                Return _ReportDate
            End Get
            Set(ByVal value As Date)
                _ReportDate = value
            End Set
        End Property

#End Region

#Region "Serialization"


        ''' <summary>
        ''' The attribute names written here, including the lowercase "systeminfo", must match the
        ''' names FromXml reads, or a round trip loses those values.
        ''' </summary>
        Public Overrides Function ToXml(ByVal parentElement As XmlElement) As XmlElement
            Dim result As XmlElement = MyBase.ToXml(parentElement)

            SetAttribute(result, "statisticsId", StatisticsId)
            SetAttribute(result, "systeminfo", SystemInfo)
            SetAttribute(result, "reportDate", ReportDate)

            Return result
        End Function

        ''' <summary>
        ''' The element name must equal the class name "EnvironmentStatistics", otherwise
        ''' ArgumentException. The provider is passed to the constructor without a null check.
        ''' </summary>
        Public Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As XmlElement) As EnvironmentStatistics

            If Not currentElement.Name = GetType(EnvironmentStatistics).Name Then
                Throw New ArgumentException(String.Format(
                    "The tag name of the current element in the XML is not correct. " &
                    "Expected: {0}. Was {1}.",
                    GetType(EnvironmentStatistics).Name,
                    currentElement.Name))
            End If

            Dim result As EnvironmentStatistics = New EnvironmentStatistics(provider)

            With result
                .StatisticsId = GartaNia.Fundamentals.SerializableObject.GetInteger(currentElement, "statisticsId")
                .SystemInfo = GartaNia.Fundamentals.SerializableObject.GetString(currentElement, "systeminfo")
                .ReportDate = GartaNia.Fundamentals.SerializableObject.GetDate(currentElement, "reportDate")
            End With

            Return result

        End Function


#End Region

#Region "Provider-Methods"

        ''' <summary>
        ''' Returns whatever integer the provider's store returns for this record.
        ''' </summary>
        Public Function Save(ByVal provider As Provider) As Integer
            CheckProvider(provider, "Save")
            Return provider.EnvironmentStatistics.Save(Me)
        End Function

        ''' <summary>
        ''' The provider check runs first, so a null provider still throws even when systemDisks is
        ''' Nothing; a null systemDisks alone returns -1 without touching the store.
        ''' </summary>
        Public Shared Function SaveSystemDisks(provider As Provider, systemDisks As SystemDisks) As Integer
            CheckProvider(provider, "SaveSystemDisks")

            If systemDisks Is Nothing Then
                Return -1
            End If

            Return provider.EnvironmentStatistics.SaveSystemDisks(systemDisks)
        End Function

        Public Shared Function LoadSystemDisks(provider As Provider) As SystemDisks
            CheckProvider(provider, "LoadSystemDisks")

            Return provider.EnvironmentStatistics.LoadSystemDisks()
        End Function

        Public Shared Function GetUnsended(ByVal provider As Provider) As GartaNiaObjectList(Of EnvironmentStatistics)
            CheckProvider(provider, "GetUnsended")
            Return provider.EnvironmentStatistics.GetUnsended()
        End Function

        ''' <summary>
        ''' The id string is forwarded unchanged; its format is whatever the provider's MarkAsSended
        ''' expects.
        ''' </summary>
        Public Shared Sub MarkAsSended(ByVal provider As Provider,
                                       ByVal environmentStatisticsIdString As String)
            CheckProvider(provider, "MarkAsSended")
            provider.EnvironmentStatistics.MarkAsSended(environmentStatisticsIdString)
        End Sub

        Public Shared Function LoadLastStatistics(ByVal provider As Provider) As EnvironmentStatistics
            CheckProvider(provider, "LoadLastStatistics")
            Return provider.EnvironmentStatistics.LoadLastStatistics()
        End Function

        Public Shared Function GetLatestDateSendReport(ByVal provider As Provider) As Date
            CheckProvider(provider, "GetLatestDateSendReport")
            Return provider.EnvironmentStatistics.GetLatestDateSendReport()
        End Function

        ''' <summary>
        ''' Whatever happens, the caller's environmentStatistics variable is overwritten with the
        ''' loaded or newly created record, or left Nothing if creation itself fails.
        ''' </summary>
        Public Shared Function GetEnvironmentInfoFromEnvironmentStatistics(ByVal provider As Provider,
                                                                           ByRef environmentStatistics As EnvironmentStatistics,
                                                                           ByVal exceptionType As GartaNia.Fundamentals.Model.Log.ExceptionType,
                                                                           ByVal sourceServiceType As GartaNia.Fundamentals.Model.Configuration.ConfigurationEnum) As EnvironmentInfo

            Dim result As EnvironmentInfo = Nothing

            Try
                ' With no stored record, a blank one is created; its SystemInfo is Nothing, so
                ' control goes to the Else branch and a fresh EnvironmentInfo is built.
                environmentStatistics = LoadLastStatistics(provider)
                If environmentStatistics Is Nothing Then
                    environmentStatistics = Create(provider)
                End If
                If Not environmentStatistics Is Nothing _
                   AndAlso Not String.IsNullOrEmpty(environmentStatistics.SystemInfo) Then

                    Dim errorText As String = String.Empty
                    ' Parse problems come back through errorText rather than as an exception, so a
                    ' non-empty errorText is the signal to log and replace the parsed result.
                    result = EnvironmentInfo.LoadEnvironmentInfoFromString(environmentStatistics.SystemInfo, errorText)
                    If Not String.IsNullOrEmpty(errorText) Then
                        Call LogException.LogFromService(provider, errorText, exceptionType)
                        result = CreateNewEnvironmentInfoFromEnvironmentStatistics(provider, environmentStatistics, exceptionType)
                    End If
                Else
                    result = CreateNewEnvironmentInfoFromEnvironmentStatistics(provider, environmentStatistics, exceptionType)
                End If
            Catch ex As Exception
                Call LogException.LogFromService(provider, ex.ToString(), exceptionType)
                result = CreateNewEnvironmentInfoFromEnvironmentStatistics(provider, environmentStatistics, exceptionType)
            End Try

            ' Exceptions here are swallowed, so result keeps its earlier value, which may be
            ' Nothing if the fallback also failed.
            Try
                result = EnvironmentInfo.CheckVersionOrCreateNewEnvironmentInfo(provider, result)
            Catch ex As Exception
                ' do nothing
            End Try

            Return result
        End Function


        ''' <summary>
        ''' Guarantees a non-null record through ByRef when Create succeeds. It returns an
        ''' EnvironmentInfo with only VersionOfGetStatistics set, or Nothing after logging if
        ''' anything throws.
        ''' </summary>
        Private Shared Function CreateNewEnvironmentInfoFromEnvironmentStatistics(ByVal provider As Provider,
                                                                                  ByRef environmentStatistics As EnvironmentStatistics,
                                                                                  ByVal exceptionType As GartaNia.Fundamentals.Model.Log.ExceptionType) As EnvironmentInfo

            Dim result As EnvironmentInfo = Nothing
            Try
                If environmentStatistics Is Nothing Then
                    environmentStatistics = Create(provider)
                End If

                result = New EnvironmentInfo With {
                    .VersionOfGetStatistics = Common.MergedVersion.ToString()}
            Catch ex As Exception
                Call LogException.LogFromService(provider, ex.ToString(), exceptionType)
            End Try
            Return result
        End Function

        ''' <summary>
        ''' The single-string ArgumentNullException constructor stores its argument as ParamName, so
        ''' the method name shows up there, e.g. "provider is empty in Save".
        ''' </summary>
        Private Shared Sub CheckProvider(ByVal provider As Provider,
                                         ByVal nameOfMethod As String)
            If provider Is Nothing Then
                Throw New ArgumentNullException(
                    "provider is empty in " & nameOfMethod)
            End If
        End Sub

#End Region

    End Class
End Namespace
