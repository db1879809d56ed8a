' Manages document flow types through the web service Provider, consulting a shared offline cache
' first for reads. LoadAll and LoadByDocumentFlowTypeId delegate to
' SharedOfflineProvider.DocumentFlowType when CacheExists is true. Otherwise LoadAll requests the
' list, and the single-type lookup searches it in memory. InUse, CheckName and CanBeDeleted map a
' null reply to False, Save maps it to 0, and Copy and the loaders map it to Nothing.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Providers.WebService.Provider

Namespace Model.Providers.WebService
    Public Class DocumentFlowType
        Inherits Fundamentals.Model.Providers.DocumentFlowType

        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        Public ReadOnly Property WebServiceProvider() As Provider
            Get
                ' Raises InvalidCastException if the inherited provider is not the web service
                ' Provider.
                Return CType(Provider, Provider)
            End Get
        End Property

        Public Overrides Function LoadByDocumentFlowTypeId(ByVal documentFlowTypeId As Integer) As Fundamentals.Model.DocumentFlowType
            If CacheExists Then
                Return SharedOfflineProvider.DocumentFlowType.LoadByDocumentFlowTypeId(documentFlowTypeId)
            Else
                ' Calls LoadAll with loadOnlyAllowed set to False, so the lookup does not ask for
                ' the allowed-only list.
                Dim all As GartaNiaObjectList(Of Fundamentals.Model.DocumentFlowType) = Me.LoadAll(False)
                ' First would throw when nothing matches, so the Count check runs before it, and
                ' if several types share the id the first in list order is returned. For example,
                ' ids 3 and 7 give type 7 for 7 and Nothing for 9.
                If all IsNot Nothing AndAlso all.Where(Function(t) t.DocumentFlowTypeId = documentFlowTypeId).Count <> 0 Then
                    Return all.Where(Function(t) t.DocumentFlowTypeId = documentFlowTypeId).First
                Else
                    Return Nothing
                End If
            End If
        End Function

        Public Overrides Function LoadAll(ByVal loadOnlyAllowed As Boolean) As GartaNiaObjectList(Of Fundamentals.Model.DocumentFlowType)
            If CacheExists Then
                ' The cache path forwards loadOnlyAllowed unchanged, so cached reads and server
                ' reads take the same flag.
                Return SharedOfflineProvider.DocumentFlowType.LoadAll(loadOnlyAllowed)
            Else
                Dim request As New Provider.Request
                ' The flag travels as a Boolean parameter, and the Job applies it.
                request.Parameters.Add("loadOnlyAllowed", loadOnlyAllowed)
                Dim response As Provider.Response = WebServiceProvider.Execute(Job.GetDocumentFlowTypeList, request)

                If response.ServerReturnedNull Then
                    Return Nothing
                Else
                    Dim result As New GartaNiaObjectList(Of Fundamentals.Model.DocumentFlowType)
                    Return GartaNiaObjectList(Of Fundamentals.Model.DocumentFlowType).FromXmlString(Me.Provider.DocumentFlowType, response.ToString())
                End If
            End If
        End Function

        Public Overrides Function InUse(ByVal DocumentFlowTypeId As Integer) As Boolean
            Dim request As New Provider.Request
            request.Parameters.Add("documentFlowTypeId", DocumentFlowTypeId)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.IsDocumentFlowTypeInUse, request)

            If response.ServerReturnedNull Then
                ' A null reply reads as False, meaning not in use; any other text is converted to
                ' Boolean.
                Return False
            Else
                Return CType(response.ToString(), Boolean)
            End If
        End Function

        Public Overrides Sub Delete(ByVal documentFlowTypeId As Integer)
            Dim request As New Provider.Request
            request.Parameters.Add("documentFlowTypeId", documentFlowTypeId)
            WebServiceProvider.Execute(Job.DeleteDocumentFlowType, request)
        End Sub

        Public Overrides Function Save(ByVal documentFlowType As Fundamentals.Model.DocumentFlowType) As Integer
            Dim request As New Provider.Request
            request.Parameters.Add("documentFlowType", documentFlowType.ToXmlString())
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.SaveDocumentFlowType, request)

            If response.ServerReturnedNull Then
                Return 0
            Else
                Return CType(response.ToString(), Integer)
            End If
        End Function

        Public Overrides Function CheckName(ByVal id As Integer, ByVal name As String) As Boolean
            Dim request As New Provider.Request
            request.Parameters.Add("id", id)
            request.Parameters.Add("name", name)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.CheckDocumentFlowTypeName, request)

            ' What True means is decided by the CheckDocumentFlowTypeName Job; a null reply reads
            ' as False.
            If response.ServerReturnedNull Then
                Return False
            Else
                Return CType(response.ToString(), Boolean)
            End If
        End Function

        Public Overrides Function Copy(ByVal originalDocumentFlowTypeId As Integer, ByVal newName As String) As Fundamentals.Model.DocumentFlowType
            Dim request As New Provider.Request
            request.Parameters.Add("originalDocumentFlowTypeId", originalDocumentFlowTypeId)
            request.Parameters.Add("newName", newName)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.CopyDocumentFlowType, request)

            If response.ServerReturnedNull Then
                Return Nothing
            Else
                ' The copy comes back as XML and is rebuilt as a new DocumentFlowType, with the
                ' inherited Provider passed to FromXml.
                Return Fundamentals.Model.DocumentFlowType.FromXml(Provider, response.ToXmlElement())
            End If
        End Function

        Public Overrides Function CanBeDeleted(ByVal documentFlowTypeId As Integer) As Boolean
            Dim request As New Provider.Request
            request.Parameters.Add("documentFlowTypeId", documentFlowTypeId)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.CanDocumentFlowTypeBeDeleted, request)

            If response.ServerReturnedNull Then
                ' A null reply reads as False, so the type is treated as not deletable when the
                ' server returns nothing.
                Return False
            Else
                Return CType(response.ToString(), Boolean)
            End If
        End Function
    End Class

End Namespace
