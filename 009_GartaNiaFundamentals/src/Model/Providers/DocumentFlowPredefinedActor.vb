' Abstract provider for predefined actors attached to a document flow type. Implementations load
' the list for one flow type id, save a single actor and return an Integer, and delete by id. XML
' conversion goes through the shared Model.DocumentFlowPredefinedActor.FromXml with this
' provider's inherited Provider value, so only the three storage members vary between back ends.
Option Strict On

Imports GartaNia.Fundamentals.Enums

Namespace Model.Providers

    Public MustInherit Class DocumentFlowPredefinedActor
        Inherits ProviderBase(Of Model.DocumentFlowPredefinedActor)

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

        Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As Model.DocumentFlowPredefinedActor
            Return Model.DocumentFlowPredefinedActor.FromXml(Provider, currentElement)
        End Function

#End Region

#Region "Methods"

        Public MustOverride Function LoadByDocumentFlowTypeId(documentFlowTypeId As Integer) As GartaNiaObjectList(Of Model.DocumentFlowPredefinedActor)

        Public MustOverride Sub Delete(predefinedActorId As Integer)

        Public MustOverride Function Save(documentFlowPredefinedActor As Model.DocumentFlowPredefinedActor) As Integer

#End Region

    End Class

End Namespace
