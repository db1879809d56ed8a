' Maps parent SIDs to lists of user SIDs and converts that mapping to and from XML.
' UserRelationArrayList holds one UserRelation per parent, and each UserRelation is a list of
' UserRelationChild entries holding a SID. ToXmlDocument writes root/userrelations/group elements
' with nested user elements, each carrying a sid attribute. FromXmlDocument reads that shape back
' and takes the synchronize source from the root.
Namespace Objects.Synchronization

    Public Class UserRelationChild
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

    Public Class UserRelation
        Inherits Objects.BindingListBase(Of UserRelationChild)
        ' mapped to parent


        Private _sid As String

        ''' <summary>
        ''' Shadows hides the base Add overloads by name, so through a UserRelation reference
        ''' members can be added only by SID string.
        ''' </summary>
        Public Shadows Sub Add(ByVal sid As String)
            Dim cnl As New UserRelationChild(sid)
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

    Public Class UserRelationArrayList
        Inherits Objects.BindingListBase(Of UserRelation)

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
        ''' Overloads, unlike Shadows, keeps the base Add(UserRelation) visible beside this one. The
        ''' new relation is returned so callers can add its users.
        ''' </summary>
        Public Overloads Function Add(ByVal sid As String) As UserRelation
            Dim gnl As New UserRelation(sid)
            MyBase.Add(gnl)
            Return gnl
        End Function

        Public Function ToXmlDocument() As Xml.XmlDocument
            Dim xmlDocument As New Xml.XmlDocument
            xmlDocument.AppendChild(xmlDocument.CreateXmlDeclaration("1.0", "utf-8", ""))
            Dim rootElement As System.Xml.XmlElement = xmlDocument.CreateElement("root")
            rootElement.SetAttribute("synchronizesource", CInt(Me.SynchronizeSource).ToString)
            xmlDocument.AppendChild(rootElement)

            Dim userRelationsElement As System.Xml.XmlElement = xmlDocument.CreateElement("userrelations")
            rootElement.AppendChild(userRelationsElement)

            Dim gnl As UserRelation
            Dim userElement As System.Xml.XmlElement
            For Each gnl In Me
                ' The parent element is named "group" even in this user mapping, and
                ' FromXmlDocument looks for that same name; its children are "user" elements.
                userElement = xmlDocument.CreateElement("group")
                userElement.SetAttribute("sid", gnl.Sid)
                userRelationsElement.AppendChild(userElement)
                For Each cnl As UserRelationChild In gnl
                    Dim childNode As System.Xml.XmlElement = xmlDocument.CreateElement("user")
                    childNode.SetAttribute("sid", cnl.Sid)
                    userElement.AppendChild(childNode)
                Next
            Next
            Return xmlDocument
        End Function
        Public Sub FromXmlDocument(XmlDocument As Xml.XmlDocument)
            Try
                ' If the root or its attribute is absent, or the text will not convert to the
                ' enum, the Catch sets NoSyncronized instead.
                Me.SynchronizeSource = XmlDocument.SelectSingleNode("/root").Attributes("synchronizesource").Value
            Catch ex As Exception
                Me.SynchronizeSource = Enums.SynchronizeSource.NoSyncronized
            End Try
            ' Zero ends the load here, before any relation is added.
            If Me.SynchronizeSource = 0 Then Throw New Exception("synchronizesource is not supplied. Cannot synchronize.")
            Dim node As Xml.XmlNode, gnl As UserRelation
            ' Relations are appended to the existing contents. An element lacking a sid attribute
            ' throws partway through, with the earlier relations already added.
            For Each node In XmlDocument.SelectNodes("/root/userrelations/group")
                gnl = Me.Add(node.Attributes("sid").Value)
                Dim cnlNode As Xml.XmlNode
                For Each cnlNode In node.SelectNodes("user")
                    gnl.Add(cnlNode.Attributes("sid").Value)
                Next
            Next
        End Sub

    End Class

End Namespace
