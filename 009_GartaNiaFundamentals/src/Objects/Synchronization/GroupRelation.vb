' Maps group SIDs to the SIDs of their child groups and converts that mapping to and from an XML
' document. GroupRelationArrayList holds one GroupRelation per parent group, and each
' GroupRelation is a list of GroupRelationChild entries. ToXmlDocument writes
' root/grouprelations/group/childgroup elements with sid attributes, plus the synchronize source
' on the root. FromXmlDocument reads the same shape back.
Namespace Objects.Synchronization

    Public Class GroupRelationChild
        ' mapped to upper parent node

        Private _sid As String

        Public Sub New()
            MyBase.New()
        End Sub
        Public Sub New(ByVal sid As String)
            Me.New()
            _sid = sid
        End Sub

        Public Property Sid() As String
            Get
                Return _sid
            End Get
            Set(ByVal Value As String)
                _sid = Value
            End Set
        End Property
    End Class

    Public Class GroupRelation
        Inherits Objects.BindingListBase(Of GroupRelationChild)
        ' mapped to parent


        Private _sid As String

        ''' <summary>
        ''' Shadows hides the base Add overloads by name, so through a GroupRelation reference
        ''' children can be added only by SID string.
        ''' </summary>
        Public Shadows Sub Add(ByVal sid As String)
            Dim cnl As New GroupRelationChild(sid)
            MyBase.Add(cnl)
        End Sub

        Public Property Sid() As String
            Get
                Return _sid
            End Get
            Set(ByVal Value As String)
                _sid = Value
            End Set
        End Property

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal sid As String)
            Me.New()
            _sid = sid
        End Sub

    End Class

    Public Class GroupRelationArrayList
        Inherits Objects.BindingListBase(Of GroupRelation)

        Private _synchronizeSource As Enums.SynchronizeSource

        Public Sub New()
            MyBase.New()
        End Sub
        Public Sub New(ByVal synchronizeSource As Enums.SynchronizeSource)
            Me.New()
            Me.SynchronizeSource = synchronizeSource
        End Sub
        Public Property SynchronizeSource() As Enums.SynchronizeSource
            Get
                Return _synchronizeSource
            End Get
            Set(ByVal Value As Enums.SynchronizeSource)
                _synchronizeSource = Value
            End Set
        End Property

        ''' <summary>
        ''' With no Overloads or Shadows keyword, this defaults to shadowing the base Add by name.
        ''' It returns the new relation so the caller can add its children.
        ''' </summary>
        Public Function Add(ByVal sid As String) As GroupRelation
            Dim gnl As New GroupRelation(sid)
            MyBase.Add(gnl)
            Return gnl
        End Function

        Public Function ToXmlDocument() As Xml.XmlDocument
            Dim xmlDocument As New Xml.XmlDocument
            xmlDocument.AppendChild(xmlDocument.CreateXmlDeclaration("1.0", "utf-8", ""))
            Dim rootElement As System.Xml.XmlElement = xmlDocument.CreateElement("root")
            ' The source is written as its integer value; FromXmlDocument reads it back from this
            ' attribute.
            rootElement.SetAttribute("synchronizesource", CInt(Me.SynchronizeSource).ToString)
            xmlDocument.AppendChild(rootElement)

            Dim groupRelationsElement As System.Xml.XmlElement = xmlDocument.CreateElement("grouprelations")
            rootElement.AppendChild(groupRelationsElement)

            Dim gnl As GroupRelation
            Dim groupElement As System.Xml.XmlElement
            For Each gnl In Me
                groupElement = xmlDocument.CreateElement("group")
                groupElement.SetAttribute("sid", gnl.Sid)
                groupRelationsElement.AppendChild(groupElement)
                For Each cnl As GroupRelationChild In gnl
                    Dim childNode As System.Xml.XmlElement = xmlDocument.CreateElement("childgroup")
                    childNode.SetAttribute("sid", cnl.Sid)
                    groupElement.AppendChild(childNode)
                Next
            Next
            Return xmlDocument
        End Function
        Public Sub FromXmlDocument(XmlDocument As Xml.XmlDocument)
            Try
                ' A missing root or attribute, or text that does not convert to the enum, lands in
                ' the Catch and falls back to NoSyncronized.
                Me.SynchronizeSource = XmlDocument.SelectSingleNode("/root").Attributes("synchronizesource").Value
            Catch ex As Exception
                Me.SynchronizeSource = Enums.SynchronizeSource.NoSyncronized
            End Try
            ' A source of 0 stops the load here, before any group is added.
            If Me.SynchronizeSource = 0 Then Throw New Exception("synchronizesource is not supplied. Cannot synchronize.")
            Dim node As Xml.XmlNode, gnl As GroupRelation
            ' Groups are appended to whatever the list already holds. A group or childgroup
            ' without a sid attribute makes the read fail with an exception, and the groups added
            ' before it stay in the list.
            For Each node In XmlDocument.SelectNodes("/root/grouprelations/group")
                gnl = Me.Add(node.Attributes("sid").Value)
                Dim cnlNode As Xml.XmlNode
                For Each cnlNode In node.SelectNodes("childgroup")
                    gnl.Add(cnlNode.Attributes("sid").Value)
                Next
            Next
        End Sub

    End Class

End Namespace
