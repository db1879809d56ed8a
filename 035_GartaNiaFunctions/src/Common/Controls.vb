' Detaches all handlers of a named event from an object through reflection. It finds the delegate
' field that backs the event and removes each entry of that delegate's invocation list through the
' event's own remove accessor. If any lookup finds nothing, the call does nothing.
Namespace Common
	Public Class Controls
		Public Shared Sub RemoveHandlers(objectWithHandlers As Object, eventName As String)

			If objectWithHandlers IsNot Nothing AndAlso Not String.IsNullOrEmpty(eventName) Then

				' Any reflection failure is swallowed, so the call never throws and leaves the
				' handlers in whatever state they had reached.
				Try

					Dim controlType As Type = objectWithHandlers.GetType()
					Dim eventInfo = controlType.GetEvent(eventName)
					If eventInfo Is Nothing Then Return

					Dim fields = controlType.GetFields(Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.Static)
					If fields Is Nothing Then Return

					' The first field whose name contains the event name is taken. If the event
					' stores its handlers elsewhere, or that field does not hold a Delegate,
					' nothing is removed.
					Dim eventField = fields.Where(Function(p) p.Name.Contains(eventInfo.Name)).FirstOrDefault()
					If eventField Is Nothing Then Return

					Dim eventDelegate = TryCast(eventField.GetValue(objectWithHandlers), [Delegate])
					If eventDelegate Is Nothing Then Return

					Dim handlers = eventDelegate.GetInvocationList()
					If handlers Is Nothing Then Return

					For Each handlerVal In handlers
						eventInfo.RemoveEventHandler(objectWithHandlers, handlerVal)
					Next

				Catch ex As Exception

				End Try

			End If

		End Sub

	End Class
End Namespace
