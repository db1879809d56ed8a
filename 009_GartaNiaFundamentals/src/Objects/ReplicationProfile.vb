' Describes a replication profile: an id, a name, an immediate flag and five lists giving the
' hours, directions, file types, document types and document extensions it applies to. The list
' properties create an empty list the first time they are read, and the IsNothing functions let
' code check whether a list exists without creating it. FromXml reads three attributes and then
' hands each list the child element named after the list's class. ToXml writes the same attributes
' and appends one child per list.
Namespace Objects
  Public Class ReplicationProfile
    Inherits ObjectBase

    Private _id As Integer
    Private _name As String
    Private _immediate As Boolean
    Private _hours As ReplicationHourArrayList
    Private _directions As ReplicationDirectionArrayList
    Private _fileTypes As ReplicationFileTypeArrayList
    Private _documentTypes As ReplicationDocumentTypeArrayList
    Private _documentExtensions As ReplicationDocumentExtensionArrayList

#Region "NORMAL PUBLIC"
#Region "PROPERTIES"
    '''<summary>Database identifier of this element</summary>
    Public Property Id() As Integer
      Get
        Return Me._id
      End Get
      Set(ByVal Value As Integer)
        Me._id = Value
      End Set
    End Property
    '''<summary>Name of this profile</summary>
    Public Property Name() As String
      Get
        Return Me._name
      End Get
      Set(ByVal Value As String)
        Me._name = Value
      End Set
    End Property
    '''<summary>Indicates if this profile is immediate</summary>
    Public Property Immediate() As Boolean
      Get
        Return Me._immediate
      End Get
      Set(ByVal Value As Boolean)
        Me._immediate = Value
      End Set
    End Property
    '''<summary>Hours for replication</summary>
    Public Overridable Property Hours() As ReplicationHourArrayList
      Get
        ' The getter creates an empty list whenever the field is Nothing, so it never returns
        ' Nothing, even after the setter is given Nothing. The four list properties below follow
        ' the same pattern.
        If Me._hours Is Nothing Then
          Me._hours = New ReplicationHourArrayList
        End If
        Return _hours
      End Get
      Set(ByVal Value As ReplicationHourArrayList)
        Me._hours = Value
      End Set
    End Property
    '''<summary>Replication directions</summary>
    Public Overridable Property Directions() As ReplicationDirectionArrayList
      Get
        If Me._directions Is Nothing Then
          Me._directions = New ReplicationDirectionArrayList
        End If
        Return _directions
      End Get
      Set(ByVal Value As ReplicationDirectionArrayList)
        Me._directions = Value
      End Set
    End Property
    '''<summary>File types for replication</summary>
    Public Overridable Property FileTypes() As ReplicationFileTypeArrayList
      Get
        If Me._fileTypes Is Nothing Then
          Me._fileTypes = New ReplicationFileTypeArrayList
        End If
        Return _fileTypes
      End Get
      Set(ByVal Value As ReplicationFileTypeArrayList)
        Me._fileTypes = Value
      End Set
    End Property
    '''<summary>Document types for replication</summary>
    Public Overridable Property DocumentTypes() As ReplicationDocumentTypeArrayList
      Get
        If Me._documentTypes Is Nothing Then
          Me._documentTypes = New ReplicationDocumentTypeArrayList
        End If
        Return _documentTypes
      End Get
      Set(ByVal Value As ReplicationDocumentTypeArrayList)
        Me._documentTypes = Value
      End Set
    End Property
    '''<summary>Document extensions for replication</summary>
    Public Overridable Property DocumentExtensions() As ReplicationDocumentExtensionArrayList
      Get
        If Me._documentExtensions Is Nothing Then
          Me._documentExtensions = New ReplicationDocumentExtensionArrayList
        End If
        Return _documentExtensions
      End Get
      Set(ByVal Value As ReplicationDocumentExtensionArrayList)
        Me._documentExtensions = Value
      End Set
    End Property
#End Region

#Region "CONSTRUCTOR"
    Public Sub New()
      MyBase.New()
    End Sub

    Public Sub New(ByVal xmlElement As System.Xml.XmlElement)
      Me.New()
      Me.FromXml(xmlElement)
    End Sub
#End Region

#End Region

