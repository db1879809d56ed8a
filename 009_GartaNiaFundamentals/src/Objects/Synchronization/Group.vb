' Moves groups to and from an XML document for synchronization, with one SynchronizeSource held by
' GroupArrayList for the whole list. FromXmlDocument reads the source from the root, stamps it on
' each group it creates and appends the groups. ToXmlDocument writes the source back on the root,
' with one group element per item. Both directions refuse to work while the source is zero. The
' document holds a root with a synchronizesource attribute, a groups element, and group elements
' carrying name, description, notes, email, sid and distinguishedname.
Namespace Objects.Synchronization
Public Class Group
    Inherits GartaNia.Fundamentals.Objects.Group
    Public Sub New()
        MyBase.New()
    End Sub
End Class

Public Class GroupArrayList
    Inherits BindingListBase(Of Group)
#Region "Properties"
    Private _synchronizeSource As GartaNia.Fundamentals.Enums.SynchronizeSource
    Public Property SynchronizeSource() As GartaNia.Fundamentals.Enums.SynchronizeSource
        Get
            Return _synchronizeSource
        End Get
        Set(ByVal value As GartaNia.Fundamentals.Enums.SynchronizeSource)
            _synchronizeSource = value
        End Set
    End Property

#End Region

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal XmlDocument As System.Xml.XmlDocument)
        MyClass.New()
        Me.FromXmlDocument(XmlDocument)
    End Sub
    Public Sub New(ByVal synchronizeSource As Enums.SynchronizeSource)
        MyClass.New()
        Me.SynchronizeSource = synchronizeSource
    End Sub

    Public Sub FromXmlDocument(ByVal XmlDocument As System.Xml.XmlDocument)
        Dim ex As Exception
        Dim xmlNode As System.Xml.XmlNode
        Dim currentGroup As Group

        Try
            ' CType converts the attribute text to the enum, so the text must be a number such as
            ' 2. A missing root or attribute, or text that cannot convert, lands in the Catch,
            ' which sets NoSyncronized instead.
            Me.SynchronizeSource = CType(XmlDocument.SelectSingleNode("/root").Attributes("synchronizesource").Value, Enums.SynchronizeSource)
        Catch ex
            Me.SynchronizeSource = Enums.SynchronizeSource.NoSyncronized
        End Try

        ' A source of zero stops the load with an exception before any group is added.
        If Me.SynchronizeSource = 0 Then
            Throw New Exception("synchronizesource is not supplied. Cannot synchronize.")
        End If

        ' Every group node must carry all six attributes; a missing one makes Attributes return
        ' Nothing, and .Value then throws, leaving earlier groups already in the list. Groups are
        ' added to whatever the list already holds, since nothing clears it first.
        For Each xmlNode In XmlDocument.SelectNodes("/root/groups/group")
            currentGroup = New Group()
            currentGroup.Name = xmlNode.Attributes("name").Value
            currentGroup.Description = xmlNode.Attributes("description").Value
            currentGroup.Notes = xmlNode.Attributes("notes").Value
            currentGroup.Email = xmlNode.Attributes("email").Value
            currentGroup.SynchronizeSource = Me.SynchronizeSource
            currentGroup.Sid = xmlNode.Attributes("sid").Value
            currentGroup.DistinguishedName = xmlNode.Attributes("distinguishedname").Value
            Me.Add(currentGroup)
        Next

    End Sub

    Public Function ToXmlDocument() As System.Xml.XmlDocument
        Dim xmlNewDocument As System.Xml.XmlDocument
        Dim xmlNewElement, xmlCurrentElement As System.Xml.XmlElement
        Dim currentGroup As Group

        If Me.SynchronizeSource = 0 Then
            Throw New Exception("synzronizesource is not supplied. Cannot create xml document.")
        End If

        xmlNewDocument = New System.Xml.XmlDocument
        xmlNewDocument.AppendChild(xmlNewDocument.CreateXmlDeclaration("1.0", "utf-8", ""))
        xmlCurrentElement = xmlNewDocument.CreateElement("root")
        ' Written as the enum's number, for example 2, which is the form FromXmlDocument converts
        ' back.
        xmlCurrentElement.SetAttribute("synchronizesource", CInt(Me.SynchronizeSource).ToString)
        xmlNewDocument.AppendChild(xmlCurrentElement)

        xmlNewElement = xmlNewDocument.CreateElement("groups")
        xmlCurrentElement.AppendChild(xmlNewElement)

        For Each currentGroup In Me
            Dim xmlGroup As System.Xml.XmlElement

            xmlGroup = xmlNewDocument.CreateElement("group")
            xmlNewElement.AppendChild(xmlGroup)
            xmlGroup.SetAttribute("name", currentGroup.Name)
            xmlGroup.SetAttribute("description", currentGroup.Description)
            xmlGroup.SetAttribute("notes", currentGroup.Notes)
            xmlGroup.SetAttribute("email", currentGroup.Email)
            xmlGroup.SetAttribute("sid", currentGroup.Sid)
            xmlGroup.SetAttribute("distinguishedname", currentGroup.DistinguishedName)
        Next


        Return xmlNewDocument
    End Function
End Class
End Namespace
