' Abstract provider for Model.FileStatusPropertyFileStatus, which pairs a file status with a file
' status property. Implementations load pairings by status, by property or all at once, and save
' or delete single pairs. They also save a whole list for one status and check use by other
' statuses. NodeType is fixed here and XML parsing goes to the model type.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model

Namespace Model.Providers
    Public MustInherit Class FileStatusPropertyFileStatus
        Inherits ProviderBase(Of Model.FileStatusPropertyFileStatus)

        Public MustOverride Function LoadByFileStatus(FileStatus As Model.FileStatus) As GartaNiaObjectList(Of Model.FileStatusPropertyFileStatus)
        Public MustOverride Sub Save(FileStatusPropertyId As Integer, FileStatusId As Integer)
        Public MustOverride Sub SaveListByFileStatus(fileStatusId As Integer, FileStatusPropertyFileStatusList As GartaNiaObjectList(Of Model.FileStatusPropertyFileStatus))
        Public MustOverride Sub Delete(fileStatusPropertyId As Integer, fileStatusId As Integer)
        Public MustOverride Function InUseByOtherFileStatus(fileStatusPropertyId As Enums.FileStatusProperty, fileStatusId As Integer) As Boolean
        Public MustOverride Function LoadByFileStatusPropertyId(fileStatusPropertyId As Enums.FileStatusProperty) As GartaNiaObjectList(Of Model.FileStatusPropertyFileStatus)

        ''' <summary>
        ''' Load takes the status id first and the property id second, the reverse of Save and
        ''' Delete. Both ids are plain Integers here, while other members type the property id as
        ''' the enum.
        ''' </summary>
        Public MustOverride Function Load(FileStatusId As Integer, fileStatusPropertyId As Integer) As Model.FileStatusPropertyFileStatus
        Public MustOverride Function LoadAll() As GartaNiaObjectList(Of Model.FileStatusPropertyFileStatus)

        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Overrides ReadOnly Property NodeType As Enums.NodeType
            Get
                Return Enums.NodeType.fileStatusPropertyFileStatus
            End Get
        End Property

        Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As Model.FileStatusPropertyFileStatus
            Return Model.FileStatusPropertyFileStatus.FromXml(Me.Provider, currentElement)
        End Function
    End Class
End Namespace