#Region "NORMAL INTERNAL"
    '''<summary>Determines if hours is nothing</summary>
    Protected Friend Function HoursIsNothing() As Boolean
      ' Reads the field directly, so the check does not create the list the way the Hours getter
      ' would. After FromXml or ToXml has run, all five checks return False with these getters,
      ' because both methods read the lists through the properties.
      Return (_hours Is Nothing)
    End Function
    '''<summary>Determines if directions is nothing</summary>
    Protected Friend Function DirectionsIsNothing() As Boolean
      Return (_directions Is Nothing)
    End Function
    '''<summary>Determines if filetypes is nothing</summary>
    Protected Friend Function FileTypesIsNothing() As Boolean
      Return (_fileTypes Is Nothing)
    End Function
    '''<summary>Determines if documenttypes is nothing</summary>
    Protected Friend Function DocumentTypesIsNothing() As Boolean
      Return (_documentTypes Is Nothing)
    End Function
    '''<summary>Determines if documentextensions is nothing</summary>
    Protected Friend Function DocumentExtensionsIsNothing() As Boolean
      Return (_documentExtensions Is Nothing)
    End Function
#End Region

    Public Overrides Sub FromXml(currentElement As System.Xml.XmlElement)
      MyBase.FromXml(currentElement)
      ' Attributes
      Dim n As Xml.XmlAttribute = TryCast(currentElement.Attributes.GetNamedItem("id"), Xml.XmlAttribute)
      If Not (n Is Nothing) Then
        ' The attribute text is converted implicitly to Integer, and text that is not a number
        ' raises InvalidCastException.
        Me._id = n.Value
      End If
      n = TryCast(currentElement.Attributes.GetNamedItem("Name"), Xml.XmlAttribute)
      If Not (n Is Nothing) Then
        Me._name = n.Value
      End If
      n = TryCast(currentElement.Attributes.GetNamedItem("Immediate"), Xml.XmlAttribute)
      If Not (n Is Nothing) Then
        ' The text is converted implicitly to Boolean, so the "1" or "0" that ToXml writes becomes
        ' True or False, and "True" or "False" also work.
        Me._immediate = n.Value
      End If
      ' Hours
      Me.Hours.FromXml(DirectCast(currentElement.SelectSingleNode(Me.Hours.GetType.Name), System.Xml.XmlElement))
      ' Directions
      Me.Directions.FromXml(DirectCast(currentElement.SelectSingleNode(Me.Directions.GetType.Name), System.Xml.XmlElement))
      ' File Types
      Me.FileTypes.FromXml(DirectCast(currentElement.SelectSingleNode(Me.FileTypes.GetType.Name), System.Xml.XmlElement))
      ' Document Types
      Me.DocumentTypes.FromXml(DirectCast(currentElement.SelectSingleNode(Me.DocumentTypes.GetType.Name), System.Xml.XmlElement))
      ' Document Extensions
      Me.DocumentExtensions.FromXml(DirectCast(currentElement.SelectSingleNode(Me.DocumentExtensions.GetType.Name), System.Xml.XmlElement))
    End Sub

    '''<summary>Returns the object as an <strong>System.Xml.XmlElement</strong></summary>
    '''<param name="parentElement">Parent node in the Xml Document</param>
    Public Overrides Function ToXml(parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
      Dim result As System.Xml.XmlElement = MyBase.ToXml(parentElement)
      ' Attributes
      result.Attributes.Append(result.OwnerDocument.CreateAttribute("id")).Value = Me._id.ToString
      result.Attributes.Append(result.OwnerDocument.CreateAttribute("Name")).Value = Me._name
      ' CInt(True) is -1, so Math.Abs gives "1" for True and "0" for False, which FromXml converts
      ' back.
      result.Attributes.Append(result.OwnerDocument.CreateAttribute("Immediate")).Value = Math.Abs(CInt(Me._immediate)).ToString
      ' Hours
      result.AppendChild(Me.Hours.ToXml(result))
      ' Directions
      result.AppendChild(Me.Directions.ToXml(result))
      ' File Types
      result.AppendChild(Me.FileTypes.ToXml(result))
      ' Document Types
      result.AppendChild(Me.DocumentTypes.ToXml(result))
      ' Document Extensions
      result.AppendChild(Me.DocumentExtensions.ToXml(result))
      Return result
    End Function
  End Class
End Namespace
