' Abstract provider for Model.FileStatus. Implementations load statuses by id, by file type or for
' filters, and check names and usage. They also save, delete, and reset a unique status per
' FileStatusProperty. The class fixes its NodeType and builds instances from XML through the model
' type.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model

Namespace Model.Providers
    Public MustInherit Class FileStatus
        Inherits ProviderBase(Of Model.FileStatus)

        Public MustOverride Function LoadById(fileStatusId As Integer) As Model.FileStatus
        Public MustOverride Function LoadAll() As GartaNiaObjectList(Of Model.FileStatus)
        Public MustOverride Function LoadAllShownInFilters() As GartaNiaObjectList(Of Model.FileStatus)
        Public MustOverride Function InUse(fileStatusId As Integer) As Boolean
        Public MustOverride Function CheckName(fileStatusId As Integer, status As String) As Boolean
        Public MustOverride Function Save(fileStatus As Model.FileStatus) As Integer
        Public MustOverride Sub Delete(fileStatusId As Integer)
        Public MustOverride Function LoadByFileTypeId(fileTypeId As Integer) As GartaNiaObjectList(Of Model.FileStatus)
        Public MustOverride Function LoadAvailableStatusList(fileStatusId As Integer, fileTypeId As Integer, fileId As Integer) As GartaNiaObjectList(Of Model.FileStatus)
        ''' <summary>
        ''' The Enums. qualification is needed because FileStatusProperty also names a provider
        ''' class in this namespace.
        ''' </summary>
        Public MustOverride Sub ResetUniqueStatus(fileStatusPropertyId As Enums.FileStatusProperty)
        Public MustOverride Function FileStatusWithActivenativeStatusExists() As Boolean

        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Overrides ReadOnly Property NodeType As NodeType
            Get
                ' The property shares its name with its enum type, so VB reads NodeType.FileStatus
                ' as the enum member instead of calling the property again.
                Return NodeType.FileStatus
            End Get
        End Property

        Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As Model.FileStatus
            Return Model.FileStatus.FromXml(Provider, currentElement)
        End Function


    End Class
End Namespace
