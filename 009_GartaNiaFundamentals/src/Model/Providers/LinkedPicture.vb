' Declares the abstract provider for pictures linked to records, each identified by a TableId and
' record id pair: saving full pictures and thumbnails, loading, deleting, and change tracking. XML
' parsing goes to the model.
Imports GartaNia.Fundamentals.Enums

Namespace Model.Providers
Public MustInherit Class LinkedPicture
    Inherits ProviderBase(Of Model.LinkedPicture)

    Public MustOverride Sub DeleteByRecordId(ByVal tableId As TableId, ByVal recordId As Integer)
    Public MustOverride Function Save(ByVal linkedPicture As Model.LinkedPicture) As Integer
    ''' <summary>
    ''' Thumbnails have their own save and load methods, separate from the full picture.
    ''' </summary>
    Public MustOverride Function SaveThumb(ByVal linkedPicture As Model.LinkedPicture) As Integer
    Public MustOverride Function LoadByRecordId(ByVal tableId As TableId, ByVal recordId As Integer) As GartaNia.Fundamentals.Model.LinkedPicture
    Public MustOverride Function LoadThumbByRecordId(ByVal tableId As TableId, ByVal recordId As Integer) As Model.LinkedPicture
    ''' <summary>
    ''' currentDateUtc is ByRef, so the implementation can write a value back into the caller's
    ''' variable alongside the returned id array.
    ''' </summary>
    Public MustOverride Function GetUpdatedIds(ByVal lastUpdatedUtc As Date, ByRef currentDateUtc As Date) As Integer()
    ''' <summary>
    ''' mAXLastEdited is ByRef as well, so the caller's variable can come back changed.
    ''' </summary>
    Public MustOverride Function GetListOfUserIdWithLinkedPicture(ByRef mAXLastEdited As Date) As Integer()

    Public Sub New(ByVal provider As Provider)
        MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' Parsing is left to the model's shared FromXml, which receives this provider's Provider
    ''' reference.
    ''' </summary>
    Public Overrides Function FromXml(ByVal currentElement As System.Xml.XmlElement) As Model.LinkedPicture
        Return Model.LinkedPicture.FromXml(Provider, currentElement)
    End Function
End Class
End Namespace
