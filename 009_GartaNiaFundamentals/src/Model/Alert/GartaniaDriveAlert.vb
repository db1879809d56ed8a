' Represents an alert for documents ready for import, holding their names in a list that is stored
' as XML in the inherited CustomData. PackXml writes one documentElement with a Name attribute per
' entry under <object><TypeName/></object>, and UnpackXml appends the names back from the children
' of that element. The header and body text come from labels, with the body choosing a singular or
' plural label by the list's count. The icon and message are fixed.
Imports GartaNia.Fundamentals.Enums
Imports System.Xml
Namespace Model.Alert
    Public Class GartaniaDriveAlert
        Inherits Alert

        Private _DocumentsList As New List(Of String)

        Friend Sub New(ByVal provider As Provider)
            SetProvider(provider)
            EventType = Enums.AlertEventType.GartaniaDrive
        End Sub

        Public Shared Function Create(ByVal provider As Provider) As GartaniaDriveAlert
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return New GartaniaDriveAlert(provider)
        End Function

        Public Property DocumentsList As List(Of String)
            Get
                Return _DocumentsList
            End Get
            Set(value As List(Of String))
                _DocumentsList = value
            End Set
        End Property

        Public Overrides ReadOnly Property Image As Enums.Images
            Get
                Return Enums.Images.Bell
            End Get
        End Property

        Public Overrides ReadOnly Property AlertMessage As String
            Get
                Return String.Empty
            End Get
        End Property

        Public Overrides ReadOnly Property AlertMessageBody As String
            Get
                Dim body As String = String.Empty
                ' Exactly one entry picks the singular label; zero or several pick the plural one.
                ' The count is passed as the format argument, so three names format
                ' SeveralDocsReadyForImport with 3.
                If DocumentsList.Count = 1 Then
                    body = String.Format(Label.GetLabel("@GartaNiaDriveAlert_DocReadyForImport"), Me.DocumentsList.Count)
                Else
                    body = String.Format(Label.GetLabel("@GartaNiaDriveAlert_SeveralDocsReadyForImport"), Me.DocumentsList.Count)
                End If

                Return body
            End Get
        End Property

        Public Overrides ReadOnly Property AlertMessageHeader As String
            Get
                Return Label.GetLabel("@General_GartaNiaDrive")
            End Get
        End Property

        Friend Overrides Sub PackXml()
            Dim xmlDoc As New Xml.XmlDocument
            Dim xRootElement As System.Xml.XmlElement = xmlDoc.CreateElement("object")
            Dim xUpgradeStatusElement As System.Xml.XmlElement = xRootElement.OwnerDocument.CreateElement(Me.GetType().Name)
            xRootElement.AppendChild(xUpgradeStatusElement)
            xmlDoc.AppendChild(xRootElement)

            Dim xDocumentElement As System.Xml.XmlElement = xmlDoc.CreateElement("documentElement")
            ' The list's order is kept in the XML, and an empty list yields a type element with no
            ' children.
            For Each s As String In DocumentsList
                xDocumentElement = xmlDoc.CreateElement("documentElement")
                xDocumentElement.SetAttribute("Name", s)
                xUpgradeStatusElement.AppendChild(xDocumentElement)
            Next

            Me.CustomData = xmlDoc.OuterXml
        End Sub

        Friend Overrides Sub UnpackXml()
            Dim currentXmlElement As System.Xml.XmlElement
            Dim xmlDoc As New Xml.XmlDocument
            Dim xRootElement As System.Xml.XmlElement

            xmlDoc.XmlResolver = Nothing
            xmlDoc.LoadXml(Me.CustomData)

            xRootElement = TryCast(xmlDoc.SelectSingleNode("object"), XmlElement)
            ' The first child of object is used, or the document element when that wrapper is
            ' absent or has no children.
            If xRootElement IsNot Nothing AndAlso xRootElement.HasChildNodes AndAlso xRootElement.ChildNodes.Count > 0 Then
                currentXmlElement = TryCast(xRootElement.ChildNodes(0), XmlElement)
            Else
                currentXmlElement = TryCast(xmlDoc.SelectSingleNode("/*"), XmlElement)
            End If

            If currentXmlElement IsNot Nothing Then
                Dim xChildNode As Xml.XmlNode
                ' Names are appended rather than replacing the list, so entries already present
                ' are kept. Every child node must carry a Name attribute, or the lookup fails.
                For Each xChildNode In currentXmlElement.ChildNodes
                    Me.DocumentsList.Add(xChildNode.Attributes("Name").Value)
                Next
            End If
        End Sub

        ''' <summary>
        ''' Call after changing DocumentsList so CustomData reflects the current names.
        ''' </summary>
        Public Sub UpdateCustomData()
            Me.PackXml()
        End Sub

        Public Overrides Function IsFollowAllowed() As Boolean
            Return True
        End Function

    End Class
End Namespace
