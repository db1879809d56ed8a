' Holds the settings of a dtSearch indexing service and persists them in the inherited Xml. The
' settings are poll sleep, the hour for compressing the index, word frequency thresholds for the
' document and contact dictionaries, a log size threshold in megabytes, service priority, an
' operation log switch and the maximum indexed word length. PackXml writes all eight as attributes
' of an element named after the runtime type inside an object root. UnPackXml parses Xml and
' overwrites only properties whose attributes exist, using GetBoolean for the one Boolean. The
' DisplayName and Description attributes supply labels and help text for a property grid.
Imports System.ComponentModel
Imports System.Xml

Namespace Model.Configuration

  Public Class dtSearchConfiguration
    Inherits Configuration
    Implements ISleep, IServicePriority

    ''' <summary>
    ''' Default sleep of 10, kept when unpacked Xml lacks a sleep attribute.
    ''' </summary>
    Private _Sleep As Integer = 10

    ''' <summary>
    ''' Hour when index should be compressed. Specify hour from 0 to 24
    ''' </summary>
    Private _CompressEveryDaytAtOclock As Integer = 0

    ''' <summary>
    ''' According to the Description text, a word enters the document dictionary once its count in
    ''' the index exceeds this value. With 10, a word seen 11 times qualifies and one seen 10 times
    ''' does not.
    ''' </summary>
    Private _FrequencyFilterForDocumentDictionary As Integer = 10

    ''' <summary>
    ''' The contact dictionary uses a lower default of 2, so by the same rule a contact word needs
    ''' at least 3 occurrences.
    ''' </summary>
    Private _FrequencyFilterForContactDictionary As Integer = 2

    Private _ClearLogAtSizeMb As Integer = 5

    Private _ServicePriority As Integer = 3

    ''' <summary>
    ''' Off by default; it is packed through SetAttribute as a Boolean and read back with GetBoolean
    ''' rather than GetInteger.
    ''' </summary>
    Private _EnableOperationLog As Boolean = False

    ''' <summary>
    ''' Default 40; the setter stores the given value as is, with no clamping.
    ''' </summary>
    Private _MaxWordLength As Integer = 40

    Friend Sub New(provider As Model.Provider)
      MyBase.New(provider)
      Me.Type = ConfigurationEnum.dtSearchIndexing
    End Sub

    Public Overrides ReadOnly Property Name As String
      Get
        Return "DtSearch indexing service"
      End Get
    End Property

    <Category("Properties")>
    Public Property Sleep As Integer Implements ISleep.Sleep
      Get
        Return _Sleep
      End Get
      Set(value As Integer)
        _Sleep = value
      End Set
    End Property

    ''' <summary>
    ''' The setter stores any integer unchanged, so an hour of 25 or -1 is kept and packed as given.
    ''' </summary>
    <Category("Properties")>
    <DisplayName("Compress index at, hour")>
    <Description("When index should be compressed. Specify hour from 0 to 24.")>
    Public Property CompressEveryDaytAtOclock As Integer
      Get
        Return _CompressEveryDaytAtOclock
      End Get
      Set(value As Integer)
        _CompressEveryDaytAtOclock = value
      End Set
    End Property

    <Category("Properties")>
    <DisplayName("Documents dictionary words filter")>
    <Description("Number of times particular word occurs in the index is greater than this value, then word will be added to dictionary")>
    Public Property FrequencyFilterForDocumentDictionary As Integer
      Get
        Return _FrequencyFilterForDocumentDictionary
      End Get
      Set(value As Integer)
        _FrequencyFilterForDocumentDictionary = value
      End Set
    End Property

    <Category("Properties")>
    <DisplayName("Contacts dictionary words filter")>
    <Description("Number of times particular word occurs in the index is greater than this value, then word will be added to dictionary")>
    Public Property FrequencyFilterForContactDictionary As Integer
      Get
        Return _FrequencyFilterForContactDictionary
      End Get
      Set(value As Integer)
        _FrequencyFilterForContactDictionary = value
      End Set
    End Property

    <Category("Properties")>
    Public Property ClearLogAtSizeMb As Integer
      Get
        Return _ClearLogAtSizeMb
      End Get
      Set(value As Integer)
        _ClearLogAtSizeMb = value
      End Set
    End Property


    <System.ComponentModel.Category("Properties")>
    Public Property ServicePriority As Integer Implements IServicePriority.ServicePriority
      Get
        Return _ServicePriority
      End Get
      Set(value As Integer)
        _ServicePriority = value
      End Set
    End Property

    <Category("Properties")>
    <DisplayName("Write to operation log")>
    <Description("Enables writing to text log, which is stored in service folder")>
    Public Property EnableOperationLog As Boolean
      Get
        Return _EnableOperationLog
      End Get
      Set(value As Boolean)
        _EnableOperationLog = value
      End Set
    End Property

    <Category("Properties")>
    <DisplayName("Maximum word length")>
    <Description("Words longer than the MaxWordLength will be truncated when indexing. The default MaxWordLength is 40. The maximum value is 128.")>
    Public Property MaxWordLength As Integer
      Get
        Return _MaxWordLength
      End Get
      Set(value As Integer)
        _MaxWordLength = value
      End Set
    End Property

    ''' <summary>
    ''' The attribute key compressEveryDaytAtOclock keeps the property's spelling and must match the
    ''' key read in UnPackXml exactly, since lookups are by name.
    ''' </summary>
    Public Overrides Sub PackXml()

      ' create xml of configuration
      Dim document = New XmlDocument()
      Dim root = document.CreateElement("object")
      Dim element = root.OwnerDocument.CreateElement(Me.GetType.Name)
      root.AppendChild(element)

      document.AppendChild(root)

      Me.SetAttribute(element, "sleep", Me.Sleep)

      Me.SetAttribute(element, "compressEveryDaytAtOclock", Me.CompressEveryDaytAtOclock)

      Me.SetAttribute(element, "frequencyFilterForDocumentDictionary", Me.FrequencyFilterForDocumentDictionary)

      Me.SetAttribute(element, "frequencyFilterForContactDictionary", Me.FrequencyFilterForContactDictionary)

      Me.SetAttribute(element, "clearLogAtSizeMb", Me.ClearLogAtSizeMb)

      Me.SetAttribute(element, "servicePriority", Me.ServicePriority)

      Me.SetAttribute(element, "enableOperationLog", Me.EnableOperationLog)

      Me.SetAttribute(element, "maxWordLength", Me.MaxWordLength)

      Xml = document.OuterXml

    End Sub

    Public Overrides Sub UnPackXml()

      Dim document = New XmlDocument
      document.LoadXml(Xml)
      Dim element As XmlElement
      Dim node = TryCast(document.SelectSingleNode("object"), XmlElement)
      ' Takes the first child of the object root whatever its name, or the document element when
      ' the root has none, so a flat layout with attributes on the root also loads. LoadXml throws
      ' XmlException first if Xml is empty or malformed.
      If (Not (node Is Nothing)) AndAlso node.HasChildNodes AndAlso (node.ChildNodes.Count > 0) Then
        element = TryCast(node.ChildNodes(0), XmlElement)
      Else
        element = TryCast(document.SelectSingleNode("/*"), XmlElement)
      End If

      ' When the first child is not an element, TryCast gives Nothing and all eight properties
      ' keep their current values.
      If (Not (element Is Nothing)) Then

        If (element.HasAttribute("sleep")) Then
          Me.Sleep = SerializableObject.GetInteger(element, "sleep")
        End If

        If element.HasAttribute("compressEveryDaytAtOclock") Then
          Me.CompressEveryDaytAtOclock = SerializableObject.GetInteger(element, "compressEveryDaytAtOclock")
        End If

        If element.HasAttribute("frequencyFilterForDocumentDictionary") Then
          Me.FrequencyFilterForDocumentDictionary = SerializableObject.GetInteger(element, "frequencyFilterForDocumentDictionary")
        End If

        If element.HasAttribute("frequencyFilterForContactDictionary") Then
          Me.FrequencyFilterForContactDictionary = SerializableObject.GetInteger(element, "frequencyFilterForContactDictionary")
        End If

        If element.HasAttribute("clearLogAtSizeMb") Then
          Me.ClearLogAtSizeMb = SerializableObject.GetInteger(element, "clearLogAtSizeMb")
        End If

        If element.HasAttribute("servicePriority") Then
          Me.ServicePriority = SerializableObject.GetInteger(element, "servicePriority")
        End If

        ' This is the only Boolean setting, hence GetBoolean; every other attribute on this
        ' element is read as an integer.
        If element.HasAttribute("enableOperationLog") Then
          Me.EnableOperationLog = SerializableObject.GetBoolean(element, "enableOperationLog")
        End If

        If element.HasAttribute("maxWordLength") Then
          Me.MaxWordLength = SerializableObject.GetInteger(element, "maxWordLength")
        End If

      End If

    End Sub

  End Class

End Namespace
