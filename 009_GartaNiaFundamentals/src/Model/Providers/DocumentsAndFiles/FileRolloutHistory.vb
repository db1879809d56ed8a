' Defines the abstract contract for file rollout history: lookups by id, by rollout status and by
' file type, plus Save. Concrete providers implement the queries. The base class supplies XML
' parsing by handing the Provider it was constructed with to the model's shared FromXml.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.DocumentsAndFiles

Namespace Model.Providers.DocumentsAndFiles

    ''' <summary>
    ''' Contract for file rollout history entries.
    ''' </summary>
    Public MustInherit Class FileRolloutHistory
        Inherits ProviderBase(Of Model.DocumentsAndFiles.FileRolloutHistory)

        Public MustOverride Function LoadByFileRolloutHistoryId(fileRolloutHistoryId As Integer) As Model.DocumentsAndFiles.FileRolloutHistory
        ''' <summary>
        ''' The status argument is the RolloutStatus enum nested inside the model type, whereas the
        ''' file-type queries below take the unqualified RolloutType.
        ''' </summary>
        Public MustOverride Function LoadByStatus(status As Model.DocumentsAndFiles.FileRolloutHistory.RolloutStatus) As GartaNiaObjectList(Of Model.DocumentsAndFiles.FileRolloutHistory)
        ''' <summary>
        ''' LoadActiveByFileTypeId returns a list, while LoadLastSuccessByFileTypeId returns one
        ''' entry. Both filter by file type and RolloutType.
        ''' </summary>
        Public MustOverride Function LoadActiveByFileTypeId(fileTypeId As Integer, rolloutType As RolloutType) As GartaNiaObjectList(Of Model.DocumentsAndFiles.FileRolloutHistory)
        Public MustOverride Function LoadLastSuccessByFileTypeId(fileTypeId As Integer, rolloutType As RolloutType) As Model.DocumentsAndFiles.FileRolloutHistory
        ''' <summary>
        ''' Save takes the whole entry and returns an Integer whose meaning is set by the
        ''' implementation, as the contract does not fix it.
        ''' </summary>
        Public MustOverride Function Save(fileRolloutHistory As Model.DocumentsAndFiles.FileRolloutHistory) As Integer

        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub


        Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As Model.DocumentsAndFiles.FileRolloutHistory
            Return Model.DocumentsAndFiles.FileRolloutHistory.FromXml(Provider, currentElement)
        End Function


    End Class

End Namespace
