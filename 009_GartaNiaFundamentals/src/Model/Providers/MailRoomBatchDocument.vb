' Abstract provider for Model.MailRoomBatchDocument. Implementations load unassigned or
' distributed batch documents, save and delete them, and record exceptions by batch. They also
' store and read back a service activity string. XML parsing goes through the model type.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model

Namespace Model.Providers


    Public MustInherit Class MailRoomBatchDocument
        Inherits ProviderBase(Of Model.MailRoomBatchDocument)

        Public MustOverride Function LoadUnassigned() As GartaNiaObjectList(Of Model.MailRoomBatchDocument)
        Public MustOverride Function Save(mailroomBatchDocument As Model.MailRoomBatchDocument) As Integer
        Public MustOverride Sub Delete(Id As Integer)
        ''' <summary>
        ''' SaveServiceActivity and GetServiceActivity form a String pair, so the format written
        ''' must be the one readers of GetServiceActivity expect.
        ''' </summary>
        Public MustOverride Sub SaveServiceActivity(activityString As String)
        Public MustOverride Function GetServiceActivity() As String
        Public MustOverride Function LoadDistributed() As GartaNiaObjectList(Of Model.MailRoomBatchDocument)
        Public MustOverride Sub SaveException(batchName As String, scanningStation As String, batchGuid As String, exceptionString As String)

        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub


        Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As Model.MailRoomBatchDocument
            Return Model.MailRoomBatchDocument.FromXml(Me.Provider, currentElement)
        End Function

    End Class

End Namespace
