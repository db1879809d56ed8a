Namespace Model.Configuration

    ''' <summary>
    ''' This is the base for the client and every service configuration. Database storage and ToXml
    ''' keep only Type and Xml, so subclass properties survive only through PackXml and UnPackXml.
    ''' </summary>
    Public MustInherit Class Configuration
        Inherits GartaNiaObject

#Region "Constructor"

        Friend Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' Each ConfigurationEnum member maps to one subclass. A new member needs a case here, or
        ''' LoadByType and FromXml throw for it.
        ''' </summary>
        Public Shared Function Create(provider As Provider, type As ConfigurationEnum) As Configuration

            Dim configuration As Configuration

            Select Case type

                Case ConfigurationEnum.Client
                    configuration = New ClientConfiguration(provider)
                Case ConfigurationEnum.WebServer
                    configuration = New WebServerConfiguration(provider)
                Case ConfigurationEnum.AdSync
                    configuration = New AdSyncConfiguration(provider)
                Case ConfigurationEnum.DocumentStore
                    configuration = New DocumentStoreConfiguration(provider)

                Case ConfigurationEnum.DtSearch
                    configuration = New dtSearchConfiguration(provider)
                Case ConfigurationEnum.ImageTextExtraction
                    configuration = New ImageTextExtractionConfiguration(provider)
                Case ConfigurationEnum.Notification
                    configuration = New NotificationConfiguration(provider)
                Case ConfigurationEnum.ReplyService
                    configuration = New ReplyServiceConfiguration(provider)
                Case ConfigurationEnum.TextExtraction
                    configuration = New TextExtractionConfiguration(provider)
                Case ConfigurationEnum.WFEmailService
                    configuration = New WFEmailServiceConfiguration(provider)
                Case ConfigurationEnum.WFEventManager
                    configuration = New WFEventManagerConfiguration(provider)
                Case ConfigurationEnum.WFHost
                    configuration = New WFHostConfiguration(provider)
                Case ConfigurationEnum.WFStudio
                    configuration = New WFStudioConfiguration(provider)
                Case ConfigurationEnum.ThumbnailPreview
                    configuration = New ThumbnailPreviewConfiguration(provider)
                Case ConfigurationEnum.DocumentImporter
                    configuration = New DocumentImporterConfiguration(provider)
                Case ConfigurationEnum.PermissionChangeTracker
                    configuration = New PermisisonChangeTrackerConfiguration(provider)
                Case ConfigurationEnum.TIFFCreation
                    configuration = New TIFFCreationConfiguration(provider)
                Case ConfigurationEnum.Mobile
                    configuration = New MobileConfiguration(provider)
                Case ConfigurationEnum.CustomPropertyMonitor
                    configuration = New PropertyMonitorConfiguration(provider)
                Case ConfigurationEnum.AutomaticDiscarding
                    configuration = New AutomaticDiscardingConfiguration(provider)
                Case ConfigurationEnum.EmailDispatcher
                    configuration = New EmailDispatcherConfiguration(provider)
                Case ConfigurationEnum.VideoConvertor
                    configuration = New VideoConvertorConfiguration(provider)
                Case ConfigurationEnum.CVRImport
                    configuration = New CVRImportingConfiguration(provider)
                Case ConfigurationEnum.MailRoomImport
                    configuration = New MailRoomImportServiceConfiguration(provider)
                Case ConfigurationEnum.DNWENotification
                    configuration = New DNWENotificationConfiguration(provider)
                Case ConfigurationEnum.MobileAlerts
                    configuration = New MobileAlertsServiceConfiguration(provider)
                Case ConfigurationEnum.Signing
                    configuration = New SigningServiceConfiguration(provider)
                Case ConfigurationEnum.WebHook
                    configuration = New WebHookServiceConfiguration(provider)
                Case ConfigurationEnum.CVRServices
                    configuration = New CVRServiceConfiguration(provider)
                Case ConfigurationEnum.VacationService
                    configuration = New VacationServiceConfiguration(provider)
                Case ConfigurationEnum.ngDPService
                    configuration = New ngDPServiceConfiguration(provider)
                Case ConfigurationEnum.EntraIdSync
                    configuration = New EntraIdSyncConfiguration(provider)
                ' This is also reached for an integer from XML that matches no enum member,
                ' because the cast in FromXml does not validate it.
                Case Else
                    Throw New Exception("Not implemented configuration")
            End Select
            Return configuration

        End Function

#End Region

        ''' <summary>
        ''' Reload does nothing for configurations. Current stored values come only from a new
        ''' LoadByType or LoadAll.
        ''' </summary>
        Public Overrides Sub Reload()

        End Sub

