Imports GartaNia.Fundamentals.Model.Notification
Imports GartaNia.Fundamentals.Model.Providers

Namespace Model.Providers

    ''' <summary>
    ''' Data-access contract for document flow folders. Derived providers implement the loads, and
    ''' rebuilding a folder from XML is shared here.
    ''' </summary>
    Public MustInherit Class DocumentFlowFolder
        Inherits ProviderBase(Of Model.Notification.DocumentFlowFolder)

        Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

#Region " Public "

        Public MustOverride Function LoadFolders() As GartaNiaDictionary(Of Model.Notification.DocumentFlowFolder.FolderTypes, Model.Notification.DocumentFlowFolder)

        ''' <summary>
        ''' Passes this object's Provider to the model's shared factory, so the rebuilt folder
        ''' receives the same provider this data-access object was built with.
        ''' </summary>
        Public Overrides Function FromXml(ByVal currentElement As System.Xml.XmlElement) As Model.Notification.DocumentFlowFolder
            Return Model.Notification.DocumentFlowFolder.FromXml(Me.Provider, currentElement)
        End Function


        ''' <summary>
        ''' Loads one folder by its type. LoadFolders returns all folders, keyed by the same
        ''' FolderTypes values.
        ''' </summary>
        Public MustOverride Function LoadByType(ByVal documentFflowFolderType As Model.Notification.DocumentFlowFolder.FolderTypes) As Model.Notification.DocumentFlowFolder

#End Region

    End Class

End Namespace
