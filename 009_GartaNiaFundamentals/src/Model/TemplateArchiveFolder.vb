
Namespace Model
    ''' <summary>
    ''' TemplateArchiveFolder record. Written from its callers and from the providers that load and save it
    ''' (property names and types as those providers read and write them).
    ''' </summary>
    Public Class TemplateArchiveFolder
        Inherits GartaNiaObject

        ''' <summary>
        ''' Date ranges the template archive is split into, numbered as in the other archive folders.
        ''' </summary>
        Public Enum FolderTypes
            Today = 1
            Yesterday = 2
            ThisWeek = 3
            ThisMonth = 4
            ThisYear = 5
            LastWeek = 6
            LastMonth = 7
            LastYear = 8
            Archive = 9
        End Enum

        Protected Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Property FolderType As FolderTypes
        Public Property TemplateCount As Integer

        ''' <summary>
        ''' The label key of the folder's name, as ArchiveFolder.FolderName gives it for the same
        ''' date range; Nothing for an unlisted FolderType.
        ''' </summary>
        Public ReadOnly Property FolderName As String
            Get
                Select Case Me.FolderType
                    Case FolderTypes.Archive : Return "@RecycleBin_Arcive"
                    Case FolderTypes.LastMonth : Return "@RecycleBin_LastMonth"
                    Case FolderTypes.LastWeek : Return "@RecycleBin_LastWeek"
                    Case FolderTypes.LastYear : Return "@RecycleBin_Lastyear"
                    Case FolderTypes.ThisMonth : Return "@RecycleBin_ThisMonth"
                    Case FolderTypes.ThisWeek : Return "@RecycleBin_ThisWeek"
                    Case FolderTypes.ThisYear : Return "@RecycleBin_ThisYear"
                    Case FolderTypes.Today : Return "@RecycleBin_Today"
                    Case FolderTypes.Yesterday : Return "@RecycleBin_Yesterday"
                End Select
                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' The label key after the count: none for 0, the singular for 1, else the plural.
        ''' </summary>
        Public ReadOnly Property TemplateSuffix As String
            Get
                Select Case Me.TemplateCount
                    Case 0 : Return ""
                    Case 1 : Return "@General_Template"
                    Case Else : Return "@General_Templates"
                End Select
            End Get
        End Property

        Public Shared Function Create(ByVal provider As Provider) As TemplateArchiveFolder
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return New TemplateArchiveFolder(provider)
        End Function

        Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
            Dim element As System.Xml.XmlElement = MyBase.ToXml(parentElement)
            SetAttribute(element, "folderType", CInt(FolderType))
            SetAttribute(element, "templateCount", TemplateCount)
            Return element
        End Function

        Public Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement) As TemplateArchiveFolder
            If currentElement Is Nothing Then Throw New ArgumentNullException("currentElement")
            Dim result As New TemplateArchiveFolder(provider)
            result.FolderType = CType(GetInteger(currentElement, "folderType"), FolderTypes)
            result.TemplateCount = GetInteger(currentElement, "templateCount")
            Return result
        End Function

        Public Shared Function FromXml(ByVal provider As Provider, ByVal parentElement As System.Xml.XmlElement, ByVal name As String) As TemplateArchiveFolder
            Dim element As System.Xml.XmlElement = TryCast(parentElement.SelectSingleNode(name), System.Xml.XmlElement)
            If element Is Nothing Then Return Nothing
            Return FromXml(provider, TryCast(element.FirstChild, System.Xml.XmlElement))
        End Function

        Public Shared Function FromUserFriendlyXml(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement, ByVal version As String) As TemplateArchiveFolder
            Return FromXml(provider, currentElement)
        End Function

    End Class
End Namespace
