' Declares the Instance entity: the constants used to build its connection strings, its
' provider-bound constructor and factory, and its properties. Most properties are paired with a
' maximum-length constant for the matching stored field. ConnectionString holds the encoded value,
' and DecryptedConnectionString decodes it on read and encodes on write. Saving, loading and XML
' conversion are in the other Instance parts.
Imports System.Security.Cryptography
Imports GartaNia.Fundamentals.Functions
Imports GartaNia.Fundamentals.Extensions

Namespace Model
    Public Class Instance : Inherits GartaNiaObject

#Region "Constants"

        ''' <summary>
        ''' The fixed login that GetConnectionString inserts; only the server, port, password and
        ''' catalog vary.
        ''' </summary>
        Private Const GARTANIA_DATABASE_LOGIN As String = "gartania"
        Private Const TEMPLATE_CONNECTION_STRING As String = "Data Source={0};User id={1};password={2};initial catalog={3}"
        ''' <summary>
        ''' Server and port are joined with a comma, the SqlClient host,port form; placeholder order
        ''' differs from the template without a port.
        ''' </summary>
        Private Const TEMPLATE_CONNECTION_STRING_WITH_PORT As String = "Data Source={0},{1};User id={2};password={3};initial catalog={4}"
#End Region

#Region "Constructors"

        ''' <summary>
        ''' Friend, so code outside the assembly must go through Create.
        ''' </summary>
        Friend Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

#End Region

#Region "Public Factory"

        Public Shared Function Create(provider As Provider) As Instance
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return New Instance(provider)
        End Function

#End Region

#Region "Public Methods"

        ''' <summary>
        ''' Reload does nothing; state comes only from loads, XML or setters.
        ''' </summary>
        Public Overrides Sub Reload()
        End Sub

#End Region

#Region "Public Properties"

        ''' <summary>
        ''' These length constants are not enforced by the auto-property setters, so callers must
        ''' check lengths before saving.
        ''' </summary>
        Public Const DatabaseNameMaxLength As Integer = 50
        Public Property InstanceId As Integer
        Public Property DatabaseName As String
        Public Const DescriptionMaxLength As Integer = 200
        Public Property Description As String
        Public Const WebServerURLMaxLength As Integer = 255
        Public Property WebServerURL As String
        Public Const IndexServiceServerNameMaxLength As Integer = 50
        Public Property IndexServiceServerName As String
        Public Const NotificationServiceServerNameMaxLength As Integer = 50
        Public Property NotificationServiceServerName As String
        Public Const ActiveDirectoryServiceMaxLength As Integer = 255
        Public Property ActiveDirectoryService As String
        Public Const DtSearchIndexingServiceServerNameMaxLength As Integer = 50
        Public Property DtSearchIndexingServiceServerName As String
        ''' <summary>
        ''' WorkflowServerName has no length constant.
        ''' </summary>
        Public Property WorkflowServerName As String
        Public Const DocumentImportServiceServerNameMaxLength As Integer = 50
        Public Property DocumentImportServiceServerName As String
        Public Const ReplyServerNameMaxLength As Integer = 50
        Public Property ReplyServerName As String
        ''' <summary>
        ''' Constant names vary in form; refer to each exactly as declared.
        ''' </summary>
        Public Const ImageIndexingServerNameaxLength As Integer = 50
        Public Property ImageIndexingServerName As String
        Public Const TIFFCreationServerNameLength As Integer = 50
        Public Property TIFFCreationServerName As String
        Public Const PropertyMonitorServerNameLength As Integer = 50
        Public Property PropertyMonitorServerName As String
        Public Const AutomaticDiscardingServiceServerNameLength As Integer = 50
        Public Property AutomaticDiscardingServiceServerName As String
        Public Const VideoConversionServerNameLength As Integer = 50
        Public Property VideoConversionServer As String
        Public Const CVRImporterServerNameNameLength As Integer = 50
        Public Property CVRImporterServerName As String
        'Mail Room
        Public Const _MailRoomImportServiceNameNameLength As Integer = 50
        Public Property MailRoomImportServerName As String
        'New Feature Alerts
        Public Const MobileAlertsServiceNameLength As Integer = 50
        Public Property MobileAlertsService As String
        'module signing
        Public Const SigningServiceNameLength As Integer = 50
        Public Property SigningService As String

        Public Const ConnectionStringMaxLength As Integer = 255
        ''' <summary>
        ''' Holds the encoded string, and both XML directions carry this form.
        ''' </summary>
        Public Property ConnectionString As String

        Public Property DecryptedConnectionString() As String
            Get
                ' Decodes on every read with nothing cached, so it always reflects the current
                ' ConnectionString.
                Return GetDecryptedConnectionString(ConnectionString)
            End Get
            Set(value As String)
                ' Assigning here replaces ConnectionString with the encoded value; the plain text
                ' is not kept.
                ConnectionString = GetCryptedConnectionString(value)
            End Set
        End Property

        Public Const DNWENotificationServiceServerNameMaxLength As Integer = 50
        Public Property DNWENotificationServiceServerName As String

#End Region

    End Class

End Namespace
