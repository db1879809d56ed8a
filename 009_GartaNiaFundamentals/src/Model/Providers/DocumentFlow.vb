' Declares the abstract provider for Model.DocumentFlow. Derived classes implement loading by id,
' by notification id or by filter and user, along with saving, deleting, cancelling and marking
' document versions. This class itself only forwards the Provider to ProviderBase, reports a fixed
' NodeType and delegates XML parsing to Model.DocumentFlow.FromXml.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Providers
Namespace Model.Providers
    Public MustInherit Class DocumentFlow
        Inherits ProviderBase(Of Model.DocumentFlow)

#Region "Public Methods"
        Public MustOverride Function LoadById(ByVal documentFlowId As Integer) As Model.DocumentFlow
        Public MustOverride Sub Delete(ByVal documentFlowId As Integer)
        ''' <summary>
        ''' Save returns an Integer, Delete is a Sub and Cancel returns a Boolean, so of the three
        ''' only Cancel reports a yes or no result.
        ''' </summary>
        Public MustOverride Function Save(ByVal documentFlow As Model.DocumentFlow) As Integer
        Public MustOverride Function IsRunningOnDocumentOrAttachment(ByVal documentId As Integer) As Boolean
        Public MustOverride Function LoadByNotificationId(ByVal notificationId As Integer) As Model.DocumentFlow
        Public MustOverride Sub MarkDocumentVersionsAsApproved(ByVal documentFlowId As Integer)
        Public MustOverride Function LoadAll(ByVal filterType As Model.DocumentFlow.FilterType, ByVal userId As Integer) As GartaNiaObjectList(Of Model.DocumentFlow)
        Public MustOverride Function LoadUnsendedNotificationList() As GartaNiaObjectList(Of Model.DocumentFlow)
        Public MustOverride Function Cancel(ByVal documentFlowId As Integer) As Boolean
#End Region

#Region "Constructor"
        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub
#End Region

        ''' <summary>
        ''' Overrides the base NodeType with a constant, so every instance of any derived class
        ''' returns NodeType.DocumentFlow.
        ''' </summary>
        Public Overrides ReadOnly Property NodeType As NodeType
            Get
                Return NodeType.DocumentFlow
            End Get
        End Property

        Public Overrides Function FromXml(ByVal currentElement As System.Xml.XmlElement) As Model.DocumentFlow
            Return Model.DocumentFlow.FromXml(Provider, currentElement)
        End Function

    End Class
End Namespace