#Region "Public Properties"

        Private _Type As ConfigurationEnum
        ''' <summary>
        ''' Browsable(False) hides Type, Xml and Name from a property grid. The subclass properties
        ''' marked Category("Properties") are the ones shown for editing.
        ''' </summary>
        <ComponentModel.Browsable(False)>
        Public Property Type() As ConfigurationEnum
            Get
                Return _Type
            End Get
            Set(value As ConfigurationEnum)
                _Type = value
            End Set
        End Property

        ''' <summary>
        ''' This holds the packed form. It reflects the properties only right after PackXml, and it
        ''' goes stale once a property changes.
        ''' </summary>
        Private _Xml As String
        <ComponentModel.Browsable(False)>
        Public Property Xml() As String
            Get
                Return _Xml
            End Get
            Set(value As String)
                _Xml = value
            End Set
        End Property

        <ComponentModel.Browsable(False)>
        Public Overridable ReadOnly Property Name() As String
            Get
                Return "ESU gopa"
            End Get
        End Property

        ''' <summary>
        ''' Each subclass must write and read the same attribute names. UnPackXml should keep the
        ''' current value when an attribute is missing.
        ''' </summary>
        Public MustOverride Sub PackXml()
        Public MustOverride Sub UnPackXml()

#End Region

#Region "Database Operations"

        ''' <summary>
        ''' Saves this instance in the database.
        ''' </summary>
        ''' <returns>Returns the id of the saved instance. Throws an exception in case it fails.</returns>
        Public Shadows Function Save() As Integer

            ' Packing first makes the stored Xml match the current property values, not the last
            ' packed state.
            Me.PackXml()
            Return Provider.Configuration.Save(Me)

        End Function

        ''' <summary>
        ''' Saves the given configuration in the database after packaging the object.
        ''' </summary>
        ''' <param name="provider">An instance of the <see cref="Provider"/> class used to provide access to the GartaNia database.</param>
        ''' <param name="configuration">The configuration to be saved</param>
        ''' <returns>The new ID</returns>
        Public Shared Shadows Function Save(provider As Provider, configuration As Configuration) As Integer

            ' The same rule as the instance Save applies: PackXml runs before the provider stores
            ' the Xml.
            configuration.PackXml()
            Return provider.Configuration.Save(configuration)

        End Function

        ''' <summary>
        ''' Loads a specific configuration.
        ''' </summary>
        ''' <param name="provider">An instance of the <see cref="Provider"/> class used to provide access to the GartaNia database.</param>
        ''' <param name="type">The type of the configuration to load.</param>
        ''' <returns>The configuration instance</returns>
        Public Shared Function LoadByType(provider As Provider, type As ConfigurationEnum) As Configuration

            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            ' If nothing is stored for this type, a new instance with default values is returned,
            ' never Nothing. That default is not written to the database until Save is called.
            Dim configuration As Configuration = provider.Configuration.LoadByType(type)
            If configuration Is Nothing Then configuration = Configuration.Create(provider, type)
            Return configuration

        End Function

        ''' <summary>
        ''' Loads all default configurations.
        ''' </summary>
        ''' <param name="provider">An instance of the <see cref="Provider"/> class used to provide access to the GartaNia database.</param>
        ''' <returns>A list containing all configuration instances, with default values</returns>
        Public Shared Function LoadAllDefault(provider As Provider) As GartaNiaObjectList(Of Configuration)
            ' These instances carry only default values and are not read from the database. The
            ' order of the list differs from the order of the cases in Create.
            Return New GartaNiaObjectList(Of Configuration) From {New ClientConfiguration(provider),
                New WebServerConfiguration(provider),
                New DocumentStoreConfiguration(provider),
                New AdSyncConfiguration(provider),
                New dtSearchConfiguration(provider),
                New ImageTextExtractionConfiguration(provider),
                New NotificationConfiguration(provider),
                New ReplyServiceConfiguration(provider),
                New TextExtractionConfiguration(provider),
                New WFEmailServiceConfiguration(provider),
                New WFEventManagerConfiguration(provider),
                New WFHostConfiguration(provider),
                New WFStudioConfiguration(provider),
                New ThumbnailPreviewConfiguration(provider),
                New DocumentImporterConfiguration(provider),
                New PermisisonChangeTrackerConfiguration(provider),
                New TIFFCreationConfiguration(provider),
                New MobileConfiguration(provider),
                New PropertyMonitorConfiguration(provider),
                New AutomaticDiscardingConfiguration(provider),
                New VideoConvertorConfiguration(provider),
                New CVRImportingConfiguration(provider),
                New MailRoomImportServiceConfiguration(provider),
                New DNWENotificationConfiguration(provider),
                New MobileAlertsServiceConfiguration(provider),
                New SigningServiceConfiguration(provider),
                New WebHookServiceConfiguration(provider),
                New EmailDispatcherConfiguration(provider),
                New CVRServiceConfiguration(provider),
                New VacationServiceConfiguration(provider),
                New ngDPServiceConfiguration(provider),
                New EntraIdSyncConfiguration(provider)}
        End Function

        ''' <summary>
        ''' Loads all configurations from the database with caching.
        ''' </summary>
        ''' <param name="provider">An instance of the <see cref="Provider"/> class used to provide access to the GartaNia database.</param>
        ''' <returns>A list containing all configuration instances</returns>
        Public Shared Function LoadAll(provider As Provider) As GartaNiaObjectList(Of Configuration)

            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.Configuration.LoadAll()

        End Function

        ''' <summary>
        ''' Loads all configurations from the database without using the cache.
        ''' </summary>
        ''' <param name="provider">An instance of the <see cref="Provider"/> class used to provide access to the GartaNia database.</param>
        ''' <returns>A list containing all configuration instances</returns>
        Public Shared Function LoadAllWithoutCashe(provider As Provider) As GartaNiaObjectList(Of Configuration)

            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.Configuration.LoadAllWithoutCashe()

        End Function

        ''' <summary>
        ''' Loads configurations needed for the server.
        ''' </summary>
        ''' <param name="provider">An instance of the <see cref="Provider"/> class used to provide access to the GartaNia database.</param>
        ''' <returns>A dictionary containing some configurations, by type</returns>
        Public Shared Function LoadForServer(provider As Provider) As GartaNiaDictionary(Of ConfigurationEnum, Configuration)

            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            ' Only the three types the server needs are loaded. Each falls back to defaults
            ' through LoadByType when nothing is stored.
            Return New GartaNiaDictionary(Of ConfigurationEnum, Configuration) From {
                {ConfigurationEnum.Client, LoadByType(provider, ConfigurationEnum.Client)},
                {ConfigurationEnum.WebServer, LoadByType(provider, ConfigurationEnum.WebServer)},
                {ConfigurationEnum.WFStudio, LoadByType(provider, ConfigurationEnum.WFStudio)}
            }

        End Function

        ''' <summary>
        ''' Loads the client configuration stored locally
        ''' </summary>
        ''' <param name="provider">An instance of the <see cref="Provider"/> class used to provide access to the GartaNia database.</param>
        ''' <returns>Returns the xml configuration of the client</returns>
        Public Shared Function LoadClientConfiguration(provider As Provider) As String

            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.Configuration.LoadClientConfiguration()

        End Function

        ''' <summary>
        ''' Loads the Offline root path stored locally.
        ''' </summary>
        ''' <param name="provider">An instance of the <see cref="Provider"/> class used to provide access to the GartaNia database.</param>
        ''' <returns>Returns the Offline root path</returns>
        Public Shared Function LoadOfflineRootPath(provider As Provider) As String

            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.Configuration.LoadOfflineRootPath()

        End Function

