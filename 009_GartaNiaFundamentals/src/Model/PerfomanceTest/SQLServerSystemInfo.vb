' Holds a snapshot of a SQL Server instance and its database: names, edition, file locations and
' sizes, drive free space, item counts and document-size figures, all as settable properties on a
' GartaNiaObject tied to a Provider. Live values come from the shared GetCurrentServerInfo,
' GetCurrentDatabaseSize and CalculateSizeAllDocuments methods. Each one checks the provider and
' then passes the work to provider.SQLServerSystemInfo. ToXml and FromXml write and read the same
' attribute names, so a snapshot can be stored and rebuilt. ConvertToSQLServerInfo copies it into
' a SQLServerInfo, and Debug_GetInfo renders it as text, so all four must be updated together when
' a property is added.
Option Strict On
Option Explicit On

Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Configuration
Imports GartaNia.Fundamentals.Model.License
Imports System.Text

Namespace Model.PerfomanceTest

    ''' <summary>
    ''' Instances come from Create, from FromXml, or from whatever provider.SQLServerSystemInfo
    ''' returns. The constructor is Friend, so code outside this assembly cannot call New directly.
    ''' </summary>
    Public Class SQLServerSystemInfo
        Inherits GartaNia.Fundamentals.Model.GartaNiaObject

        ''' <summary>
        ''' Public factory that guards the Friend constructor: a Nothing provider throws
        ''' ArgumentNullException here instead of reaching the base constructor.
        ''' </summary>
        Public Shared Function Create(provider As Provider) As SQLServerSystemInfo
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            Return New SQLServerSystemInfo(provider)
        End Function

        ''' <summary>
        ''' Hands the provider straight to the base without checking it; Create and FromXml are the
        ''' routes that call it.
        ''' </summary>
        Friend Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        'Data type is nvarchar(128)
        Public Const ServerNameMaxLength As Integer = 128
        ''' <summary>
        ''' Each string field starts as String.Empty rather than Nothing, so a fresh object
        ''' serializes and prints without null values. The setter stores any value it is given,
        ''' including Nothing or text longer than ServerNameMaxLength. Applying the length constants
        ''' is up to the caller, and the same holds for every string property below.
        ''' </summary>
        Private _ServerName As String = String.Empty
        Public Property ServerName() As String
            Get
                Return _ServerName
            End Get
            Set(ByVal Value As String)
                _ServerName = Value
            End Set
        End Property

        'Data type is nvarchar(500)
        Public Const ServerVersionFullInfoMaxLength As Integer = 500
        Private _ServerVersionFullInfo As String = String.Empty
        Public Property ServerVersionFullInfo() As String
            Get
                Return _ServerVersionFullInfo
            End Get
            Set(ByVal Value As String)
                _ServerVersionFullInfo = Value
            End Set
        End Property


        ''' <summary>
        ''' Enum-typed fields start at Undefined, so an object that was never filled in still has a
        ''' defined value; ToXml stores the numeric value rather than the name.
        ''' </summary>
        Private _EngineEditionId As MSSqlServerEngineEdition = MSSqlServerEngineEdition.Undefined
        Public Property EngineEditionId() As MSSqlServerEngineEdition
            Get
                Return _EngineEditionId
            End Get
            Set(ByVal Value As MSSqlServerEngineEdition)
                _EngineEditionId = Value
            End Set
        End Property

        Private _EditionId As MSSqlServerEditionId = MSSqlServerEditionId.Undefined
        Public Property EditionId() As MSSqlServerEditionId
            Get
                Return _EditionId
            End Get
            Set(ByVal Value As MSSqlServerEditionId)
                _EditionId = Value
            End Set
        End Property

        'Data type is nvarchar(128)
        Public Const EditionNameMaxLength As Integer = 128
        Private _EditionName As String = String.Empty
        Public Property EditionName() As String
            Get
                Return _EditionName
            End Get
            Set(ByVal Value As String)
                _EditionName = Value
            End Set
        End Property

        Private _IsLocalDB As Boolean = False
        Public Property IsLocalDB() As Boolean
            Get
                Return _IsLocalDB
            End Get
            Set(ByVal Value As Boolean)
                _IsLocalDB = Value
            End Set
        End Property

        'Data type is nvarchar(128)
        Public Const BuildClrVersionNameMaxLength As Integer = 128
        Private _BuildClrVersionName As String = String.Empty
        Public Property BuildClrVersionName() As String
            Get
                Return _BuildClrVersionName
            End Get
            Set(ByVal Value As String)
                _BuildClrVersionName = Value
            End Set
        End Property

        'Data type is nvarchar(128)
        Public Const ComputerNamePhysicalNetBIOSMaxLength As Integer = 128
        Private _ComputerNamePhysicalNetBIOS As String = String.Empty
        Public Property ComputerNamePhysicalNetBIOS() As String
            Get
                Return _ComputerNamePhysicalNetBIOS
            End Get
            Set(ByVal Value As String)
                _ComputerNamePhysicalNetBIOS = Value
            End Set
        End Property

        'Data type is nvarchar(128)
        Public Const InstanceNameMaxLength As Integer = 128
        Private _InstanceName As String = String.Empty
        Public Property InstanceName() As String
            Get
                Return _InstanceName
            End Get
            Set(ByVal Value As String)
                _InstanceName = Value
            End Set
        End Property

        'Data type is nvarchar(128)
        Public Const MachineNameMaxLength As Integer = 128
        Private _MachineName As String = String.Empty
        Public Property MachineName() As String
            Get
                Return _MachineName
            End Get
            Set(ByVal Value As String)
                _MachineName = Value
            End Set
        End Property

        'Data type is nvarchar(128)
        Public Const HostNameMaxLength As Integer = 128
        Private _HostName As String = String.Empty
        Public Property HostName() As String
            Get
                Return _HostName
            End Get
            Set(ByVal Value As String)
                _HostName = Value
            End Set
        End Property

        'Data type is nvarchar(1)
        Public Const LogDriveNameMaxLength As Integer = 1
        Private _LogDriveName As String = String.Empty
        Public Property LogDriveName() As String
            Get
                Return _LogDriveName
            End Get
            Set(ByVal Value As String)
                _LogDriveName = Value
            End Set
        End Property

        'Data type is nvarchar(1)
        Public Const DataDriveNameMaxLength As Integer = 1
        Private _DataDriveName As String = String.Empty
        Public Property DataDriveName() As String
            Get
                Return _DataDriveName
            End Get
            Set(ByVal Value As String)
                _DataDriveName = Value
            End Set
        End Property

        'MaxLength is 255
        Public Const LogPhysicalFileNameMaxLength As Integer = 255
        Private _LogPhysicalFileName As String = String.Empty
        Public Property LogPhysicalFileName() As String
            Get
                Return _LogPhysicalFileName
            End Get
            Set(ByVal Value As String)
                _LogPhysicalFileName = Value
            End Set
        End Property

        'MaxLength is 255
        Public Const DataPhysicalFileNameMaxLength As Integer = 255
        Private _DataPhysicalFileName As String = String.Empty
        Public Property DataPhysicalFileName() As String
            Get
                Return _DataPhysicalFileName
            End Get
            Set(ByVal Value As String)
                _DataPhysicalFileName = Value
            End Set
        End Property

        ''' <summary>
        ''' File sizes and drive free space are held as Integer megabytes, while SizeAllDocuments
        ''' and DatabaseSize below are Long, so those two can exceed the Integer range.
        ''' </summary>
        Private _LogFileSizeInMegabytes As Integer = 0
        Public Property LogFileSizeInMegabytes() As Integer
            Get
                Return _LogFileSizeInMegabytes
            End Get
            Set(ByVal Value As Integer)
                _LogFileSizeInMegabytes = Value
            End Set
        End Property

        Private _DataFileSizeInMegabytes As Integer = 0
        Public Property DataFileSizeInMegabytes() As Integer
            Get
                Return _DataFileSizeInMegabytes
            End Get
            Set(ByVal Value As Integer)
                _DataFileSizeInMegabytes = Value
            End Set
        End Property

        Private _LogDriveFreeSpaceInMegabytes As Integer = 0
        Public Property LogDriveFreeSpaceInMegabytes() As Integer
            Get
                Return _LogDriveFreeSpaceInMegabytes
            End Get
            Set(ByVal Value As Integer)
                'We cannot get the free space for mapped drives
                If (Value <> -1) Then
                    ' A value of -1 is dropped and the previous value is kept. For example, a new
                    ' object given -1 still reports 0, and one already holding 2048 keeps 2048.
                    ' This also applies when FromXml reads -1 from the attribute, because it goes
                    ' through this setter.
                    _LogDriveFreeSpaceInMegabytes = Value
                End If
            End Set
        End Property

        Private _DataDriveFreeSpaceInMegabytes As Integer = 0
        Public Property DataDriveFreeSpaceInMegabytes() As Integer
            Get
                Return _DataDriveFreeSpaceInMegabytes
            End Get
            Set(ByVal Value As Integer)
                'We cannot get the free space for mapped drives
                If (Value <> -1) Then
                    ' Same rule as the log drive: -1 leaves the stored value unchanged, so a -1
                    ' written by a caller never reaches ToXml or Debug_GetInfo.
                    _DataDriveFreeSpaceInMegabytes = Value
                End If
            End Set
        End Property

        Private _CountOfDocumentVersions As Integer = 0
        Public Property CountOfDocumentVersions() As Integer
            Get
                Return _CountOfDocumentVersions
            End Get
            Set(ByVal Value As Integer)
                _CountOfDocumentVersions = Value
            End Set
        End Property

        Private _CountOfContacts As Integer = 0
        Public Property CountOfContacts() As Integer
            Get
                Return _CountOfContacts
            End Get
            Set(ByVal Value As Integer)
                _CountOfContacts = Value
            End Set
        End Property

        Private _CountOfUsers As Integer = 0
        Public Property CountOfUsers() As Integer
            Get
                Return _CountOfUsers
            End Get
            Set(ByVal Value As Integer)
                _CountOfUsers = Value
            End Set
        End Property

        ''' <summary>
        ''' No initializer, but an Integer field still starts at 0, the same as the other counters.
        ''' </summary>
        Private _CountOfMsgDocuments As Integer
        Public Property CountOfMsgDocuments() As Integer
            Get
                Return _CountOfMsgDocuments
            End Get
            Set(ByVal Value As Integer)
                _CountOfMsgDocuments = Value
            End Set
        End Property

        ''' <summary>
        ''' Unlike most other string limits, this one has no column-type comment; the setter does
        ''' not apply it.
        ''' </summary>
        Public Const RecoveryModeMaxLength As Integer = 30
        Private _RecoveryMode As String = String.Empty
        Public Property RecoveryMode() As String
            Get
                Return _RecoveryMode
            End Get
            Set(ByVal Value As String)
                _RecoveryMode = Value
            End Set
        End Property

        ''' <summary>
        ''' Long-typed total. FromXml only overwrites it when the sizeAllDocuments attribute exists,
        ''' otherwise it stays 0.
        ''' </summary>
        Private _SizeAllDocuments As Long = 0
        Public Property SizeAllDocuments() As Long
            Get
                Return _SizeAllDocuments
            End Get
            Set(ByVal Value As Long)
                _SizeAllDocuments = Value
            End Set
        End Property

        ''' <summary>
        ''' Both size-of-documents dates default to the shared MIN_DATE value. FromXml keeps that
        ''' default when the matching attribute is absent, so a restored snapshot without them looks
        ''' the same as one never calculated.
        ''' </summary>
        Private _SizeAllDocumentsStartDate As Date = GartaNia.Fundamentals.General.MIN_DATE
        Public Property SizeAllDocumentsStartDate() As Date
            Get
                Return _SizeAllDocumentsStartDate
            End Get
            Set(ByVal Value As Date)
                _SizeAllDocumentsStartDate = Value
            End Set
        End Property

        Private _SizeAllDocumentsDate As Date = GartaNia.Fundamentals.General.MIN_DATE
        Public Property SizeAllDocumentsDate() As Date
            Get
                Return _SizeAllDocumentsDate
            End Get
            Set(ByVal Value As Date)
                _SizeAllDocumentsDate = Value
            End Set
        End Property

        ''' <summary>
        ''' Stored and serialized as a plain Integer; ToXml and FromXml round-trip it only through
        ''' the optional sizeAllDocumentsConfig attribute.
        ''' </summary>
        Private _SizeAllDocumentsConfig As Integer = 0
        Public Property SizeAllDocumentsConfig() As Integer
            Get
                Return _SizeAllDocumentsConfig
            End Get
            Set(ByVal Value As Integer)
                _SizeAllDocumentsConfig = Value
            End Set
        End Property

        ''' <summary>
        ''' Long, matching the Long that GetCurrentDatabaseSize returns; nothing in this class fills
        ''' it automatically, so a caller must copy that result in.
        ''' </summary>
        Private _DatabaseSize As Long = 0
        Public Property DatabaseSize() As Long
            Get
                Return _DatabaseSize
            End Get
            Set(ByVal Value As Long)
                _DatabaseSize = Value
            End Set
        End Property

        'Data type is nvarchar(128)
        Public Const CollationMaxLength As Integer = 128
        Private _Collation As String = String.Empty
        Public Property Collation() As String
            Get
                Return _Collation
            End Get
            Set(ByVal Value As String)
                _Collation = Value
            End Set
        End Property

        Public Const SQLServerBuildVersionMaxLength As Integer = 255
        Private _SQLServerBuildVersion As String = String.Empty
        Public Property SQLServerBuildVersion() As String
            Get
                Return _SQLServerBuildVersion
            End Get
            Set(ByVal Value As String)
                _SQLServerBuildVersion = Value
            End Set
        End Property

        'Data type is nvarchar(3000)
        Public Const GartaNiaWebServerURLMaxLength As Integer = 3000
        ''' <summary>
        ''' Declared with the longest limit in the class; as with the other strings, the setter
        ''' stores it as given.
        ''' </summary>
        Private _GartaNiaWebServerURL As String = String.Empty
        Public Property GartaNiaWebServerURL() As String
            Get
                Return _GartaNiaWebServerURL
            End Get
            Set(value As String)
                _GartaNiaWebServerURL = value
            End Set
        End Property

        ''' <summary>
        ''' This object has no source of its own to refresh from. Its values change only through the
        ''' property setters, which FromXml also uses.
        ''' </summary>
        Public Overrides Sub Reload()
            'We do nothing
        End Sub

        ''' <summary>
        ''' The base ToXml produces the element that receives the attributes, so the base attributes
        ''' and element name come first. FromXml later checks that this element is named after the
        ''' type.
        ''' </summary>
        Public Overrides Function ToXml(parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
            Dim currentElement As System.Xml.XmlElement = MyBase.ToXml(parentElement)

            SetAttribute(currentElement, "serverName", ServerName)
            SetAttribute(currentElement, "serverVersionFullInfo", ServerVersionFullInfo)
            ' Enums are written as their Integer values so FromXml can read them back with
            ' GetInteger and CType. Renumbering the enum members would change how stored XML is
            ' read.
            SetAttribute(currentElement, "engineEditionId", CInt(EngineEditionId))
            SetAttribute(currentElement, "editionId", CInt(EditionId))
            SetAttribute(currentElement, "editionName", EditionName)
            ' Numeric, Boolean and Date values go through SetAttribute overloads. FromXml must
            ' read each name with the matching GetInteger, GetLong, GetBoolean or GetDate call.
            SetAttribute(currentElement, "isLocalDB", IsLocalDB)
            SetAttribute(currentElement, "buildClrVersionName", BuildClrVersionName)
            SetAttribute(currentElement, "computerNamePhysicalNetBIOS", ComputerNamePhysicalNetBIOS)
            SetAttribute(currentElement, "instanceName", InstanceName)
            SetAttribute(currentElement, "machineName", MachineName)
            SetAttribute(currentElement, "hostName", HostName)
            SetAttribute(currentElement, "logDriveName", LogDriveName)
            SetAttribute(currentElement, "dataDriveName", DataDriveName)
            SetAttribute(currentElement, "logPhysicalFileName", LogPhysicalFileName)
            SetAttribute(currentElement, "dataPhysicalFileName", DataPhysicalFileName)
            SetAttribute(currentElement, "logFileSizeInMegabytes", LogFileSizeInMegabytes)
            SetAttribute(currentElement, "dataFileSizeInMegabytes", DataFileSizeInMegabytes)
            SetAttribute(currentElement, "logDriveFreeSpaceInMegabytes", LogDriveFreeSpaceInMegabytes)
            SetAttribute(currentElement, "dataDriveFreeSpaceInMegabytes", DataDriveFreeSpaceInMegabytes)
            SetAttribute(currentElement, "countOfDocumentVersions", CountOfDocumentVersions)
            SetAttribute(currentElement, "countOfContacts", CountOfContacts)
            SetAttribute(currentElement, "countOfUsers", CountOfUsers)
            SetAttribute(currentElement, "countOfMsgDocuments", CountOfMsgDocuments)
            SetAttribute(currentElement, "recoveryMode", RecoveryMode)
            SetAttribute(currentElement, "sizeAllDocuments", SizeAllDocuments)
            SetAttribute(currentElement, "sizeAllDocumentsStartDate", SizeAllDocumentsStartDate)
            SetAttribute(currentElement, "sizeAllDocumentsDate", SizeAllDocumentsDate)
            SetAttribute(currentElement, "sizeAllDocumentsConfig", SizeAllDocumentsConfig)
            SetAttribute(currentElement, "databaseSize", DatabaseSize)
            SetAttribute(currentElement, "collation", Collation)
            ' The attribute name keeps this exact casing; FromXml looks it up with the same
            ' spelling, and XML attribute names are case-sensitive.
            SetAttribute(currentElement, "sQLServerBuildVersion", SQLServerBuildVersion)
            SetAttribute(currentElement, "gartaNiaWebServerURL", GartaNiaWebServerURL)

            Return currentElement
        End Function

        ''' <summary>
        ''' Rebuilds a snapshot from an element written by ToXml. Some attributes are read
        ''' unconditionally, while others are read only when present. XML that lacks a guarded
        ''' attribute leaves that property at its field default.
        ''' </summary>
        Public Shared Function FromXml(provider As Provider, currentElement As System.Xml.XmlElement) As SQLServerSystemInfo
            ' The element must carry the class name exactly. For example, an element named
            ' SQLServerInfo is rejected with an ArgumentException naming both the expected and the
            ' actual tag.
            If currentElement.Name <> GetType(SQLServerSystemInfo).Name Then
                Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(SQLServerSystemInfo).Name, currentElement.Name))
            End If

            ' Built with the Friend constructor directly, so the provider is not checked here as
            ' it is in Create.
            Dim importInfo As New SQLServerSystemInfo(provider)
            ' Read without a presence check; what happens when the attribute is missing depends on
            ' GetString.
            importInfo.ServerName = GetString(currentElement, "serverName")
            ' Guarded read: when serverVersionFullInfo is absent, the property keeps String.Empty.
            If (currentElement.Attributes("serverVersionFullInfo") IsNot Nothing) Then
                importInfo.ServerVersionFullInfo = GetString(currentElement, "serverVersionFullInfo")
            End If
            ' CType from Integer to an enum does not check that the number is a defined member, so
            ' any stored integer is accepted as is.
            importInfo.EngineEditionId = CType(GetInteger(currentElement, "engineEditionId"), MSSqlServerEngineEdition)
            importInfo.EditionId = CType(GetInteger(currentElement, "editionId"), MSSqlServerEditionId)
            importInfo.EditionName = GetString(currentElement, "editionName")
            importInfo.IsLocalDB = GetBoolean(currentElement, "isLocalDB")
            importInfo.BuildClrVersionName = GetString(currentElement, "buildClrVersionName")
            importInfo.ComputerNamePhysicalNetBIOS = GetString(currentElement, "computerNamePhysicalNetBIOS")
            importInfo.InstanceName = GetString(currentElement, "instanceName")
            importInfo.MachineName = GetString(currentElement, "machineName")
            importInfo.HostName = GetString(currentElement, "hostName")
            importInfo.LogDriveName = GetString(currentElement, "logDriveName")
            importInfo.DataDriveName = GetString(currentElement, "dataDriveName")
            importInfo.LogPhysicalFileName = GetString(currentElement, "logPhysicalFileName")
            importInfo.DataPhysicalFileName = GetString(currentElement, "dataPhysicalFileName")
            importInfo.LogFileSizeInMegabytes = GetInteger(currentElement, "logFileSizeInMegabytes")
            importInfo.DataFileSizeInMegabytes = GetInteger(currentElement, "dataFileSizeInMegabytes")
            ' Passed through the setter, so a stored -1 leaves both free-space properties at 0.
            importInfo.LogDriveFreeSpaceInMegabytes = GetInteger(currentElement, "logDriveFreeSpaceInMegabytes")
            importInfo.DataDriveFreeSpaceInMegabytes = GetInteger(currentElement, "dataDriveFreeSpaceInMegabytes")

            ' Document-version and contact counts are required reads, while user and
            ' message-document counts below are read only when their attributes exist.
            importInfo.CountOfDocumentVersions = GetInteger(currentElement, "countOfDocumentVersions")
            importInfo.CountOfContacts = GetInteger(currentElement, "countOfContacts")
            If (currentElement.Attributes("countOfUsers") IsNot Nothing) Then
                importInfo.CountOfUsers = GetInteger(currentElement, "countOfUsers")
            End If

            If (currentElement.Attributes("countOfMsgDocuments") IsNot Nothing) Then
                importInfo.CountOfMsgDocuments = GetInteger(currentElement, "countOfMsgDocuments")
            End If

            importInfo.RecoveryMode = GetString(currentElement, "recoveryMode")
            ' Every attribute from sizeAllDocuments onward is optional. Each one missing leaves
            ' its property at the field default: 0 for sizes and the config value, MIN_DATE for
            ' the dates, String.Empty for the strings.
            If (currentElement.Attributes("sizeAllDocuments") IsNot Nothing) Then
                importInfo.SizeAllDocuments = GetLong(currentElement, "sizeAllDocuments")
            End If
            If (currentElement.Attributes("sizeAllDocumentsStartDate") IsNot Nothing) Then
                importInfo.SizeAllDocumentsStartDate = GetDate(currentElement, "sizeAllDocumentsStartDate")
            End If
            If (currentElement.Attributes("sizeAllDocumentsDate") IsNot Nothing) Then
                importInfo.SizeAllDocumentsDate = GetDate(currentElement, "sizeAllDocumentsDate")
            End If
            If (currentElement.Attributes("sizeAllDocumentsConfig") IsNot Nothing) Then
                importInfo.SizeAllDocumentsConfig = GetInteger(currentElement, "sizeAllDocumentsConfig")
            End If
            If (currentElement.Attributes("databaseSize") IsNot Nothing) Then
                importInfo.DatabaseSize = GetLong(currentElement, "databaseSize")
            End If
            If (currentElement.Attributes("collation") IsNot Nothing) Then
                importInfo.Collation = GetString(currentElement, "collation")
            End If
            If (currentElement.Attributes("sQLServerBuildVersion") IsNot Nothing) Then
                importInfo.SQLServerBuildVersion = GetString(currentElement, "sQLServerBuildVersion")
            End If

            If (currentElement.Attributes("gartaNiaWebServerURL") IsNot Nothing) Then
                importInfo.GartaNiaWebServerURL = GetString(currentElement, "gartaNiaWebServerURL")
            End If

            Return importInfo
        End Function

        ''' <summary>
        ''' Give info about SQL Server, the server name, the edition and the model
        ''' </summary>
        Public Shared Function GetCurrentServerInfo(provider As Provider) As SQLServerSystemInfo
            ' A Static local in a Shared function is one flag for the whole class. While a call is
            ' in progress, every other call, whether nested or from another thread, sees it set.
            Static repeatLock As Boolean = False

            ' A call that arrives while the flag is set gets Nothing instead of a snapshot, so
            ' callers must handle a Nothing result.
            If repeatLock Then
                Return Nothing
            End If

            ' The flag is set inside the Try, so the Finally clears it on return or on any
            ' exception, including the one CheckProvider throws. Without this, one failure would
            ' make every later call return Nothing.
            Try
                repeatLock = True

                CheckProvider(provider, "GetCurrentServerInfo")
                ' The returned snapshot comes entirely from the provider's implementation; this
                ' method only adds the provider check and the repeat guard.
                Return provider.SQLServerSystemInfo.GetCurrentServerInfo()
            Finally
                repeatLock = False
            End Try
        End Function

        ''' <summary>
        ''' Get current size of this database, in Bytes
        ''' </summary>
        Public Shared Function GetCurrentDatabaseSize(provider As Provider) As Long

            ' Checks the provider and returns the byte count the provider's implementation
            ' computes; it does not store the result in DatabaseSize.
            CheckProvider(provider, "GetCurrentDatabaseSize")
            Return provider.SQLServerSystemInfo.GetCurrentDatabaseSize()
        End Function

        ''' <summary>
        ''' Checks the provider and delegates. The size total comes back through the ByRef
        ''' sizeAllDocuments argument, while the DateTime result is returned separately by the
        ''' provider's implementation.
        ''' </summary>
        Public Shared Function CalculateSizeAllDocuments(provider As Provider, initializerConfigEnum As ConfigurationEnum, ByRef sizeAllDocuments As Long) As DateTime
            CheckProvider(provider, "CalculateSizeAllDocuments")
            Return provider.SQLServerSystemInfo.CalculateSizeAllDocuments(initializerConfigEnum, sizeAllDocuments)
        End Function

        ''' <summary>
        ''' The single-string ArgumentNullException constructor takes a parameter name, so the
        ''' combined text ends up as the ParamName of the exception.
        ''' </summary>
        Private Shared Sub CheckProvider(provider As Provider, nameOfMethod As String)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider is empty in " & nameOfMethod)
            End If
        End Sub

        Private Shared Sub ThrowDebugException(provider As Provider, msg As String)
            If String.IsNullOrEmpty(msg) Then

            End If
        End Sub

        ''' <summary>
        ''' Returns True only when all of these hold: a license is given, it has the
        ''' LocalDB_Customer module, its CustomerName is non-empty, and that name does not start
        ''' with the fixed prefix in the code. For example, a license with the module and name
        ''' "Contoso" gives True, while the same license with an empty name gives False.
        ''' </summary>
        Public Shared Function NeedLimitationForSQLExpress(license As Model.License.License) As Boolean
            ' Only localDB for customers, for Systemmanager it is also SQLExpress
            If (license IsNot Nothing) Then
                If (license.HasModule(CType(LicenseType.LocalDB_Customer, LicenseType))) Then
                    'This is a hosting or SQL License
                    If Not (String.IsNullOrEmpty(license.CustomerName)) AndAlso Not (license.CustomerName.StartsWith("TelleRa a/s")) Then
                        ' A missing license, a missing module, an empty customer name or a name
                        ' with the excluded prefix all fall through to the False below.
                        Return True
                    End If
                End If
            End If

            Return False
        End Function

        ''' <summary>
        ''' Copies every property one-to-one into a new SQLServerInfo via an object initializer,
        ''' with no conversion, so a property added to this class must also be listed here.
        ''' </summary>
        Public Function ConvertToSQLServerInfo() As SQLServerInfo
            Return New SQLServerInfo With {.ServerName = Me.ServerName, .ServerVersionFullInfo = Me.ServerVersionFullInfo, .EngineEditionId = Me.EngineEditionId, .EditionId = Me.EditionId,
                .EditionName = Me.EditionName, .IsLocalDB = Me.IsLocalDB, .BuildClrVersionName = Me.BuildClrVersionName, .ComputerNamePhysicalNetBIOS = Me.ComputerNamePhysicalNetBIOS,
                .InstanceName = Me.InstanceName, .MachineName = Me.MachineName, .HostName = Me.HostName, .LogDriveName = Me.LogDriveName,
                .DataDriveName = Me.DataDriveName, .LogPhysicalFileName = Me.LogPhysicalFileName, .DataPhysicalFileName = Me.DataPhysicalFileName,
                .LogFileSizeInMegabytes = Me.LogFileSizeInMegabytes, .DataFileSizeInMegabytes = Me.DataFileSizeInMegabytes,
                .LogDriveFreeSpaceInMegabytes = Me.LogDriveFreeSpaceInMegabytes, .DataDriveFreeSpaceInMegabytes = Me.DataDriveFreeSpaceInMegabytes,
                .CountOfDocumentVersions = Me.CountOfDocumentVersions, .CountOfContacts = Me.CountOfContacts, .CountOfUsers = Me.CountOfUsers, .CountOfMsgDocuments = Me.CountOfMsgDocuments, .RecoveryMode = Me.RecoveryMode,
                .SizeAllDocuments = Me.SizeAllDocuments, .SizeAllDocumentsStartDate = Me.SizeAllDocumentsStartDate, .SizeAllDocumentsDate = Me.SizeAllDocumentsDate, .SizeAllDocumentsConfig = Me.SizeAllDocumentsConfig, .DatabaseSize = Me.DatabaseSize,
                .Collation = Me.Collation, .SQLServerBuildVersion = Me.SQLServerBuildVersion, .GartaNiaWebServerURL = Me.GartaNiaWebServerURL}
        End Function

        ''' <summary>
        ''' Returns an empty string for Nothing; otherwise it writes one "Name: value" line per
        ''' property in declaration order, with each line ended by AppendLine.
        ''' </summary>
        Public Shared Function Debug_GetInfo(sQLServerSystemInfo As SQLServerSystemInfo) As String
            If (sQLServerSystemInfo Is Nothing) Then
                Return String.Empty
            End If

            Dim info As New StringBuilder()

            ' A Nothing string is written as an empty value, so the line reads "ServerName: "
            ' rather than failing.
            info.AppendLine(String.Format("ServerName: {0}", If(String.IsNullOrEmpty(sQLServerSystemInfo.ServerName), String.Empty, sQLServerSystemInfo.ServerName)))
            info.AppendLine(String.Format("ServerVersionFullInfo: {0}", If(String.IsNullOrEmpty(sQLServerSystemInfo.ServerVersionFullInfo), String.Empty, sQLServerSystemInfo.ServerVersionFullInfo)))
            ' Enum values print by member name through ToString, unlike ToXml, which stores the
            ' number.
            info.AppendLine(String.Format("EngineEditionId: {0}", sQLServerSystemInfo.EngineEditionId.ToString()))
            info.AppendLine(String.Format("EditionId: {0}", sQLServerSystemInfo.EditionId.ToString()))
            info.AppendLine(String.Format("EditionName: {0}", If(String.IsNullOrEmpty(sQLServerSystemInfo.EditionName), String.Empty, sQLServerSystemInfo.EditionName)))
            info.AppendLine(String.Format("IsLocalDB: {0}", sQLServerSystemInfo.IsLocalDB))
            info.AppendLine(String.Format("BuildClrVersionName: {0}", If(String.IsNullOrEmpty(sQLServerSystemInfo.BuildClrVersionName), String.Empty, sQLServerSystemInfo.BuildClrVersionName)))
            info.AppendLine(String.Format("ComputerNamePhysicalNetBIOS: {0}", If(String.IsNullOrEmpty(sQLServerSystemInfo.ComputerNamePhysicalNetBIOS), String.Empty, sQLServerSystemInfo.ComputerNamePhysicalNetBIOS)))
            info.AppendLine(String.Format("ComputerNamePhysicalNetBIOS: {0}", If(String.IsNullOrEmpty(sQLServerSystemInfo.ComputerNamePhysicalNetBIOS), String.Empty, sQLServerSystemInfo.ComputerNamePhysicalNetBIOS)))
            info.AppendLine(String.Format("InstanceName: {0}", If(String.IsNullOrEmpty(sQLServerSystemInfo.InstanceName), String.Empty, sQLServerSystemInfo.InstanceName)))
            info.AppendLine(String.Format("MachineName: {0}", If(String.IsNullOrEmpty(sQLServerSystemInfo.MachineName), String.Empty, sQLServerSystemInfo.MachineName)))
            info.AppendLine(String.Format("HostName: {0}", If(String.IsNullOrEmpty(sQLServerSystemInfo.HostName), String.Empty, sQLServerSystemInfo.HostName)))
            info.AppendLine(String.Format("LogDriveName: {0}", If(String.IsNullOrEmpty(sQLServerSystemInfo.LogDriveName), String.Empty, sQLServerSystemInfo.LogDriveName)))
            info.AppendLine(String.Format("DataDriveName: {0}", If(String.IsNullOrEmpty(sQLServerSystemInfo.DataDriveName), String.Empty, sQLServerSystemInfo.DataDriveName)))
            info.AppendLine(String.Format("LogPhysicalFileName: {0}", If(String.IsNullOrEmpty(sQLServerSystemInfo.LogPhysicalFileName), String.Empty, sQLServerSystemInfo.LogPhysicalFileName)))
            info.AppendLine(String.Format("DataPhysicalFileName: {0}", If(String.IsNullOrEmpty(sQLServerSystemInfo.DataPhysicalFileName), String.Empty, sQLServerSystemInfo.DataPhysicalFileName)))
            ' Numbers and the Boolean are formatted by String.Format with the current culture.
            info.AppendLine(String.Format("LogFileSizeInMegabytes: {0}", sQLServerSystemInfo.LogFileSizeInMegabytes))
            info.AppendLine(String.Format("DataFileSizeInMegabytes: {0}", sQLServerSystemInfo.DataFileSizeInMegabytes))
            info.AppendLine(String.Format("LogDriveFreeSpaceInMegabytes: {0}", sQLServerSystemInfo.LogDriveFreeSpaceInMegabytes))
            info.AppendLine(String.Format("DataDriveFreeSpaceInMegabytes: {0}", sQLServerSystemInfo.DataDriveFreeSpaceInMegabytes))
            info.AppendLine(String.Format("CountOfDocumentVersions: {0}", sQLServerSystemInfo.CountOfDocumentVersions))
            info.AppendLine(String.Format("CountOfContacts: {0}", sQLServerSystemInfo.CountOfContacts))
            info.AppendLine(String.Format("CountOfUsers: {0}", sQLServerSystemInfo.CountOfUsers))
            info.AppendLine(String.Format("CountOfMsgDocuments: {0}", sQLServerSystemInfo.CountOfMsgDocuments))
            info.AppendLine(String.Format("RecoveryMode: {0}", If(String.IsNullOrEmpty(sQLServerSystemInfo.RecoveryMode), String.Empty, sQLServerSystemInfo.RecoveryMode)))
            info.AppendLine(String.Format("SizeAllDocuments: {0}", sQLServerSystemInfo.SizeAllDocuments))
            ' Dates are formatted with the current culture, so a default MIN_DATE prints as that
            ' date instead of being left blank.
            info.AppendLine(String.Format("SizeAllDocumentsStartDate: {0}", sQLServerSystemInfo.SizeAllDocumentsStartDate))
            info.AppendLine(String.Format("SizeAllDocumentsDate: {0}", sQLServerSystemInfo.SizeAllDocumentsDate))
            info.AppendLine(String.Format("SizeAllDocumentsConfig: {0}", sQLServerSystemInfo.SizeAllDocumentsConfig.ToString()))
            info.AppendLine(String.Format("DatabaseSize: {0}", sQLServerSystemInfo.DatabaseSize))
            info.AppendLine(String.Format("Collation: {0}", If(String.IsNullOrEmpty(sQLServerSystemInfo.Collation), String.Empty, sQLServerSystemInfo.Collation)))
            info.AppendLine(String.Format("SQLServerBuildVersion: {0}", If(String.IsNullOrEmpty(sQLServerSystemInfo.SQLServerBuildVersion), String.Empty, sQLServerSystemInfo.SQLServerBuildVersion)))
            info.AppendLine(String.Format("GartaNiaWebServerURL: {0}", If(String.IsNullOrEmpty(sQLServerSystemInfo.GartaNiaWebServerURL), String.Empty, sQLServerSystemInfo.GartaNiaWebServerURL)))

            ' The text ends with a line break after the last property because every entry uses
            ' AppendLine.
            Return info.ToString()
        End Function

    End Class
End Namespace
