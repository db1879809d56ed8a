' Stores a user's recognition folder setup: an output folder, a files-to-zip count and any number
' of folder sets, each naming a watch, progress, error and processed folder. PackXml writes the
' two scalar values as attributes of a data element under an <object> root and adds one
' recognitionFolderInfo child per folder set. UnPackXml reads the same names back and rebuilds the
' list from those children. Clone returns a copy whose folder list holds new
' LorsaDexRecognitionFoldersInfo objects, so editing the copy's folders leaves the original's
' untouched. LorsaDexRecognitionFoldersInfo is a plain holder for the four folder paths.
Option Strict On

Imports GartaNia.Fundamentals.Enums
Namespace Model.Preferences
    Public Class LorsaDexRecognitionPreferences
        Inherits UserPreferences

#Region " Members "
        Private _RecognitionFolders As List(Of LorsaDexRecognitionFoldersInfo)
        Private _OutputFolder As String
        ''' <summary>
        ''' Starts at 15 for a new instance; UnPackXml overwrites it with whatever
        ''' SerializableObject.GetInteger returns for filesToZip.
        ''' </summary>
        Private _FilesToZip As Integer = 15

#End Region ' Members

#Region " Constructors "

        Friend Sub New(provider As Provider)
            MyBase.New(provider)
            Type = UserPreferencesEnum.LorsaDexRecognitionPreferences
        End Sub

#End Region ' Constructors

#Region " Properties "
        Public Property RecognitionFolders() As List(Of LorsaDexRecognitionFoldersInfo)
            Get
                ' Created on first read so callers can Add without a null check; assigning Nothing
                ' through the setter just makes the next read start a fresh empty list.
                If _RecognitionFolders Is Nothing Then
                    _RecognitionFolders = New List(Of LorsaDexRecognitionFoldersInfo)
                End If
                Return _RecognitionFolders
            End Get
            Set(ByVal value As List(Of LorsaDexRecognitionFoldersInfo))
                _RecognitionFolders = value
            End Set
        End Property

        Public Property OutputFolder() As String
            Get
                Return _OutputFolder
            End Get
            Set(ByVal value As String)
                _OutputFolder = value
            End Set
        End Property

        Public Property FilesToZip() As Integer
            Get
                Return _FilesToZip
            End Get
            Set(ByVal value As Integer)
                _FilesToZip = value
            End Set
        End Property

#End Region ' Properties

        Public Shared Function Create(provider As Provider) As LorsaDexRecognitionPreferences
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            Return New LorsaDexRecognitionPreferences(provider)
        End Function

#Region " Methods "

        Public Overrides Sub PackXml()
            ' create an XML document to hold our data
            Dim xmlDoc As New System.Xml.XmlDocument
            Dim xmlRoot As System.Xml.XmlElement = xmlDoc.CreateElement("object")
            Dim dataXml As System.Xml.XmlElement = xmlRoot.OwnerDocument.CreateElement(Me.GetType().Name)
            xmlRoot.AppendChild(dataXml)
            xmlDoc.AppendChild(xmlRoot)

            ' add data to the document that represents
            ' this object
            SetAttribute(dataXml, "outputFolder", Me.OutputFolder)
            SetAttribute(dataXml, "filesToZip", Me.FilesToZip)

            Dim root As System.Xml.XmlElement
            ' The getter never returns Nothing, so an empty list simply writes no
            ' recognitionFolderInfo children.
            For Each info As LorsaDexRecognitionFoldersInfo In Me.RecognitionFolders
                ' Each folder set becomes a recognitionFolderInfo element with four attributes,
                ' whose names must match the ones UnPackXml reads.
                root = xmlDoc.CreateElement("recognitionFolderInfo")
                Dim att As System.Xml.XmlAttribute = xmlDoc.CreateAttribute("watchFolder")
                att.Value = info.WatchFolder
                root.Attributes.Append(att)

                att = xmlDoc.CreateAttribute("progressFolder")
                att.Value = info.ProgressFolder
                root.Attributes.Append(att)

                att = xmlDoc.CreateAttribute("errorFolder")
                att.Value = info.ErrorFolder
                root.Attributes.Append(att)

                att = xmlDoc.CreateAttribute("processedFolder")
                att.Value = info.ProcessedFolder
                root.Attributes.Append(att)

                dataXml.AppendChild(root)

            Next

            ' retrieve the document and save it.
            ' the base object will actually persist the
            ' serialized string
            Me.Xml = xmlDoc.OuterXml
        End Sub

        Public Overrides Sub UnPackXml()
            Dim xmlDoc As New System.Xml.XmlDocument
            xmlDoc.LoadXml(Me.Xml)

            Dim root As System.Xml.XmlElement = TryCast(xmlDoc.SelectSingleNode("object"), System.Xml.XmlElement)
            Dim dataNode As System.Xml.XmlElement
            ' Output of PackXml has an <object> root whose first child is the data element;
            ' otherwise the document's root element is read directly.
            If root IsNot Nothing AndAlso root.HasChildNodes AndAlso root.ChildNodes.Count > 0 Then
                dataNode = TryCast(root.ChildNodes(0), System.Xml.XmlElement)
            Else
                dataNode = TryCast(xmlDoc.SelectSingleNode("/*"), System.Xml.XmlElement)
            End If

            If dataNode IsNot Nothing Then
                Me.OutputFolder = SerializableObject.GetString(dataNode, "outputFolder")
                Me.FilesToZip = SerializableObject.GetInteger(dataNode, "filesToZip")
                ' SelectNodes with a bare name matches only direct children of the data element,
                ' in document order.
                Dim xmlNodes = dataNode.SelectNodes("recognitionFolderInfo")
                For Each node As System.Xml.XmlNode In xmlNodes
                    ' Every recognitionFolderInfo element must carry all four attributes, since a
                    ' missing one makes Attributes(...) return Nothing and the .Value access throw
                    ' NullReferenceException. The constructor takes the paths in the order watch,
                    ' progress, error, processed.
                    Dim nfInfo As New LorsaDexRecognitionFoldersInfo(node.Attributes("watchFolder").Value, node.Attributes("progressFolder").Value, node.Attributes("errorFolder").Value, node.Attributes("processedFolder").Value)
                    ' Entries are appended to the existing list, so unpacking twice into the same
                    ' instance without clearing RecognitionFolders doubles each folder set.
                    RecognitionFolders.Add(nfInfo)
                Next
            End If
        End Sub

