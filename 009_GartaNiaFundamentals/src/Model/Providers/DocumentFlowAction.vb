' Defines what a storage back end must provide for document flow actions: saving them, loading
' them by flow, user, document or version, recording responses, withdrawing, resending
' notifications and storing version hashes. Conversion from XML is fixed here and handed to
' Model.DocumentFlowAction, so subclasses only implement the MustOverride members. Option Strict
' On turns any implicit narrowing conversion or late binding in this file into a compile error.
Option Strict On

Imports GartaNia.Fundamentals.Enums

Namespace Model.Providers

    Public MustInherit Class DocumentFlowAction
        Inherits ProviderBase(Of Model.DocumentFlowAction)

#Region "Contructor and Singleton"

        ''' <summary>
        ''' Base constructor of data provider.
        ''' </summary>
        ''' <param name="provider">Defines data provider.</param>
        ''' <remarks>
        ''' Has to be called by inherited child class.
        ''' </remarks>
        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' Model.DocumentFlowAction must be written qualified, because inside Model.Providers the
        ''' bare name DocumentFlowAction binds to this provider class.
        ''' </summary>
        Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As Model.DocumentFlowAction
            Return Model.DocumentFlowAction.FromXml(Provider, currentElement)
        End Function

#End Region

#Region "Methods"

        Public MustOverride Function Save(documentFlowAction As Model.DocumentFlowAction) As Integer

        Public MustOverride Function LoadByDocumentFlowIdUserId(documentFlowId As Integer, userId As Integer) As Model.DocumentFlowAction

        Public MustOverride Function LoadActivesListByDocumentId(documentId As Integer, filterByCurrentUserId As Boolean) As GartaNiaObjectList(Of Model.DocumentFlowAction)

        Public MustOverride Function LoadActivesListByDocumentVersionId(documentVersionId As Integer) As GartaNiaObjectList(Of Model.DocumentFlowAction)

        Public MustOverride Function LoadActiveByDocumentFlowId(documentFlowId As Integer, biggerThanDocumentFlowActionId As Integer) As Model.DocumentFlowAction

        ''' <summary>
        ''' Enums.DocumentFlowResponseType is qualified for the same reason: Model.Providers also
        ''' holds a provider class named DocumentFlowResponseType, and the containing namespace is
        ''' searched before the imported enum namespace.
        ''' </summary>
        Public MustOverride Function SaveResponse(documentFlowId As Integer, responseText As String, responseIcon() As Byte, responseInterpretation As Enums.DocumentFlowResponseType, comment As String, signMethod As DocumentFlowSignMethod) As Boolean

        Public MustOverride Function IsActiveExist(documentFlowId As Integer) As Boolean

        Public MustOverride Sub SetTaskIdForActions(documentFlowId As Integer, userId As Integer, taskId As Integer)

        Public MustOverride Function LoadByDocumentFlowId(documentFlowId As Integer, recordsForMainDocumentOnly As Boolean) As GartaNiaObjectList(Of Model.DocumentFlowAction)

        Public MustOverride Sub Withdraw(documentFlowActionId As Integer)

        ''' <summary>
        ''' The ids arrive as one String rather than a list, so the separator and parsing are left
        ''' to each implementation, and callers must build the string in the format it expects.
        ''' </summary>
        Public MustOverride Function LoadByListDocumentFlowIds(documentFlowIds As String) As GartaNiaObjectList(Of Model.DocumentFlowAction)

        Public MustOverride Function GetDocumentVersionPathList(documentFlowId As Integer) As GartaNiaDictionary(Of Integer, String)

        Public MustOverride Sub SaveMD5(documentVersionId As Integer, md5Hash As String)

        Public MustOverride Sub ResendEmailNotification(documentFlowActionId As Integer)

        Public MustOverride Sub SaveBumpedDocumentVersionId(documentFlowId As Integer, documentId As Integer, bumpedDocumentVersionId As Integer)

#End Region

    End Class

End Namespace
