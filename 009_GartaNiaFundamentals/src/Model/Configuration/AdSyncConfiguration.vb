' Holds the settings for the Active Directory synchronization service and converts them to and
' from the string in the inherited Xml property. PackXml writes each property as an attribute of
' one element named after the runtime type, inside an object root, and UnPackXml reads them back.
' PackXml must therefore run before the Xml is stored, and UnPackXml must run after it is loaded.
' The property initializers are the defaults, and they stay in place for any attribute the Xml
' lacks.
Namespace Model.Configuration

    Public Class AdSyncConfiguration
        Inherits Configuration
        Implements ISleep

        Friend Sub New(provider As Provider)
            MyBase.New(provider)
            ' Setting Type ties this instance to the AdSync case, which Configuration.Create maps
            ' to this class.
            Type = ConfigurationEnum.AdSync
        End Sub

        Public Overrides ReadOnly Property Name As String
            Get
                Return "Active Directory synchronization service"
            End Get
        End Property

        <ComponentModel.Category("Properties")>
        Public Property SynchronizationDelay() As TimeSpan = New TimeSpan(0, 0, 30)
        <ComponentModel.Category("Properties")>
        Public Property DebugPath() As String = "."
        <ComponentModel.Category("Properties")>
        Public Property Sleep() As Integer = 20 Implements ISleep.Sleep
        <ComponentModel.Category("Properties")>
        Public Property ClearLogAtSizeMb() As Integer = 5
        ''' <summary>
        ''' New TimeSpan(0, 60, 0) normalizes to one hour, 01:00:00. In the Xml it is stored as
        ''' 36,000,000,000 ticks.
        ''' </summary>
        <ComponentModel.Category("Properties")>
        Public Property TimeOfSynchronization() As TimeSpan = New TimeSpan(0, 60, 0)

        ''' <summary>
        ''' Packs the properties into the Xml
        ''' </summary>
        Public Overrides Sub PackXml()

            Dim xmlDoc As System.Xml.XmlDocument
            Dim xmlElement As System.Xml.XmlElement
            Dim xmlChildElement As System.Xml.XmlElement

            xmlDoc = New System.Xml.XmlDocument
            xmlElement = xmlDoc.CreateElement("object")
            xmlChildElement = xmlElement.OwnerDocument.CreateElement(Me.GetType.Name)
            xmlElement.AppendChild(xmlChildElement)
            xmlDoc.AppendChild(xmlElement)

            SetAttribute(xmlChildElement, "sleep", Sleep)
            ' TimeSpans are written as their tick counts, so UnPackXml can rebuild them exactly
            ' with New TimeSpan(ticks). The 30-second default becomes 300,000,000.
            SetAttribute(xmlChildElement, "synchronizationDelay", SynchronizationDelay.Ticks)
            SetAttribute(xmlChildElement, "debugPath", DebugPath)
            SetAttribute(xmlChildElement, "clearLogAtSizeMb", ClearLogAtSizeMb)
            SetAttribute(xmlChildElement, "timeOfSynchronization", TimeOfSynchronization.Ticks)

            Xml = xmlDoc.OuterXml

        End Sub


        ''' <summary>
        ''' Unpacks the properties from the Xml
        ''' </summary>
        Public Overrides Sub UnPackXml()

            Dim xmlDoc As System.Xml.XmlDocument
            Dim xmlRoot As System.Xml.XmlElement
            Dim xmlChild As System.Xml.XmlElement

            xmlDoc = New System.Xml.XmlDocument
            xmlDoc.LoadXml(Xml)
            xmlRoot = TryCast(xmlDoc.SelectSingleNode("object"), System.Xml.XmlElement)

            ' The usual case is the object wrapper written by PackXml, whose first child holds the
            ' attributes. Otherwise the document root itself is read, so a bare root element, or
            ' an object element with no children, still supplies attributes.
            If Not xmlRoot Is Nothing AndAlso xmlRoot.HasChildNodes AndAlso xmlRoot.ChildNodes.Count > 0 Then
                xmlChild = TryCast(xmlRoot.ChildNodes.Item(0), System.Xml.XmlElement)
            Else
                xmlChild = TryCast(xmlDoc.SelectSingleNode("/*"), System.Xml.XmlElement)
            End If

            If Not xmlChild Is Nothing Then
                ' Each attribute is applied only when it is present, so a missing one keeps its
                ' initializer value. For example, Xml without debugPath leaves DebugPath as ".".
                If xmlChild.HasAttribute("sleep") Then Sleep = SerializableObject.GetInteger(xmlChild, "sleep")
                If xmlChild.HasAttribute("synchronizationDelay") Then SynchronizationDelay = New System.TimeSpan(SerializableObject.GetLong(xmlChild, "synchronizationDelay"))
                If xmlChild.HasAttribute("debugPath") Then DebugPath = SerializableObject.GetString(xmlChild, "debugPath")
                If xmlChild.HasAttribute("clearLogAtSizeMb") Then ClearLogAtSizeMb = SerializableObject.GetInteger(xmlChild, "clearLogAtSizeMb")
                If xmlChild.HasAttribute("timeOfSynchronization") Then TimeOfSynchronization = New System.TimeSpan(SerializableObject.GetLong(xmlChild, "timeOfSynchronization"))
            End If

        End Sub

    End Class

End Namespace