#End Region ' Methods

#Region " Shared Methods "

        Public Shared Function LoadLorsaDexRecognitionPreferences(provider As Provider) As LorsaDexRecognitionPreferences
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            ' Delegates the lookup to the provider's UserPreferences; this method adds only the
            ' null check.
            Return provider.UserPreferences.LoadLorsaDexRecognitionPreferences()
        End Function

#End Region ' Shared Methods

        Public Function Clone() As LorsaDexRecognitionPreferences

            ' Clone is the function's return variable here; the cast throws InvalidCastException
            ' if the base Clone returns something other than this type.
            Clone = DirectCast(MyBase.Clone(), LorsaDexRecognitionPreferences)
            ' A new list is assigned before copying so the clone's folder sets are not shared with
            ' this instance's list.
            Clone.RecognitionFolders = New List(Of LorsaDexRecognitionFoldersInfo)

            Dim cloneNfInfo As LorsaDexRecognitionFoldersInfo
            For Each nfInfo As LorsaDexRecognitionFoldersInfo In Me.RecognitionFolders
                cloneNfInfo = New LorsaDexRecognitionFoldersInfo(nfInfo.WatchFolder, nfInfo.ProgressFolder, nfInfo.ErrorFolder, nfInfo.ProcessedFolder)
                Clone.RecognitionFolders.Add(cloneNfInfo)
            Next

        End Function
    End Class

End Namespace

Namespace Model.Preferences
    ''' <summary>
    ''' Holds the four folder paths of one recognition folder set, with no validation, so any of
    ''' them may be Nothing.
    ''' </summary>
    Public Class LorsaDexRecognitionFoldersInfo

#Region "Members"
        Private _WatchFolder As String
        Private _ProgressFolder As String
        Private _ErrorFolder As String
        Private _ProcessedFolder As String
#End Region 'Members

#Region "Constructor"

        ''' <summary>
        ''' Leaves all four paths Nothing until set through the properties.
        ''' </summary>
        Public Sub New()
        End Sub

        Public Sub New(watchFolder As String, progressFolder As String, errorFolder As String, processedFolder As String)
            _WatchFolder = watchFolder
            _ErrorFolder = errorFolder
            _ProgressFolder = progressFolder
            _ProcessedFolder = processedFolder
        End Sub

#End Region ' Constructor

#Region "Properties"

        Public Property WatchFolder() As String
            Get
                Return _WatchFolder
            End Get
            Set(ByVal value As String)
                _WatchFolder = value
            End Set
        End Property

        Public Property ProgressFolder() As String
            Get
                Return _ProgressFolder
            End Get
            Set(ByVal value As String)
                _ProgressFolder = value
            End Set
        End Property

        Public Property ErrorFolder() As String
            Get
                Return _ErrorFolder
            End Get
            Set(ByVal value As String)
                _ErrorFolder = value
            End Set
        End Property

        Public Property ProcessedFolder() As String
            Get
                Return _ProcessedFolder
            End Get
            Set(ByVal value As String)
                _ProcessedFolder = value
            End Set
        End Property

#End Region 'Properties

    End Class
End Namespace
