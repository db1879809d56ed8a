Namespace Model
	''' <summary>
	''' The dispose pattern of every provider: callers dispose a provider they cloned, and a derived
	''' provider releases what it holds (the web-service provider its service clients) in
	''' Dispose(disposing). The base provider holds nothing to release. Written from its callers
	''' and the web-service provider's override.
	''' </summary>
	Partial Public MustInherit Class Provider
		Implements IDisposable

		Public Sub Dispose() Implements IDisposable.Dispose
			Dispose(True)
			GC.SuppressFinalize(Me)
		End Sub

		Protected Overridable Sub Dispose(disposing As Boolean)
		End Sub
	End Class
End Namespace
