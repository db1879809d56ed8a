' Holds the settings for the service shown as Generic Processing service: a sleep value, a log
' size limit and a service priority, the first and last exposed through ISleep and
' IServicePriority. PackXml writes them as attributes of an element named after the runtime type,
' inside an object root, and stores the text in Xml. UnPackXml parses Xml back the same way, so
' both methods must use the same attribute names.
Namespace Model.Configuration

    Public Class AutomaticDiscardingConfiguration
        Inherits Configuration
        Implements ISleep
        Implements IServicePriority

        Friend Sub New(provider As Provider)
            MyBase.New(provider)
            ' Setting Type keeps the instance consistent with the AutomaticDiscarding case in
            ' Configuration.Create.
            Type = ConfigurationEnum.AutomaticDiscarding
        End Sub

        Public Overrides ReadOnly Property Name As String
            Get
                Return "Generic Processing service"
            End Get
        End Property

        <ComponentModel.Category("Properties")>
        Public Property Sleep() As Integer = 60 Implements ISleep.Sleep
        <ComponentModel.Category("Properties")>
        Public Property ClearLogAtSizeMb() As Integer = 5
        <ComponentModel.Category("Properties")>
        Public Property ServicePriority() As Integer = 3 Implements IServicePriority.ServicePriority

        ''' <summary>
        ''' Packs the properties into the Xml
        ''' </summary>
        Public Overrides Sub PackXml()

            Dim xmlDoc As System.Xml.XmlDocument
            Dim xmlElement As System.Xml.XmlElement
            Dim xmlChildElement As System.Xml.XmlElement

            xmlDoc = New System.Xml.XmlDocument
            xmlElement = xmlDoc.CreateElement("object")
            ' Me.GetType.Name is the runtime class name, so a subclass would write a differently
            ' named element. UnPackXml takes the first child without checking its name.
            xmlChildElement = xmlElement.OwnerDocument.CreateElement(Me.GetType.Name)
            xmlElement.AppendChild(xmlChildElement)
            xmlDoc.AppendChild(xmlElement)

            SetAttribute(xmlChildElement, "sleep", Sleep)
            SetAttribute(xmlChildElement, "clearLogAtSizeMb", ClearLogAtSizeMb)
            SetAttribute(xmlChildElement, "servicePriority", ServicePriority)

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

            ' If there is no object wrapper with a child, the root element itself is read. A bare
            ' root, or an empty object element, therefore still yields attributes.
            If Not xmlRoot Is Nothing AndAlso xmlRoot.HasChildNodes AndAlso xmlRoot.ChildNodes.Count > 0 Then
                xmlChild = TryCast(xmlRoot.ChildNodes.Item(0), System.Xml.XmlElement)
            Else
                xmlChild = TryCast(xmlDoc.SelectSingleNode("/*"), System.Xml.XmlElement)
            End If

            If Not xmlChild Is Nothing Then
                ' Missing attributes leave the initializer defaults in place, such as Sleep 60 and
                ' ServicePriority 3.
                If xmlChild.HasAttribute("sleep") Then Sleep = SerializableObject.GetInteger(xmlChild, "sleep")
                If xmlChild.HasAttribute("clearLogAtSizeMb") Then ClearLogAtSizeMb = SerializableObject.GetInteger(xmlChild, "clearLogAtSizeMb")
                If xmlChild.HasAttribute("servicePriority") Then ServicePriority = SerializableObject.GetInteger(xmlChild, "servicePriority")
            End If

        End Sub

    End Class

End Namespace
