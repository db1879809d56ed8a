' Defines one settings class per background service, each derived from Configuration, with typed
' properties, field-initializer defaults and a fixed display Name. PackXml turns the current
' property values into an XML string: a root element named object wrapping one child element named
' after the class, with one attribute per setting. It stores that string in the inherited Xml
' property. UnPackXml parses Xml back and assigns only the attributes it finds. A save therefore
' runs set properties, PackXml, then persist Xml, and a load runs fill Xml, UnPackXml, then read
' properties.
Imports GartaNia.Fundamentals.Model

Namespace Model.Configuration

    ''' <summary>
    ''' Holds a Sleep value (default 20) and a ClearLogAtSizeMb threshold (default 5), round-tripped
    ''' through the sleep and clearLogAtSizeMb attributes; ISleep lets callers read Sleep without
    ''' knowing this concrete class.
    ''' </summary>
    Public Class MobileAlertsServiceConfiguration

        Inherits Configuration
        Implements ISleep

        ''' <summary>
        ''' Friend, so only code in the same assembly can create it; Type is assigned after the base
        ''' constructor returns, so the base constructor cannot see the MobileAlertsService value.
        ''' </summary>
        Friend Sub New(provider As Provider)
            MyBase.New(provider)
            Type = ConfigurationEnum.MobileAlertsService
        End Sub

        ''' <summary>
        ''' Fixed display text; PackXml never writes it, so changing it has no effect on stored XML
        ''' or on loading older XML.
        ''' </summary>
        Public Overrides ReadOnly Property Name As String
            Get
                Return "GartaNia mobile alerts Service"
            End Get
        End Property

        ''' <summary>
        ''' Backing default, kept until a caller assigns Sleep or UnPackXml finds a sleep attribute.
        ''' </summary>
        Private _Sleep As Integer = 20
        ''' <summary>
        ''' The Category attribute groups this under Properties in designers such as a property
        ''' grid; the setter has no range check, so zero or negative values are stored as given.
        ''' </summary>
        <ComponentModel.Category("Properties")> Public Property Sleep As Integer Implements ISleep.Sleep
            Get
                Return _Sleep
            End Get
            Set(value As Integer)
                _Sleep = value
            End Set
        End Property


        ''' <summary>
        ''' Default 5, kept whenever the stored XML lacks a clearLogAtSizeMb attribute.
        ''' </summary>
        Private _ClearLogAtSizeMb As Integer = 5
        <ComponentModel.Category("Properties")> Public Property ClearLogAtSizeMb As Integer
            Get
                Return _ClearLogAtSizeMb
            End Get
            Set(value As Integer)
                _ClearLogAtSizeMb = value
            End Set
        End Property


        ''' <summary>
        ''' Builds a new document on every call, so the previous Xml string is replaced as a whole
        ''' rather than merged with new values.
        ''' </summary>
        Public Overrides Sub PackXml()
            Dim xmlDocument As New Xml.XmlDocument
            Dim rootXmlElement As System.Xml.XmlElement = xmlDocument.CreateElement("object")
            ' The child element takes its name from the runtime type, here
            ' MobileAlertsServiceConfiguration; UnPackXml never checks that name, so renaming the
            ' class does not stop existing XML from loading.
            Dim xmlElement As System.Xml.XmlElement = rootXmlElement.OwnerDocument.CreateElement(Me.GetType().Name)
            rootXmlElement.AppendChild(xmlElement)
            ' The root must be attached to the document before OuterXml is read, or OuterXml would
            ' be empty.
            xmlDocument.AppendChild(rootXmlElement)

            ' These attribute names must match, letter for letter and in case, the names UnPackXml
            ' tests with HasAttribute; how the integer is turned into text is left to
            ' SetAttribute.
            SetAttribute(xmlElement, "sleep", Sleep)
            SetAttribute(xmlElement, "clearLogAtSizeMb", ClearLogAtSizeMb)

            ' With the defaults, the result is an object root wrapping a
            ' MobileAlertsServiceConfiguration element that carries sleep for 20 and
            ' clearLogAtSizeMb for 5.
            Me.Xml = xmlDocument.OuterXml
        End Sub

        ''' <summary>
        ''' Reads Me.Xml back into the properties; malformed XML makes LoadXml throw before any
        ''' property is assigned, so a failed load leaves every value as it was.
        ''' </summary>
        Public Overrides Sub UnPackXml()

            Dim doc As New Xml.XmlDocument
            doc.LoadXml(Me.Xml)
            ' Evaluated against the document node, so this matches only when the root element
            ' itself is named object; any other root gives Nothing here.
            Dim parentXmlElement As System.Xml.XmlElement = TryCast(doc.SelectSingleNode("object"), System.Xml.XmlElement)
            Dim xmlElement As System.Xml.XmlElement
            ' Two shapes are accepted: the nested form PackXml writes, whose first child carries
            ' the attributes, and a flat form whose root carries them. For example, a root named
            ' object with no children fails this test and is then read itself through the other
            ' branch.
            If Not parentXmlElement Is Nothing AndAlso parentXmlElement.HasChildNodes AndAlso parentXmlElement.ChildNodes.Count > 0 Then
                ' If the first child node is not an element, such as a comment, TryCast returns
                ' Nothing and nothing below runs.
                xmlElement = TryCast(parentXmlElement.ChildNodes(0), System.Xml.XmlElement)
            Else
                xmlElement = TryCast(doc.SelectSingleNode("/*"), System.Xml.XmlElement)
            End If

            ' Each attribute is applied only when present, so a missing one keeps the current
            ' value, which right after construction is the field default.
            If Not xmlElement Is Nothing Then
                If xmlElement.HasAttribute("sleep") Then
                    ' Assigned through the property rather than the field, so any logic in the
                    ' setter also applies to loaded values; parsing the text is left to
                    ' GetInteger.
                    Sleep = SerializableObject.GetInteger(xmlElement, "sleep")
                End If
                If xmlElement.HasAttribute("clearLogAtSizeMb") Then
                    ClearLogAtSizeMb = SerializableObject.GetInteger(xmlElement, "clearLogAtSizeMb")
                End If
            End If


        End Sub

    End Class

    ''' <summary>
    ''' Settings for the mobile server with one string, TempMobileLocation, stored in a lowercase
    ''' tempmobilelocation attribute; it implements neither ISleep nor IServicePriority.
    ''' </summary>
    Public Class MobileConfiguration

        Inherits Configuration

        Friend Sub New(provider As Provider)
            MyBase.New(provider)
            ' Marks this object as the MobileService kind; the value is set after MyBase.New, as
            ' in every class here.
            Type = ConfigurationEnum.MobileService
        End Sub

        Public Overrides ReadOnly Property Name As String
            Get
                Return "GartaNia mobile server"
            End Get
        End Property

        ''' <summary>
        ''' Default share path used until it is overwritten; the string is neither checked nor
        ''' normalised here, and the setter accepts any text.
        ''' </summary>
        Private _TempMobileLocation As String = "\\fileserver.example\Share\MobileShare"
        <ComponentModel.Category("Properties")> Public Property TempMobileLocation As String
            Get
                Return _TempMobileLocation
            End Get
            Set(value As String)
                _TempMobileLocation = value
            End Set
        End Property


        ''' <summary>
        ''' Same document layout as the other classes, with a child element named
        ''' MobileConfiguration and a single attribute.
        ''' </summary>
        Public Overrides Sub PackXml()
            Dim xmlDocument As New Xml.XmlDocument
            Dim rootXmlElement As System.Xml.XmlElement = xmlDocument.CreateElement("object")
            Dim xmlElement As System.Xml.XmlElement = rootXmlElement.OwnerDocument.CreateElement(Me.GetType().Name)
            rootXmlElement.AppendChild(xmlElement)
            xmlDocument.AppendChild(rootXmlElement)

            ' The attribute name is all lowercase, unlike the camel-case names of the other
            ' classes; UnPackXml uses the same spelling, and the two must stay identical.
            SetAttribute(xmlElement, "tempmobilelocation", TempMobileLocation)

            ' Replaces the whole Xml string, so anything else stored in it earlier is lost.
            Me.Xml = xmlDocument.OuterXml
        End Sub

        ''' <summary>
        ''' Accepts either the nested or the flat layout, exactly as in the other classes.
        ''' </summary>
        Public Overrides Sub UnPackXml()

            Dim doc As New Xml.XmlDocument
            doc.LoadXml(Me.Xml)
            Dim parentXmlElement As System.Xml.XmlElement = TryCast(doc.SelectSingleNode("object"), System.Xml.XmlElement)
            Dim xmlElement As System.Xml.XmlElement
            If Not parentXmlElement Is Nothing AndAlso parentXmlElement.HasChildNodes AndAlso parentXmlElement.ChildNodes.Count > 0 Then
                xmlElement = TryCast(parentXmlElement.ChildNodes(0), System.Xml.XmlElement)
            Else
                xmlElement = TryCast(doc.SelectSingleNode("/*"), System.Xml.XmlElement)
            End If

            If Not xmlElement Is Nothing Then
                ' Without this attribute the default share path stays in place, so an empty
                ' settings element still yields a usable value.
                If xmlElement.HasAttribute("tempmobilelocation") Then
                    TempMobileLocation = SerializableObject.GetString(xmlElement, "tempmobilelocation")
                End If
            End If


        End Sub

    End Class

    ''' <summary>
    ''' Settings with Sleep (default 60), ClearLogAtSizeMb (5), ServicePriority (3) and a TempFolder
    ''' string (default Temp); it implements both ISleep and IServicePriority.
    ''' </summary>
    Public Class ngDPServiceConfiguration

        Inherits Configuration
        Implements ISleep, IServicePriority

        Friend Sub New(provider As Provider)
            MyBase.New(provider)
            Type = ConfigurationEnum.ngDPService
        End Sub

        Public Overrides ReadOnly Property Name As String
            Get
                Return "GartaNia Digital Post Service"
            End Get
        End Property

        ''' <summary>
        ''' Default 60, three times the default Sleep of the mobile alerts and notification classes.
        ''' </summary>
        Private _Sleep As Integer = 60
        <ComponentModel.Category("Properties")> Public Property Sleep As Integer Implements ISleep.Sleep
            Get
                Return _Sleep
            End Get
            Set(value As Integer)
                _Sleep = value
            End Set
        End Property


        Private _ClearLogAtSizeMb As Integer = 5
        <ComponentModel.Category("Properties")> Public Property ClearLogAtSizeMb As Integer
            Get
                Return _ClearLogAtSizeMb
            End Get
            Set(value As Integer)
                _ClearLogAtSizeMb = value
            End Set
        End Property


        ''' <summary>
        ''' Exposed through IServicePriority so callers can compare priorities across classes; no
        ''' range is enforced, so any Integer round-trips.
        ''' </summary>
        Private _ServicePriority As Integer = 3
        <ComponentModel.Category("Properties")> Public Property ServicePriority As Integer Implements IServicePriority.ServicePriority
            Get
                Return _ServicePriority
            End Get
            Set(value As Integer)
                _ServicePriority = value
            End Set
        End Property


        ''' <summary>
        ''' A bare folder name by default, with no path or existence checks; an empty string is
        ''' stored as given.
        ''' </summary>
        Private _TempFolder As String = "Temp"
        <ComponentModel.Category("Properties")> Public Property TempFolder As String
            Get
                Return _TempFolder
            End Get
            Set(value As String)
                _TempFolder = value
            End Set
        End Property


        ''' <summary>
        ''' Writes all four settings, so a later UnPackXml restores each of them from this one
        ''' element.
        ''' </summary>
        Public Overrides Sub PackXml()
            Dim xmlDocument As New Xml.XmlDocument
            Dim rootXmlElement As System.Xml.XmlElement = xmlDocument.CreateElement("object")
            Dim xmlElement As System.Xml.XmlElement = rootXmlElement.OwnerDocument.CreateElement(Me.GetType().Name)
            rootXmlElement.AppendChild(xmlElement)
            xmlDocument.AppendChild(rootXmlElement)

            SetAttribute(xmlElement, "sleep", Sleep)
            SetAttribute(xmlElement, "clearLogAtSizeMb", ClearLogAtSizeMb)
            SetAttribute(xmlElement, "servicePriority", ServicePriority)
            ' The camel-case tempFolder name must match the HasAttribute test below exactly,
            ' because XML attribute lookup is case-sensitive.
            SetAttribute(xmlElement, "tempFolder", TempFolder)

            Me.Xml = xmlDocument.OuterXml
        End Sub

        ''' <summary>
        ''' Any subset of the four attributes may be present; each absent one keeps its current
        ''' value.
        ''' </summary>
        Public Overrides Sub UnPackXml()

            Dim doc As New Xml.XmlDocument
            doc.LoadXml(Me.Xml)
            Dim parentXmlElement As System.Xml.XmlElement = TryCast(doc.SelectSingleNode("object"), System.Xml.XmlElement)
            Dim xmlElement As System.Xml.XmlElement
            If Not parentXmlElement Is Nothing AndAlso parentXmlElement.HasChildNodes AndAlso parentXmlElement.ChildNodes.Count > 0 Then
                xmlElement = TryCast(parentXmlElement.ChildNodes(0), System.Xml.XmlElement)
            Else
                xmlElement = TryCast(doc.SelectSingleNode("/*"), System.Xml.XmlElement)
            End If

            If Not xmlElement Is Nothing Then
                If xmlElement.HasAttribute("sleep") Then
                    Sleep = SerializableObject.GetInteger(xmlElement, "sleep")
                End If
                If xmlElement.HasAttribute("clearLogAtSizeMb") Then
                    ClearLogAtSizeMb = SerializableObject.GetInteger(xmlElement, "clearLogAtSizeMb")
                End If
                If xmlElement.HasAttribute("servicePriority") Then
                    ServicePriority = SerializableObject.GetInteger(xmlElement, "servicePriority")
                End If
                ' Strings are read with GetString and integers with GetInteger, matching the type
                ' of each property.
                If xmlElement.HasAttribute("tempFolder") Then
                    TempFolder = SerializableObject.GetString(xmlElement, "tempFolder")
                End If
            End If


        End Sub

    End Class

    ''' <summary>
    ''' Settings for the notification service: Sleep (default 20) and a WebServerURL string that
    ''' starts empty; it implements ISleep only.
    ''' </summary>
    Public Class NotificationConfiguration

        Inherits Configuration
        Implements ISleep

        Friend Sub New(provider As Provider)
            MyBase.New(provider)
            Type = ConfigurationEnum.NotificationService
        End Sub

        Public Overrides ReadOnly Property Name As String
            Get
                Return "Notification service"
            End Get
        End Property

        Private _Sleep As Integer = 20
        <ComponentModel.Category("Properties")> Public Property Sleep As Integer Implements ISleep.Sleep
            Get
                Return _Sleep
            End Get
            Set(value As Integer)
                _Sleep = value
            End Set
        End Property

        ''' <summary>
        ''' Empty by default, and the setter accepts any string without validation, so an unset URL
        ''' round-trips as an empty value.
        ''' </summary>
        Private _WebServerURL As String = ""
        <ComponentModel.Category("Properties")> Public Property WebServerURL As String
            Get
                Return _WebServerURL
            End Get
            Set(value As String)
                _WebServerURL = value
            End Set
        End Property


        ''' <summary>
        ''' Produces an object root wrapping a NotificationConfiguration element with sleep and
        ''' webServerURL attributes.
        ''' </summary>
        Public Overrides Sub PackXml()
            Dim xmlDocument As New Xml.XmlDocument
            Dim rootXmlElement As System.Xml.XmlElement = xmlDocument.CreateElement("object")
            Dim xmlElement As System.Xml.XmlElement = rootXmlElement.OwnerDocument.CreateElement(Me.GetType().Name)
            rootXmlElement.AppendChild(xmlElement)
            xmlDocument.AppendChild(rootXmlElement)

            SetAttribute(xmlElement, "sleep", Sleep)
            ' The attribute name keeps URL in uppercase; reading and writing must use the same
            ' casing.
            SetAttribute(xmlElement, "webServerURL", WebServerURL)

            Me.Xml = xmlDocument.OuterXml
        End Sub

        ''' <summary>
        ''' Same two-branch lookup as the other classes; a document whose root is neither object nor
        ''' a flat settings element still loads, but only attributes on that root are considered.
        ''' </summary>
        Public Overrides Sub UnPackXml()

            Dim doc As New Xml.XmlDocument
            doc.LoadXml(Me.Xml)
            Dim parentXmlElement As System.Xml.XmlElement = TryCast(doc.SelectSingleNode("object"), System.Xml.XmlElement)
            Dim xmlElement As System.Xml.XmlElement
            If Not parentXmlElement Is Nothing AndAlso parentXmlElement.HasChildNodes AndAlso parentXmlElement.ChildNodes.Count > 0 Then
                xmlElement = TryCast(parentXmlElement.ChildNodes(0), System.Xml.XmlElement)
            Else
                xmlElement = TryCast(doc.SelectSingleNode("/*"), System.Xml.XmlElement)
            End If

            If Not xmlElement Is Nothing Then
                If xmlElement.HasAttribute("sleep") Then
                    Sleep = SerializableObject.GetInteger(xmlElement, "sleep")
                End If
                ' If webServerURL is absent, an earlier URL set on this object is kept rather than
                ' being cleared.
                If xmlElement.HasAttribute("webServerURL") Then
                    WebServerURL = SerializableObject.GetString(xmlElement, "webServerURL")
                End If
            End If


        End Sub

    End Class

    ''' <summary> Permission change tracker 
    ''' </summary>
    Public Class PermisisonChangeTrackerConfiguration

        Inherits Configuration
        Implements ISleep

        ''' <summary>
        ''' Sets Type to the PermisisonChangeTracker member, spelled the same way as the class.
        ''' </summary>
        Friend Sub New(provider As Provider)
            MyBase.New(provider)
            Type = ConfigurationEnum.PermisisonChangeTracker
        End Sub

        Public Overrides ReadOnly Property Name As String
            Get
                Return "Permission change tracking service"
            End Get
        End Property

        ''' <summary>
        ''' Default 60, the same as the signing and the ngDP settings.
        ''' </summary>
        Private _Sleep As Integer = 60
        <ComponentModel.Category("Properties")> Public Property Sleep As Integer Implements ISleep.Sleep
            Get
                Return _Sleep
            End Get
            Set(value As Integer)
                _Sleep = value
            End Set
        End Property


        Private _ClearLogAtSizeMb As Integer = 5
        <ComponentModel.Category("Properties")> Public Property ClearLogAtSizeMb As Integer
            Get
                Return _ClearLogAtSizeMb
            End Get
            Set(value As Integer)
                _ClearLogAtSizeMb = value
            End Set
        End Property


        ''' <summary>
        ''' Writes sleep and clearLogAtSizeMb under an element named
        ''' PermisisonChangeTrackerConfiguration, the class name as spelled.
        ''' </summary>
        Public Overrides Sub PackXml()
            Dim xmlDocument As New Xml.XmlDocument
            Dim rootXmlElement As System.Xml.XmlElement = xmlDocument.CreateElement("object")
            Dim xmlElement As System.Xml.XmlElement = rootXmlElement.OwnerDocument.CreateElement(Me.GetType().Name)
            rootXmlElement.AppendChild(xmlElement)
            xmlDocument.AppendChild(rootXmlElement)

            SetAttribute(xmlElement, "sleep", Sleep)
            SetAttribute(xmlElement, "clearLogAtSizeMb", ClearLogAtSizeMb)

            Me.Xml = xmlDocument.OuterXml
        End Sub

        ''' <summary>
        ''' A load with neither attribute present leaves both values unchanged without raising an
        ''' error.
        ''' </summary>
        Public Overrides Sub UnPackXml()

            Dim doc As New Xml.XmlDocument
            doc.LoadXml(Me.Xml)
            Dim parentXmlElement As System.Xml.XmlElement = TryCast(doc.SelectSingleNode("object"), System.Xml.XmlElement)
            Dim xmlElement As System.Xml.XmlElement
            If Not parentXmlElement Is Nothing AndAlso parentXmlElement.HasChildNodes AndAlso parentXmlElement.ChildNodes.Count > 0 Then
                xmlElement = TryCast(parentXmlElement.ChildNodes(0), System.Xml.XmlElement)
            Else
                xmlElement = TryCast(doc.SelectSingleNode("/*"), System.Xml.XmlElement)
            End If

            If Not xmlElement Is Nothing Then
                If xmlElement.HasAttribute("sleep") Then
                    Sleep = SerializableObject.GetInteger(xmlElement, "sleep")
                End If
                If xmlElement.HasAttribute("clearLogAtSizeMb") Then
                    ClearLogAtSizeMb = SerializableObject.GetInteger(xmlElement, "clearLogAtSizeMb")
                End If
            End If


        End Sub

    End Class

    ''' <summary>
    ''' Settings for the property monitor: Sleep (10), ServicePriority (3), TimeOut (1800) and
    ''' ClearLogAtSizeMb (5), with both interfaces implemented.
    ''' </summary>
    Public Class PropertyMonitorConfiguration

        Inherits Configuration
        Implements ISleep, IServicePriority

        Friend Sub New(provider As Provider)
            MyBase.New(provider)
            ' Uses the enum member Property, whose name differs from the class name.
            Type = ConfigurationEnum.Property
        End Sub

        Public Overrides ReadOnly Property Name As String
            Get
                Return "Property monitor service"
            End Get
        End Property

        Private _Sleep As Integer = 10
        <ComponentModel.Category("Properties")> Public Property Sleep As Integer Implements ISleep.Sleep
            Get
                Return _Sleep
            End Get
            Set(value As Integer)
                _Sleep = value
            End Set
        End Property


        Private _ServicePriority As Integer = 3
        <ComponentModel.Category("Properties")> Public Property ServicePriority As Integer Implements IServicePriority.ServicePriority
            Get
                Return _ServicePriority
            End Get
            Set(value As Integer)
                _ServicePriority = value
            End Set
        End Property


        ''' <summary>
        ''' Default 1800; the class attaches no unit to the value, it only stores and serializes it.
        ''' </summary>
        Private _TimeOut As Integer = 1800
        <ComponentModel.Category("Properties")> Public Property TimeOut As Integer
            Get
                Return _TimeOut
            End Get
            Set(value As Integer)
                _TimeOut = value
            End Set
        End Property

        Private _ClearLogAtSizeMb As Integer = 5
        <ComponentModel.Category("Properties")> Public Property ClearLogAtSizeMb As Integer
            Get
                Return _ClearLogAtSizeMb
            End Get
            Set(value As Integer)
                _ClearLogAtSizeMb = value
            End Set
        End Property


        ''' <summary>
        ''' Attribute order here differs from other classes, which does not matter because UnPackXml
        ''' looks each attribute up by name.
        ''' </summary>
        Public Overrides Sub PackXml()
            Dim xmlDocument As New Xml.XmlDocument
            Dim rootXmlElement As System.Xml.XmlElement = xmlDocument.CreateElement("object")
            Dim xmlElement As System.Xml.XmlElement = rootXmlElement.OwnerDocument.CreateElement(Me.GetType().Name)
            rootXmlElement.AppendChild(xmlElement)
            xmlDocument.AppendChild(rootXmlElement)

            SetAttribute(xmlElement, "sleep", Sleep)
            SetAttribute(xmlElement, "servicePriority", ServicePriority)
            SetAttribute(xmlElement, "timeOut", TimeOut)
            SetAttribute(xmlElement, "clearLogAtSizeMb", ClearLogAtSizeMb)

            Me.Xml = xmlDocument.OuterXml
        End Sub

        ''' <summary>
        ''' Restores the four settings independently, so a document holding only timeOut changes
        ''' TimeOut and nothing else.
        ''' </summary>
        Public Overrides Sub UnPackXml()

            Dim doc As New Xml.XmlDocument
            doc.LoadXml(Me.Xml)
            Dim parentXmlElement As System.Xml.XmlElement = TryCast(doc.SelectSingleNode("object"), System.Xml.XmlElement)
            Dim xmlElement As System.Xml.XmlElement
            If Not parentXmlElement Is Nothing AndAlso parentXmlElement.HasChildNodes AndAlso parentXmlElement.ChildNodes.Count > 0 Then
                xmlElement = TryCast(parentXmlElement.ChildNodes(0), System.Xml.XmlElement)
            Else
                xmlElement = TryCast(doc.SelectSingleNode("/*"), System.Xml.XmlElement)
            End If

            If Not xmlElement Is Nothing Then
                If xmlElement.HasAttribute("sleep") Then
                    Sleep = SerializableObject.GetInteger(xmlElement, "sleep")
                End If
                If xmlElement.HasAttribute("servicePriority") Then
                    ServicePriority = SerializableObject.GetInteger(xmlElement, "servicePriority")
                End If
                If xmlElement.HasAttribute("timeOut") Then
                    TimeOut = SerializableObject.GetInteger(xmlElement, "timeOut")
                End If
                If xmlElement.HasAttribute("clearLogAtSizeMb") Then
                    ClearLogAtSizeMb = SerializableObject.GetInteger(xmlElement, "clearLogAtSizeMb")
                End If
            End If


        End Sub

    End Class

    ''' <summary>
    ''' Holds only Sleep (default 5) and ServicePriority (default 0), the lowest defaults for both
    ''' among these classes.
    ''' </summary>
    Public Class ReplyServiceConfiguration

        Inherits Configuration
        Implements ISleep, IServicePriority

        Friend Sub New(provider As Provider)
            MyBase.New(provider)
            Type = ConfigurationEnum.ReplyService
        End Sub

        Public Overrides ReadOnly Property Name As String
            Get
                Return "Reply service"
            End Get
        End Property

        Private _Sleep As Integer = 5
        <ComponentModel.Category("Properties")> Public Property Sleep As Integer Implements ISleep.Sleep
            Get
                Return _Sleep
            End Get
            Set(value As Integer)
                _Sleep = value
            End Set
        End Property

        ''' <summary>
        ''' Default 0, while the other priority defaults here are 1 or 3.
        ''' </summary>
        Private _ServicePriority As Integer = 0
        <ComponentModel.Category("Properties")> Public Property ServicePriority As Integer Implements IServicePriority.ServicePriority
            Get
                Return _ServicePriority
            End Get
            Set(value As Integer)
                _ServicePriority = value
            End Set
        End Property

        ''' <summary>
        ''' Writes two attributes, sleep and servicePriority, under a ReplyServiceConfiguration
        ''' element.
        ''' </summary>
        Public Overrides Sub PackXml()
            Dim xmlDocument As New Xml.XmlDocument
            Dim rootXmlElement As System.Xml.XmlElement = xmlDocument.CreateElement("object")
            Dim xmlElement As System.Xml.XmlElement = rootXmlElement.OwnerDocument.CreateElement(Me.GetType().Name)
            rootXmlElement.AppendChild(xmlElement)
            xmlDocument.AppendChild(rootXmlElement)

            SetAttribute(xmlElement, "sleep", Sleep)
            SetAttribute(xmlElement, "servicePriority", ServicePriority)

            Me.Xml = xmlDocument.OuterXml
        End Sub

        ''' <summary>
        ''' If the XML has the right shape but neither attribute, the defaults of 5 and 0 remain.
        ''' </summary>
        Public Overrides Sub UnPackXml()

            Dim doc As New Xml.XmlDocument
            doc.LoadXml(Me.Xml)
            Dim parentXmlElement As System.Xml.XmlElement = TryCast(doc.SelectSingleNode("object"), System.Xml.XmlElement)
            Dim xmlElement As System.Xml.XmlElement
            If Not parentXmlElement Is Nothing AndAlso parentXmlElement.HasChildNodes AndAlso parentXmlElement.ChildNodes.Count > 0 Then
                xmlElement = TryCast(parentXmlElement.ChildNodes(0), System.Xml.XmlElement)
            Else
                xmlElement = TryCast(doc.SelectSingleNode("/*"), System.Xml.XmlElement)
            End If

            If Not xmlElement Is Nothing Then
                If xmlElement.HasAttribute("sleep") Then
                    Sleep = SerializableObject.GetInteger(xmlElement, "sleep")
                End If
                If xmlElement.HasAttribute("servicePriority") Then
                    ServicePriority = SerializableObject.GetInteger(xmlElement, "servicePriority")
                End If
            End If

        End Sub

    End Class


    ''' <summary>
    ''' Settings for the signing service, where Sleep has a floor applied in the getter rather than
    ''' the setter; ClearLogAtSizeMb defaults to 5.
    ''' </summary>
    Public Class SigningServiceConfiguration

        Inherits Configuration
        Implements ISleep

        ''' <summary>
        ''' Serves both as the floor that the Sleep getter enforces and as the starting value of the
        ''' backing field.
        ''' </summary>
        Private Const MIN_SLEEP_SECONDS As Integer = 60

        Friend Sub New(provider As Provider)
            MyBase.New(provider)
            Type = ConfigurationEnum.SigningService
        End Sub


        Public Overrides ReadOnly Property Name As String
            Get
                Return "GartaNia Signing Service"
            End Get
        End Property


        ''' <summary>
        ''' Starts at the floor, so a new object reads Sleep as 60 without any clamping taking
        ''' effect.
        ''' </summary>
        Private _Sleep As Integer = MIN_SLEEP_SECONDS
        <ComponentModel.Category("Properties")> Public Property Sleep As Integer Implements ISleep.Sleep
            Get
                ' Clamp on read: a stored 30 reads as 60, while a stored 90 reads as 90. Every
                ' caller, including PackXml, sees the clamped value.
                Return If(_Sleep < MIN_SLEEP_SECONDS, MIN_SLEEP_SECONDS, _Sleep)
            End Get
            Set(value As Integer)
                ' The raw value is kept, so _Sleep may hold less than MIN_SLEEP_SECONDS; only
                ' reads through the property are lifted to the floor.
                _Sleep = value
            End Set
        End Property


        Private _ClearLogAtSizeMb As Integer = 5
        <ComponentModel.Category("Properties")> Public Property ClearLogAtSizeMb As Integer
            Get
                Return _ClearLogAtSizeMb
            End Get
            Set(value As Integer)
                _ClearLogAtSizeMb = value
            End Set
        End Property


        Public Overrides Sub PackXml()
            Dim xmlDocument As New Xml.XmlDocument
            Dim rootXmlElement As System.Xml.XmlElement = xmlDocument.CreateElement("object")
            Dim xmlElement As System.Xml.XmlElement = rootXmlElement.OwnerDocument.CreateElement(Me.GetType().Name)
            rootXmlElement.AppendChild(xmlElement)
            xmlDocument.AppendChild(rootXmlElement)

            ' Reads through the clamping getter, so a stored 30 is saved as 60 and saved XML never
            ' holds a sleep below MIN_SLEEP_SECONDS.
            SetAttribute(xmlElement, "sleep", Sleep)
            SetAttribute(xmlElement, "clearLogAtSizeMb", ClearLogAtSizeMb)

            Me.Xml = xmlDocument.OuterXml
        End Sub

        ''' <summary>
        ''' Loads values as written in the XML; clamping is applied only later, when Sleep is read.
        ''' </summary>
        Public Overrides Sub UnPackXml()

            Dim doc As New Xml.XmlDocument
            doc.LoadXml(Me.Xml)
            Dim parentXmlElement As System.Xml.XmlElement = TryCast(doc.SelectSingleNode("object"), System.Xml.XmlElement)
            Dim xmlElement As System.Xml.XmlElement
            If Not parentXmlElement Is Nothing AndAlso parentXmlElement.HasChildNodes AndAlso parentXmlElement.ChildNodes.Count > 0 Then
                xmlElement = TryCast(parentXmlElement.ChildNodes(0), System.Xml.XmlElement)
            Else
                xmlElement = TryCast(doc.SelectSingleNode("/*"), System.Xml.XmlElement)
            End If

            If Not xmlElement Is Nothing Then
                If xmlElement.HasAttribute("sleep") Then
                    ' A value below the floor, such as 15, is stored as 15 here and then reads
                    ' back as 60.
                    Sleep = SerializableObject.GetInteger(xmlElement, "sleep")
                End If
                If xmlElement.HasAttribute("clearLogAtSizeMb") Then
                    ClearLogAtSizeMb = SerializableObject.GetInteger(xmlElement, "clearLogAtSizeMb")
                End If
            End If

        End Sub

    End Class

    ''' <summary>
    ''' Settings for text extraction with six values: TempFolder (empty), ClearLogAtSizeMb (5),
    ''' Sleep (10), ServicePriority (3), TimeOut (1800) and MaximumDataSize (2).
    ''' </summary>
    Public Class TextExtractionConfiguration

        Inherits Model.Configuration.Configuration
        Implements ISleep, IServicePriority

        Friend Sub New(provider As Provider)
            MyBase.New(provider)
            ' Sets Type to TextExtraction so that this object is known as the text extraction
            ' kind.
            Type = ConfigurationEnum.TextExtraction
        End Sub


        Public Overrides ReadOnly Property Name As String
            Get
                Return "Text extraction service"
            End Get
        End Property


        ''' <summary>
        ''' Empty by default, unlike the Temp default of ngDPServiceConfiguration; nothing in this
        ''' class substitutes a folder when the value is empty.
        ''' </summary>
        Private _TempFolder As String = String.Empty
        <ComponentModel.Category("Properties")> Public Property TempFolder As String
            Get
                Return _TempFolder
            End Get
            Set(value As String)
                _TempFolder = value
            End Set
        End Property

        Private _ClearLogAtSizeMb As Integer = 5
        <ComponentModel.Category("Properties")> Public Property ClearLogAtSizeMb As Integer
            Get
                Return _ClearLogAtSizeMb
            End Get
            Set(value As Integer)
                _ClearLogAtSizeMb = value
            End Set
        End Property


        Private _Sleep As Integer = 10
        <ComponentModel.Category("Properties")> Public Property Sleep As Integer Implements Model.Configuration.ISleep.Sleep
            Get
                Return _Sleep
            End Get
            Set(value As Integer)
                _Sleep = value
            End Set
        End Property


        Private _ServicePriority As Integer = 3
        <ComponentModel.Category("Properties")> Public Property ServicePriority As Integer Implements Model.Configuration.IServicePriority.ServicePriority
            Get
                Return _ServicePriority
            End Get
            Set(value As Integer)
                _ServicePriority = value
            End Set
        End Property


        Private _TimeOut As Integer = 1800
        <ComponentModel.Category("Properties")> Public Property TimeOut As Integer
            Get
                Return _TimeOut
            End Get
            Set(value As Integer)
                _TimeOut = value
            End Set
        End Property


        ''' <summary>
        ''' Default 2; this class states no unit for the value and applies no bounds to it.
        ''' </summary>
        Private _MaximumDataSize As Integer = 2
        <ComponentModel.Category("Properties")> Public Property MaximumDataSize As Integer
            Get
                Return _MaximumDataSize
            End Get
            Set(value As Integer)
                _MaximumDataSize = value
            End Set
        End Property


        ''' <summary>
        ''' Writes all six settings as attributes of a TextExtractionConfiguration element.
        ''' </summary>
        Public Overrides Sub PackXml()
            Dim xmlDocument As New Xml.XmlDocument
            Dim rootXmlElement As System.Xml.XmlElement = xmlDocument.CreateElement("object")
            Dim xmlElement As System.Xml.XmlElement = rootXmlElement.OwnerDocument.CreateElement(Me.GetType().Name)
            rootXmlElement.AppendChild(xmlElement)
            xmlDocument.AppendChild(rootXmlElement)

            ' Attributes are written in declaration order, but loading looks each one up by name,
            ' so reordering these lines changes only the text of Xml.
            SetAttribute(xmlElement, "tempFolder", TempFolder)
            SetAttribute(xmlElement, "clearLogAtSizeMb", ClearLogAtSizeMb)
            SetAttribute(xmlElement, "sleep", Sleep)
            SetAttribute(xmlElement, "servicePriority", ServicePriority)
            SetAttribute(xmlElement, "timeOut", TimeOut)
            SetAttribute(xmlElement, "maximumDataSize", MaximumDataSize)

            Me.Xml = xmlDocument.OuterXml
        End Sub

        ''' <summary>
        ''' Reads each of the six attributes independently; any missing one keeps its current value.
        ''' </summary>
        Public Overrides Sub UnPackXml()

            Dim doc As New Xml.XmlDocument
            doc.LoadXml(Me.Xml)
            Dim parentXmlElement As System.Xml.XmlElement = TryCast(doc.SelectSingleNode("object"), System.Xml.XmlElement)
            Dim xmlElement As System.Xml.XmlElement
            If Not parentXmlElement Is Nothing AndAlso parentXmlElement.HasChildNodes AndAlso parentXmlElement.ChildNodes.Count > 0 Then
                xmlElement = TryCast(parentXmlElement.ChildNodes(0), System.Xml.XmlElement)
            Else
                xmlElement = TryCast(doc.SelectSingleNode("/*"), System.Xml.XmlElement)
            End If

            If Not xmlElement Is Nothing Then
                If xmlElement.HasAttribute("tempFolder") Then
                    TempFolder = SerializableObject.GetString(xmlElement, "tempFolder")
                End If
                If xmlElement.HasAttribute("clearLogAtSizeMb") Then
                    ClearLogAtSizeMb = SerializableObject.GetInteger(xmlElement, "clearLogAtSizeMb")
                End If
                If xmlElement.HasAttribute("sleep") Then
                    Sleep = SerializableObject.GetInteger(xmlElement, "sleep")
                End If
                If xmlElement.HasAttribute("servicePriority") Then
                    ServicePriority = SerializableObject.GetInteger(xmlElement, "servicePriority")
                End If
                If xmlElement.HasAttribute("timeOut") Then
                    TimeOut = SerializableObject.GetInteger(xmlElement, "timeOut")
                End If
                ' The maximumDataSize name must match the name written by PackXml, case included,
                ' or the stored value is silently ignored.
                If xmlElement.HasAttribute("maximumDataSize") Then
                    MaximumDataSize = SerializableObject.GetInteger(xmlElement, "maximumDataSize")
                End If
            End If

        End Sub

    End Class


    ''' <summary>
    ''' Thumbnail preview creation service
    ''' </summary>
    Public Class ThumbnailPreviewConfiguration

        Inherits Configuration
        Implements ISleep, IServicePriority

        ''' <summary>
        ''' Sets Type to ThumbnailPreviewCreation, the kind used for thumbnail preview settings.
        ''' </summary>
        Friend Sub New(provider As Provider)
            MyBase.New(provider)
            Type = ConfigurationEnum.ThumbnailPreviewCreation
        End Sub

        Public Overrides ReadOnly Property Name As String
            Get
                Return "Thumbnail preview creation service"
            End Get
        End Property

        Private _ClearLogAtSizeMb As Integer = 5
        <ComponentModel.Category("Properties")> Public Property ClearLogAtSizeMb As Integer
            Get
                Return _ClearLogAtSizeMb
            End Get
            Set(value As Integer)
                _ClearLogAtSizeMb = value
            End Set
        End Property


        Private _Sleep As Integer = 10
        <ComponentModel.Category("Properties")> Public Property Sleep As Integer Implements ISleep.Sleep
            Get
                Return _Sleep
            End Get
            Set(value As Integer)
                _Sleep = value
            End Set
        End Property


        ''' <summary>
        ''' Default 1, between the 0 of the reply settings and the 3 used elsewhere.
        ''' </summary>
        Private _ServicePriority As Integer = 1
        <ComponentModel.Category("Properties")> Public Property ServicePriority As Integer Implements IServicePriority.ServicePriority
            Get
                Return _ServicePriority
            End Get
            Set(value As Integer)
                _ServicePriority = value
            End Set
        End Property


        ''' <summary>
        ''' Default 6000, higher than the 1800 used by the property monitor, text extraction and
        ''' conversion settings.
        ''' </summary>
        Private _TimeOut As Integer = 6000
        <ComponentModel.Category("Properties")> Public Property TimeOut As Integer
            Get
                Return _TimeOut
            End Get
            Set(value As Integer)
                _TimeOut = value
            End Set
        End Property


        ''' <summary>
        ''' Default True; it is written through SetAttribute and read back with GetBoolean, so those
        ''' two must agree on how a Boolean is turned into text.
        ''' </summary>
        Private _SupportTemplatesOnly As Boolean = True
        <ComponentModel.Category("Properties")> Public Property SupportTemplatesOnly As Boolean
            Get
                Return _SupportTemplatesOnly
            End Get
            Set(value As Boolean)
                _SupportTemplatesOnly = value
            End Set
        End Property


        ''' <summary>
        ''' Default 20; zero or negative counts are stored as given, since the setter has no bound.
        ''' </summary>
        Private _MaxDocPreviewCount As Integer = 20
        <ComponentModel.Category("Properties")> Public Property MaxDocPreviewCount As Integer
            Get
                Return _MaxDocPreviewCount
            End Get
            Set(value As Integer)
                _MaxDocPreviewCount = value
            End Set
        End Property


        ''' <summary>
        ''' Writes six attributes, beginning with the Boolean supportTemplatesOnly.
        ''' </summary>
        Public Overrides Sub PackXml()
            Dim xmlDocument As New Xml.XmlDocument
            Dim rootXmlElement As System.Xml.XmlElement = xmlDocument.CreateElement("object")
            Dim xmlElement As System.Xml.XmlElement = rootXmlElement.OwnerDocument.CreateElement(Me.GetType().Name)
            rootXmlElement.AppendChild(xmlElement)
            xmlDocument.AppendChild(rootXmlElement)

            SetAttribute(xmlElement, "supportTemplatesOnly", SupportTemplatesOnly)
            SetAttribute(xmlElement, "clearLogAtSizeMb", ClearLogAtSizeMb)
            SetAttribute(xmlElement, "sleep", Sleep)
            SetAttribute(xmlElement, "servicePriority", ServicePriority)
            SetAttribute(xmlElement, "timeOut", TimeOut)
            SetAttribute(xmlElement, "maxDocPreviewCount", MaxDocPreviewCount)

            Me.Xml = xmlDocument.OuterXml
        End Sub

        ''' <summary>
        ''' Same two-branch element lookup as the other classes; each attribute then applies only if
        ''' present.
        ''' </summary>
        Public Overrides Sub UnPackXml()

            Dim doc As New Xml.XmlDocument
            doc.LoadXml(Me.Xml)
            Dim parentXmlElement As System.Xml.XmlElement = TryCast(doc.SelectSingleNode("object"), System.Xml.XmlElement)
            Dim xmlElement As System.Xml.XmlElement
            If Not parentXmlElement Is Nothing AndAlso parentXmlElement.HasChildNodes AndAlso parentXmlElement.ChildNodes.Count > 0 Then
                xmlElement = TryCast(parentXmlElement.ChildNodes(0), System.Xml.XmlElement)
            Else
                xmlElement = TryCast(doc.SelectSingleNode("/*"), System.Xml.XmlElement)
            End If

            If Not xmlElement Is Nothing Then
                ' Without this attribute, SupportTemplatesOnly keeps its current value, which is
                ' True on a new object.
                If xmlElement.HasAttribute("supportTemplatesOnly") Then
                    SupportTemplatesOnly = SerializableObject.GetBoolean(xmlElement, "supportTemplatesOnly")
                End If
                If xmlElement.HasAttribute("clearLogAtSizeMb") Then
                    ClearLogAtSizeMb = SerializableObject.GetInteger(xmlElement, "clearLogAtSizeMb")
                End If
                If xmlElement.HasAttribute("sleep") Then
                    Sleep = SerializableObject.GetInteger(xmlElement, "sleep")
                End If
                If xmlElement.HasAttribute("servicePriority") Then
                    ServicePriority = SerializableObject.GetInteger(xmlElement, "servicePriority")
                End If
                If xmlElement.HasAttribute("timeOut") Then
                    TimeOut = SerializableObject.GetInteger(xmlElement, "timeOut")
                End If
                If xmlElement.HasAttribute("maxDocPreviewCount") Then
                    MaxDocPreviewCount = SerializableObject.GetInteger(xmlElement, "maxDocPreviewCount")
                End If
            End If


        End Sub

    End Class


    ''' <summary>
    ''' Settings whose display Name does not mention TIFF; they hold Sleep (10), ServicePriority (3)
    ''' and TimeOut (1800), with both interfaces implemented.
    ''' </summary>
    Public Class TIFFCreationConfiguration

        Inherits Configuration
        Implements ISleep, IServicePriority

        Friend Sub New(provider As Provider)
            MyBase.New(provider)
            ' Sets Type to TIFFCreation even though Name shows a different wording; code that
            ' picks this class does so by the enum value.
            Type = ConfigurationEnum.TIFFCreation
        End Sub

        Public Overrides ReadOnly Property Name As String
            Get
                Return "State Archiving Conversion Service"
            End Get
        End Property

        Private _Sleep As Integer = 10
        <ComponentModel.Category("Properties")> Public Property Sleep As Integer Implements ISleep.Sleep
            Get
                Return _Sleep
            End Get
            Set(value As Integer)
                _Sleep = value
            End Set
        End Property


        Private _ServicePriority As Integer = 3
        <ComponentModel.Category("Properties")> Public Property ServicePriority As Integer Implements IServicePriority.ServicePriority
            Get
                Return _ServicePriority
            End Get
            Set(value As Integer)
                _ServicePriority = value
            End Set
        End Property


        Private _TimeOut As Integer = 1800
        <ComponentModel.Category("Properties")> Public Property TimeOut As Integer
            Get
                Return _TimeOut
            End Get
            Set(value As Integer)
                _TimeOut = value
            End Set
        End Property

        ''' <summary>
        ''' Writes sleep, servicePriority and timeOut under a TIFFCreationConfiguration element.
        ''' </summary>
        Public Overrides Sub PackXml()
            Dim xmlDocument As New Xml.XmlDocument
            Dim rootXmlElement As System.Xml.XmlElement = xmlDocument.CreateElement("object")
            Dim xmlElement As System.Xml.XmlElement = rootXmlElement.OwnerDocument.CreateElement(Me.GetType().Name)
            rootXmlElement.AppendChild(xmlElement)
            xmlDocument.AppendChild(rootXmlElement)

            SetAttribute(xmlElement, "sleep", Sleep)
            SetAttribute(xmlElement, "servicePriority", ServicePriority)
            SetAttribute(xmlElement, "timeOut", TimeOut)

            Me.Xml = xmlDocument.OuterXml
        End Sub

        ''' <summary>
        ''' Restores the three values; malformed XML throws from LoadXml before any of them changes.
        ''' </summary>
        Public Overrides Sub UnPackXml()

            Dim doc As New Xml.XmlDocument
            doc.LoadXml(Me.Xml)
            Dim parentXmlElement As System.Xml.XmlElement = TryCast(doc.SelectSingleNode("object"), System.Xml.XmlElement)
            Dim xmlElement As System.Xml.XmlElement
            If Not parentXmlElement Is Nothing AndAlso parentXmlElement.HasChildNodes AndAlso parentXmlElement.ChildNodes.Count > 0 Then
                xmlElement = TryCast(parentXmlElement.ChildNodes(0), System.Xml.XmlElement)
            Else
                xmlElement = TryCast(doc.SelectSingleNode("/*"), System.Xml.XmlElement)
            End If

            If Not xmlElement Is Nothing Then
                If xmlElement.HasAttribute("sleep") Then
                    Sleep = SerializableObject.GetInteger(xmlElement, "sleep")
                End If
                If xmlElement.HasAttribute("servicePriority") Then
                    ServicePriority = SerializableObject.GetInteger(xmlElement, "servicePriority")
                End If
                ' If timeOut is absent, the current TimeOut stays in place, 1800 on a new object.
                If xmlElement.HasAttribute("timeOut") Then
                    TimeOut = SerializableObject.GetInteger(xmlElement, "timeOut")
                End If
            End If

        End Sub

    End Class


End Namespace
