' Holds a user's recognition settings: a language id, two string lists (watched folders and
' OwnVCRs), a connection string and SQL query, template and destination paths for text and XML
' filters, a web service path and method, a PathToGartaNia value and an automatic-recognition
' flag. PackXml writes the scalar values as attributes of a data element under an <object> root,
' and writes each list as a container element holding one text element per entry. UnPackXml reads
' them back, requiring both list containers, while the scalar attributes after them are read
' inside Try blocks whose failures are ignored. Instances come from Create or
' LoadRecognitionPreferences.
Imports GartaNia.Fundamentals.Enums
Imports System.Xml
Namespace Model.Preferences
    Public Class RecognitionPreferences
        Inherits UserPreferences

#Region " Members "

        Private _CurrentLanguageId As Integer
        Private _WatchedFolders As GartaNiaObjectList(Of String)
        Private _OwnVCRs As GartaNiaObjectList(Of String)
        Private _ADOSQLConnectionString As String
        Private _SQLQuery As String
        Private _TextFilterPathToTemplate As String
        Private _TextFilterDestinationPath As String
        Private _XmlFilterPathToTemplate As String
        Private _XmlFilterDestinationPath As String
        Private _WebServicePath As String
        Private _WebServiceMethod As String
        Private _PathToGartaNia As String
        Private _AutomaticRecognition As Boolean

#End Region ' Members

#Region " Constructors "

        Friend Sub New(provider As Provider)
            MyBase.New(provider)
            Type = UserPreferencesEnum.RecognitionProperties
        End Sub

#End Region ' Constructors

#Region " Properties "

        Public Property CurrentLanguageId() As Integer
            Get
                Return _CurrentLanguageId
            End Get
            Set(ByVal value As Integer)
                _CurrentLanguageId = value
            End Set
        End Property

        Public Property WatchedFolders() As GartaNiaObjectList(Of String)
            Get
                ' Created on first read so PackXml and UnPackXml can loop over or add to the list
                ' without a null check.
                If _WatchedFolders Is Nothing Then
                    _WatchedFolders = New GartaNiaObjectList(Of String)
                End If
                Return _WatchedFolders
            End Get
            Set(ByVal value As GartaNiaObjectList(Of String))
                _WatchedFolders = value
            End Set
        End Property

        Public Property OwnVCRs() As GartaNiaObjectList(Of String)
            Get
                ' Lazily created for the same reason as WatchedFolders.
                If _OwnVCRs Is Nothing Then
                    _OwnVCRs = New GartaNiaObjectList(Of String)
                End If
                Return _OwnVCRs
            End Get
            Set(ByVal value As GartaNiaObjectList(Of String))
                _OwnVCRs = value
            End Set
        End Property

        Public Property ADOSQLConnectionString() As String
            Get
                Return _ADOSQLConnectionString
            End Get
            Set(ByVal value As String)
                _ADOSQLConnectionString = value
            End Set
        End Property

        Public Property SQLQuery() As String
            Get
                Return _SQLQuery
            End Get
            Set(ByVal value As String)
                _SQLQuery = value
            End Set
        End Property

        Public Property TextFilterPathToTemplate() As String
            Get
                Return _TextFilterPathToTemplate
            End Get
            Set(ByVal value As String)
                _TextFilterPathToTemplate = value
            End Set
        End Property

        Public Property TextFilterDestinationPath() As String
            Get
                Return _TextFilterDestinationPath
            End Get
            Set(ByVal value As String)
                _TextFilterDestinationPath = value
            End Set
        End Property

        Public Property XmlFilterPathToTemplate() As String
            Get
                Return _XmlFilterPathToTemplate
            End Get
            Set(ByVal value As String)
                _XmlFilterPathToTemplate = value
            End Set
        End Property

        Public Property XmlFilterDestinationPath() As String
            Get
                Return _XmlFilterDestinationPath
            End Get
            Set(ByVal value As String)
                _XmlFilterDestinationPath = value
            End Set
        End Property

        Public Property WebServicePath() As String
            Get
                Return _WebServicePath
            End Get
            Set(ByVal value As String)
                _WebServicePath = value
            End Set
        End Property

        Public Property WebServiceMethod() As String
            Get
                Return _WebServiceMethod
            End Get
            Set(ByVal value As String)
                _WebServiceMethod = value
            End Set
        End Property

        Public Property PathToGartaNia() As String
            Get
                Return _PathToGartaNia
            End Get
            Set(ByVal value As String)
                _PathToGartaNia = value
            End Set
        End Property

        Public Property AutomaticRecognition() As Boolean
            Get
                Return _AutomaticRecognition
            End Get
            Set(ByVal value As Boolean)
                _AutomaticRecognition = value
            End Set
        End Property

#End Region ' Properties

#Region " Methods "

        Public Overrides Sub PackXml()
            ' create an XML document to hold our data
            Dim xmlDoc As New XmlDocument
            Dim xmlRoot As XmlElement = xmlDoc.CreateElement("object")
            Dim dataXml As XmlElement = xmlRoot.OwnerDocument.CreateElement(Me.GetType().Name)
            xmlRoot.AppendChild(dataXml)
            xmlDoc.AppendChild(xmlRoot)

            ' add data to the document that represents
            ' this object
            SetAttribute(dataXml, "currentLanguageId", Me._CurrentLanguageId)

            ' save the watched folders
            Dim watchedFoldersXml As XmlElement = Me.WatchedFolders.ToXmlElement(dataXml, "watchedFolders")
            ' Each folder becomes a watchedFolder child whose text is the path; UnPackXml reads
            ' back every child of the container by InnerText and does not check the element name.
            For Each watchedFolder As String In Me.WatchedFolders
                Dim watchedFolderXml As XmlElement = dataXml.OwnerDocument.CreateElement("watchedFolder")
                watchedFolderXml.InnerText = watchedFolder
                watchedFoldersXml.AppendChild(watchedFolderXml)
            Next
            ' The container is attached only after its children are filled, and it is written even
            ' when the list is empty, which UnPackXml relies on.
            dataXml.AppendChild(watchedFoldersXml)

            ' Same layout as the watched folders: an ownVCRs container with one ownVCR text
            ' element per entry.
            Dim ownVCRsXml As XmlElement = Me.OwnVCRs.ToXmlElement(dataXml, "ownVCRs")
            For Each ownVCR As String In Me.OwnVCRs
                Dim ownVCRXml As XmlElement = dataXml.OwnerDocument.CreateElement("ownVCR")
                ownVCRXml.InnerText = ownVCR
                ownVCRsXml.AppendChild(ownVCRXml)
            Next
            dataXml.AppendChild(ownVCRsXml)

            SetAttribute(dataXml, "adoSqlConnectionString", Me._ADOSQLConnectionString)
            SetAttribute(dataXml, "sqlQuery", Me._SQLQuery)
            SetAttribute(dataXml, "textFilterPathToTemplate", Me._TextFilterPathToTemplate)
            SetAttribute(dataXml, "textFilterDestinationPath", Me._TextFilterDestinationPath)
            SetAttribute(dataXml, "xmlFilterPathToTemplate", Me._XmlFilterPathToTemplate)
            SetAttribute(dataXml, "xmlFilterDestinationPath", Me._XmlFilterDestinationPath)
            SetAttribute(dataXml, "webServicePath", Me._WebServicePath)
            SetAttribute(dataXml, "webServiceMethod", Me._WebServiceMethod)
            SetAttribute(dataXml, "pathToGartaNia", Me._PathToGartaNia)
            ' The Boolean goes through the same SetAttribute call and is read back with
            ' SerializableObject.GetBoolean.
            SetAttribute(dataXml, "automaticRecognition", Me._AutomaticRecognition)

            ' retrieve the document and save it.
            ' the base object will actually persist the
            ' serialized string
            Me.Xml = xmlDoc.OuterXml
        End Sub

        Public Overrides Sub UnPackXml()
            Dim xmlDoc As New XmlDocument
            ' LoadXml throws XmlException on empty or malformed Xml.
            xmlDoc.LoadXml(Me.Xml)

            Dim root As XmlElement = TryCast(xmlDoc.SelectSingleNode("object"), XmlElement)
            Dim dataNode As XmlElement
            ' Output of PackXml has an <object> root whose first child is the data element;
            ' otherwise the document's root element is read directly.
            If root IsNot Nothing AndAlso root.HasChildNodes AndAlso root.ChildNodes.Count > 0 Then
                dataNode = TryCast(root.ChildNodes(0), XmlElement)
            Else
                dataNode = TryCast(xmlDoc.SelectSingleNode("/*"), XmlElement)
            End If

            If dataNode IsNot Nothing Then
                CurrentLanguageId = SerializableObject.GetInteger(dataNode, "currentLanguageId")

                ' read watched folders
                Dim watchedfoldersXml As XmlNode
                watchedfoldersXml = dataNode.SelectSingleNode("watchedFolders")
                ' If the data element has no watchedFolders child, SelectSingleNode returns
                ' Nothing and reading ChildNodes throws NullReferenceException outside any Try, so
                ' this container must exist in the stored XML.
                For Each watchedFolderXml As XmlNode In watchedfoldersXml.ChildNodes
                    ' Values are appended, so unpacking into an instance whose list already holds
                    ' entries keeps the old entries and adds the stored ones after them.
                    Me.WatchedFolders.Add(watchedFolderXml.InnerText)
                Next

                Dim ownVCRsXml As XmlNode
                ownVCRsXml = dataNode.SelectSingleNode("ownVCRs")
                ' Same rule as for watched folders: ownVCRs must be present, and each child's text
                ' becomes one appended entry.
                For Each xmlOwnVCR As XmlNode In ownVCRsXml.ChildNodes
                    Me.OwnVCRs.Add(xmlOwnVCR.InnerText)
                Next

                ' Any exception from here on is swallowed, and properties not yet reached when it
                ' occurs keep their previous values. For example, if reading sqlQuery throws, the
                ' filter paths, web service values, PathToGartaNia and AutomaticRecognition are
                ' all left unchanged.
                Try
                    ' connection string
                    ADOSQLConnectionString = SerializableObject.GetString(dataNode, "adoSqlConnectionString")

                    SQLQuery = SerializableObject.GetString(dataNode, "sqlQuery")

                    TextFilterPathToTemplate = SerializableObject.GetString(dataNode, "textFilterPathToTemplate")
                    TextFilterDestinationPath = SerializableObject.GetString(dataNode, "textFilterDestinationPath")

                    XmlFilterPathToTemplate = SerializableObject.GetString(dataNode, "xmlFilterPathToTemplate")
                    XmlFilterDestinationPath = SerializableObject.GetString(dataNode, "xmlFilterDestinationPath")

                    ' WebServicePath and WebServiceMethod share one Try, so a failure reading the
                    ' path also skips the method, while the steps after this block still run.
                    Try
                        WebServicePath = SerializableObject.GetString(dataNode, "webServicePath")
                        WebServiceMethod = SerializableObject.GetString(dataNode, "webServiceMethod")
                    Catch ex As Exception
                    End Try
                    ' Each later value has its own Try, so a failure on one does not stop the next
                    ' from being read.
                    Try
                        PathToGartaNia = SerializableObject.GetString(dataNode, "pathToGartaNia")
                    Catch ex As Exception
                    End Try

                    Try
                        AutomaticRecognition = SerializableObject.GetBoolean(dataNode, "automaticRecognition")
                    Catch ex As Exception
                    End Try

                Catch ex As Exception
                End Try
            End If
        End Sub

#End Region ' Methods

#Region " Shared Methods "

        Public Shared Function LoadRecognitionPreferences(provider As Provider) As RecognitionPreferences
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            ' Delegates the lookup to the provider's UserPreferences after the null check.
            Return provider.UserPreferences.LoadRecognitionPreferences()
        End Function
        Public Shared Function Create(provider As Provider) As RecognitionPreferences
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            Return New RecognitionPreferences(provider)
        End Function
#End Region ' Shared Methods

    End Class
End Namespace
