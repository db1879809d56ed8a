' Holds the context of one web-hook event: the table, event type and type id that fired it, the
' sending object, and optionally that object's state before the event. The matching hooks are
' either passed in through Create or loaded lazily on the first read of FiredWebHooks, using the
' current TableId, EventType and TypeId. SenderObjectId gives the id to report for the sender.
Imports GartaNia.Fundamentals.Enums
Imports System.Net.Http

Namespace Model.WebHook

    Public Class WebHooksQueueManager
        Inherits GartaNiaObject

        ''' <summary>
        ''' Passing firedWebHooks skips the lazy database load; leaving it Nothing defers loading
        ''' until FiredWebHooks is first read.
        ''' </summary>
        Public Shared Function Create(provider As Provider, tableId As TableId, eventType As WebHookEventType, typeId As Integer, sender As GartaNiaObject, optional senderBeforeEvent as GartaNiaObject = Nothing, optional firedWebHooks As GartaNiaObjectList(Of webHook) = nothing) As WebHooksQueueManager
            If provider Is Nothing Then Throw New ArgumentNullException(NameOf(provider))
            Return New WebHooksQueueManager(provider) With {
                .TableId = tableId,
                .EventType = eventType,
                .TypeId = typeId,
                .SenderObject = sender,
                .SenderObjectBeforeEvent = senderBeforeEvent,
                ._FiredWebHooks = firedWebHooks
            }
        End Function

        Public Property TableId As TableId

        Public Property EventType As WebHookEventType

        Public Property TypeId As Integer

        Private _FiredWebHooks As GartaNiaObjectList(Of webHook)

        Public ReadOnly Property FiredWebHooks As GartaNiaObjectList(Of webHook)
            Get
                ' Loaded once and then cached, so later changes to TableId, EventType or TypeId do
                ' not refresh a list that is already loaded.
                If _FiredWebHooks Is Nothing Then
                    _FiredWebHooks = WebHook.LoadAllHomogeneous(Provider, TableId, EventType, TypeId)
                End If
                Return _FiredWebHooks
            End Get
        End Property

        Public Property SenderObject As GartaNiaObject

        Public Property SenderObjectBeforeEvent As GartaNiaObject

        Public ReadOnly Property SenderObjectId As Integer
            Get
                ' A DocumentVersion reports its parent DocumentId rather than its own id;
                ' SenderObject must be set, or the other branch throws NullReferenceException.
                If TypeOf SenderObject Is DocumentVersion Then
                    Return CType(SenderObject, DocumentVersion).DocumentId
                Else
                    Return SenderObject.GetGartaNiaObjectId
                End If
            End Get
        End Property

        Friend Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

    End Class

End Namespace