#End Region

        ''' <summary>
        ''' Serializes this object to its XML representation
        ''' </summary>
        Public Overrides Function ToXml(parentElement As System.Xml.XmlElement) As System.Xml.XmlElement

            ' PackXml runs before the attributes are written, so the xml attribute carries the
            ' current values. As a side effect, the Xml property is overwritten.
            Dim currentElement As System.Xml.XmlElement = MyBase.ToXml(parentElement)

            ' Pack as Xml
            PackXml()

            ' Type is written as its integer value. Renumbering ConfigurationEnum members would
            ' make stored XML create a different subclass.
            SetAttribute(currentElement, "type", CInt(Type))
            SetAttribute(currentElement, "xml", Xml)

            Return currentElement

        End Function

        ''' <summary>
        ''' Deserializes this object
        ''' </summary>
        ''' <param name="provider">A provider used to obtain access to the GartaNia database.</param>
        ''' <param name="currentElement">The XmlElement containing the serialized entity data.</param>
        ''' <returns>An configuration instance resulting from the given XML text.</returns>
        Public Shared Function FromXml(provider As Provider, currentElement As System.Xml.XmlElement) As Configuration

            ' The subclass is chosen from the stored type, so its defaults apply to any setting
            ' the packed Xml lacks.
            Dim configuration As Configuration = Create(provider, CType(SerializableObject.GetInteger(currentElement, "type"), ConfigurationEnum))
            ' Xml has to be set before UnPackXml, because that method parses this property.
            configuration.Xml = SerializableObject.GetString(currentElement, "xml")

            ' Unpack xml
            configuration.UnPackXml()

            Return configuration

        End Function

    End Class

End Namespace
