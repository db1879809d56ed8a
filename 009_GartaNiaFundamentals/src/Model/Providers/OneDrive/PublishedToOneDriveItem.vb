Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.OneDrive
Imports GartaNia.Fundamentals.Model.Providers

Namespace Model.Providers.OneDrive

    ''' <summary>
    ''' Sits in the Providers.OneDrive namespace rather than Providers, so callers must import or
    ''' qualify that namespace. Items are keyed by a String id, not an Integer.
    ''' </summary>
    Public MustInherit Class PublishedToOneDriveItem
        Inherits ProviderBase(Of Model.OneDrive.PublishedToOneDriveItem)

        Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

#Region " Public "

        ''' <summary>
        ''' A Sub, so unlike most Save methods in these providers it returns no id.
        ''' </summary>
        Public MustOverride Sub Save(ByVal item As Model.OneDrive.PublishedToOneDriveItem)

        Public MustOverride Function LoadById(ByVal oneDriveId As String) As Model.OneDrive.PublishedToOneDriveItem

        Public MustOverride Function LoadByRecord(ByVal recordId As Integer, ByVal tableId As TableId) As Model.OneDrive.PublishedToOneDriveItem

        ''' <summary>
        ''' All ids travel in a single string. The separator is fixed by the implementation.
        ''' </summary>
        Public MustOverride Function LoadByIds(ByVal oneDriveIds As String) As GartaNiaObjectList(Of Model.OneDrive.PublishedToOneDriveItem)

        Public MustOverride Sub Delete(ByVal oneDriveId As String)

        ''' <summary>
        ''' Rebuilds an item from XML through the model's factory, passing this object's Provider
        ''' along.
        ''' </summary>
        Public Overrides Function FromXml(ByVal currentElement As System.Xml.XmlElement) As Model.OneDrive.PublishedToOneDriveItem
            Return Model.OneDrive.PublishedToOneDriveItem.FromXml(Me.Provider, currentElement)
        End Function

#End Region

    End Class


End Namespace
