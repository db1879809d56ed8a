Imports GartaNia.Fundamentals.Enums

Namespace Model.Providers

    ''' <summary>
    ''' Contract for organisational unit folders: delete, load, move, save, import, title search and
    ''' link creation.
    ''' </summary>
    Public MustInherit Class OUFolder
        Inherits ProviderBase(Of GartaNia.Fundamentals.Model.OUFolder)

#Region " Constructors "

        Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

#End Region

#Region " Public "

        Public MustOverride Sub Delete(ByVal ouFolderId As Integer)
        Public MustOverride Function InUse(ByVal id As Integer) As Boolean
        ''' <summary>
        ''' logAction defaults to True here, while Notification.LoadById defaults it to False.
        ''' Callers that omit the argument get different logging.
        ''' </summary>
        Public MustOverride Function LoadById(ByVal id As Integer, Optional ByVal logAction As Boolean = True) As GartaNia.Fundamentals.Model.OUFolder
        ''' <summary>
        ''' The destination node type is passed explicitly, because moveToId alone does not say what
        ''' kind of node it is. logEntryData defaults to an empty string.
        ''' </summary>
        Public MustOverride Sub Move(ByVal oUFolderId As Integer, ByVal moveToId As Integer, ByVal moveToNodeType As NodeType, Optional ByVal logEntryData As String = "")
        ''' <summary>
        ''' callerSource defaults to CallerSource.General. SaveImport is a separate entry point for
        ''' imported folders.
        ''' </summary>
        Public MustOverride Function Save(ByVal ouFolder As GartaNia.Fundamentals.Model.OUFolder, Optional ByVal callerSource As CallerSource = CallerSource.General) As Integer
        Public MustOverride Function SaveImport(ByVal ouFolder As GartaNia.Fundamentals.Model.OUFolder) As Integer
        Public MustOverride Function SearchByTitle(ByVal searchString As String) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.OUFolder)
        Public MustOverride Function CreateLinkToDNO(ByVal OUFolderId As Integer, ByVal action As TypeDNOShortcutAction) As String

        ''' <summary>
        ''' Rebuilds a folder from XML through the model's factory, passing this object's Provider
        ''' along.
        ''' </summary>
        Public Overrides Function FromXml(ByVal currentElement As System.Xml.XmlElement) As GartaNia.Fundamentals.Model.OUFolder
            Return GartaNia.Fundamentals.Model.OUFolder.FromXml(Me.Provider, currentElement)
        End Function

#End Region

    End Class

End Namespace
