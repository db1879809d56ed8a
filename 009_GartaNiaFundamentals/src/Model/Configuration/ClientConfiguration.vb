' Holds the client settings and converts them to and from the inherited Xml string with PackXml
' and UnPackXml, using the object wrapper and a child element named after the runtime type.
' LoadOfflineRootFolder reuses the same UnPackXml on a locally stored file, so the offline root
' folder can be read without a database. It builds a throwaway instance, feeds it the file's text
' and returns only OfflineRootFolder.
Namespace Model.Configuration

    Public Class ClientConfiguration
        Inherits Configuration

        Friend Sub New(provider As Provider)
            MyBase.New(provider)
            Type = ConfigurationEnum.Client
        End Sub

        Public Overrides ReadOnly Property Name As String
            Get
                Return "GartaNia client"
            End Get
        End Property

        <ComponentModel.Category("Properties")>
        Public Property SkipAssociationCheck() As Boolean = True

        <ComponentModel.Category("Properties")>
        Public Property SupportCache() As Boolean = True

        ''' <summary>
        ''' Empty by default, which is also what LoadOfflineRootFolder returns when the file has no
        ''' offlineRootFolder attribute.
        ''' </summary>
        <ComponentModel.Category("Properties")>
        Public Property OfflineRootFolder() As String = String.Empty

        ''' <summary>
        ''' Loads the <see cref="OfflineRootFolder"/> from the locally stored client configuration file
        ''' </summary>
        Public Shared Function LoadOfflineRootFolder() As String

            Dim rootLocation As String = Providers.Offline.OfflineStorage.ClientConfigurationOfflinePath
            ' An empty path or a missing file returns an empty string before any read is
            ' attempted.
            If String.IsNullOrEmpty(rootLocation) OrElse Not IO.File.Exists(rootLocation) Then Return String.Empty

            Try
                Dim config As String
                ' The reader decodes as UTF-8, but because the third argument is True it follows a
                ' byte order mark if the file has one.
                Using reader As New IO.StreamReader(rootLocation, System.Text.Encoding.UTF8, True)
                    config = reader.ReadToEnd()
                End Using

                ' Whitespace-only content would fail to parse, so it returns empty here before
                ' LoadXml is reached.
                If String.IsNullOrWhiteSpace(config) Then Return String.Empty

                ' Built with no provider; the instance is used only to run UnPackXml and is never
                ' saved.
                Dim client As New ClientConfiguration(Nothing) With {
                    .Xml = config
                }

                client.UnPackXml()

                Return client.OfflineRootFolder

            Catch
                ' Any failure, whether from reading the file or from LoadXml on malformed text,
                ' returns an empty string. Callers therefore cannot tell a corrupt file from one
                ' with no folder set.
                Return String.Empty
            End Try



        End Function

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

            SetAttribute(xmlChildElement, "skipAssociationCheck", SkipAssociationCheck)
            SetAttribute(xmlChildElement, "supportCache", SupportCache)
            SetAttribute(xmlChildElement, "offlineRootFolder", OfflineRootFolder)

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

            If Not xmlRoot Is Nothing AndAlso xmlRoot.HasChildNodes AndAlso xmlRoot.ChildNodes.Count > 0 Then
                xmlChild = TryCast(xmlRoot.ChildNodes.Item(0), System.Xml.XmlElement)
            Else
                xmlChild = TryCast(xmlDoc.SelectSingleNode("/*"), System.Xml.XmlElement)
            End If

            If Not xmlChild Is Nothing Then
                ' Each attribute is read only when it is present, so absent ones keep the defaults
                ' True, True and String.Empty.
                If xmlChild.HasAttribute("skipAssociationCheck") Then SkipAssociationCheck = SerializableObject.GetBoolean(xmlChild, "skipAssociationCheck")
                If xmlChild.HasAttribute("supportCache") Then SupportCache = SerializableObject.GetBoolean(xmlChild, "supportCache")
                If xmlChild.HasAttribute("offlineRootFolder") Then OfflineRootFolder = SerializableObject.GetString(xmlChild, "offlineRootFolder")
            End If

        End Sub

    End Class

End Namespace
