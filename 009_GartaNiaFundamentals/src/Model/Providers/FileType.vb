' Abstract provider for Model.FileType. Implementations load, save, copy, delete and name-check
' file types, report usage, list allowed types, and push an archiving action to existing items.
' NodeType is fixed to FileType and XML parsing goes through the model.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model

Namespace Model.Providers
    Public MustInherit Class FileType
        Inherits ProviderBase(Of Model.FileType)

        Public MustOverride Function LoadById(fileTypeId As Integer) As Model.FileType
        Public MustOverride Function LoadAll() As GartaNiaObjectList(Of Model.FileType)
        ''' <summary>
        ''' Save returns a Dictionary of String keys and Integer values, rather than the single
        ''' Integer that most Save members in these providers return.
        ''' </summary>
        Public MustOverride Function Save(fileType As Model.FileType) As Dictionary(Of String, Integer)
        Public MustOverride Sub Delete(fileTypeId As Integer)
        Public MustOverride Function InUse(fileTypeId As Integer) As Boolean
        Public MustOverride Function CheckName(fileTypeId As Integer, name As String) As Boolean
        ''' <summary>
        ''' Copy takes the source id and a new name and returns a Model.FileType.
        ''' </summary>
        Public MustOverride Function Copy(originalFileTypeId As Integer, newName As String) As Model.FileType
        Public MustOverride Sub UpdateArchivingActionForExistedItems(fileTypeId As Integer, archivingAction As Integer)
        Public MustOverride Function LoadAllAllowed() As GartaNiaObjectList(Of Model.FileType)

        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Overrides ReadOnly Property NodeType As NodeType
            Get
                Return NodeType.FileType
            End Get
        End Property

        Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As Model.FileType
            Return Model.FileType.FromXml(Provider, currentElement)
        End Function


    End Class
End Namespace
