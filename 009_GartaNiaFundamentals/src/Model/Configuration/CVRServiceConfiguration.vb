' Holds the settings for the CVR contact updater service, including a day and a time of
' synchronization, and converts them to and from the inherited Xml string. PackXml stores
' TimeSpans as tick counts and the day enum as its integer value. UnPackXml reverses both
' conversions and reads only the attributes that are present.
Namespace Model.Configuration

    Public Class CVRServiceConfiguration
        Inherits Configuration
        Implements ISleep
        Implements IServicePriority

        Friend Sub New(provider As Provider)
            MyBase.New(provider)
            Type = ConfigurationEnum.CVRServices
        End Sub

        ''' <summary>
        ''' Sunday through Saturday carry 0 to 6, the same numbers as System.DayOfWeek, while
        ''' Weekend is 7 and Everyday is 8. The Xml stores these numbers, so reordering or inserting
        ''' members changes what saved configurations mean.
        ''' </summary>
        Public Enum DaysEnum
            Sunday
            Monday
            Tuesday
            Wednesday
            Thursday
            Friday
            Saturday
            Weekend
            Everyday
        End Enum

        Public Overrides ReadOnly Property Name As String
            Get
                Return "Gartania CVR Contact Updater Service"
            End Get
        End Property

        <ComponentModel.Category("Properties")>
        Public Property Sleep() As Integer = 10 Implements ISleep.Sleep

        <ComponentModel.Category("Properties")>
        Public Property ServicePriority() As Integer = 3 Implements IServicePriority.ServicePriority

        <ComponentModel.Category("Properties")>
        Public Property TimeOut() As Integer = 1800

        <ComponentModel.Category("Properties")>
        Public Property DayOfSynchronization() As DaysEnum = DaysEnum.Everyday

        ''' <summary>
        ''' New TimeSpan(0, 60, 0) normalizes to one hour, 01:00:00.
        ''' </summary>
        <ComponentModel.Category("Properties")>
        Public Property TimeOfSynchronization() As TimeSpan = New TimeSpan(0, 60, 0)

        Public Overrides Sub PackXml()

            Dim xmlDoc As Xml.XmlDocument
            Dim xmlElement As System.Xml.XmlElement
            Dim xmlChildElement As System.Xml.XmlElement

            xmlDoc = New Xml.XmlDocument
            xmlElement = xmlDoc.CreateElement("object")
            xmlChildElement = xmlElement.OwnerDocument.CreateElement(Me.GetType.Name)
            xmlElement.AppendChild(xmlChildElement)
            xmlDoc.AppendChild(xmlElement)
            SetAttribute(xmlChildElement, "sleep", Sleep)
            SetAttribute(xmlChildElement, "servicePriority", ServicePriority)
            SetAttribute(xmlChildElement, "timeOut", TimeOut)
            SetAttribute(xmlChildElement, "timeOfSynchronization", TimeOfSynchronization.Ticks)
            ' The day is stored as an integer, so the default Everyday is written as 8.
            SetAttribute(xmlChildElement, "dayOfSynchronization", CInt(DayOfSynchronization))

            Xml = xmlDoc.OuterXml

        End Sub

        Public Overrides Sub UnPackXml()

            Dim xmlDoc As Xml.XmlDocument
            Dim xmlRoot As System.Xml.XmlElement
            Dim xmlChild As System.Xml.XmlElement

            xmlDoc = New Xml.XmlDocument
            xmlDoc.LoadXml(Xml)
            ' LoadXml throws on malformed Xml. Nothing here catches the exception, so it reaches
            ' the caller.
            xmlRoot = TryCast(xmlDoc.SelectSingleNode("object"), System.Xml.XmlElement)

            If Not xmlRoot Is Nothing AndAlso xmlRoot.HasChildNodes AndAlso xmlRoot.ChildNodes.Count > 0 Then
                xmlChild = TryCast(xmlRoot.ChildNodes.Item(0), System.Xml.XmlElement)
            Else
                xmlChild = TryCast(xmlDoc.SelectSingleNode("/*"), System.Xml.XmlElement)
            End If

            If Not xmlChild Is Nothing Then
                If xmlChild.HasAttribute("sleep") Then Sleep = SerializableObject.GetInteger(xmlChild, "sleep")
                If xmlChild.HasAttribute("servicePriority") Then ServicePriority = SerializableObject.GetInteger(xmlChild, "servicePriority")
                If xmlChild.HasAttribute("timeOut") Then TimeOut = SerializableObject.GetInteger(xmlChild, "timeOut")
                ' The tick count from the Xml rebuilds the TimeSpan exactly; 36,000,000,000 ticks
                ' gives back one hour.
                If xmlChild.HasAttribute("timeOfSynchronization") Then TimeOfSynchronization = New TimeSpan(SerializableObject.GetLong(xmlChild, "timeOfSynchronization"))
                ' CType does not range-check, so an integer outside 0 to 8 becomes an enum value
                ' with no named member.
                If xmlChild.HasAttribute("dayOfSynchronization") Then DayOfSynchronization = CType(SerializableObject.GetInteger(xmlChild, "dayOfSynchronization"), DaysEnum)
            End If

        End Sub

    End Class

End Namespace
