Namespace Functions
Public NotInheritable Class Web
	' Prevent instantiation (static utility class).
	Private Sub New()
	End Sub

	''' <summary>
	''' Converts a path beginning with ~ into an absolute path using
	''' the application's virtual base path (e.g. "/NOTES").
	''' If <paramref name="relativePath"/> already looks absolute
	''' (typically starts with "/"), it is returned adjusted only
	''' with the given <paramref name="appVirtualPath"/>.
	''' </summary>
	''' <param name="relativePath">Path possibly beginning with tilde, e.g. "~/images/logo.png".</param>
	''' <param name="appVirtualPath">The application base path, e.g. "/NOTES" or "" for root.</param>
	''' <returns>An absolute path beginning with "/" suitable for URL building.</returns>
	Public Shared Function ToAbsolute(relativePath As String, appVirtualPath As String) As String
		If String.IsNullOrEmpty(relativePath) Then
			Return String.Empty
		End If

		' Backslashes become forward slashes first, so "~\img\a.png" is handled like
		' "~/img/a.png".
		Dim path As String = relativePath.Trim().Replace("\"c, "/"c)

		' Remove tilde
		If path.StartsWith("~/", StringComparison.Ordinal) Then
			' Only the single tilde is dropped, and the slash after it is kept.
			path = path.Substring(1) ' drop "~"
		ElseIf path.StartsWith("~", StringComparison.Ordinal) Then
			' A bare "~img" loses its tilde and gets a leading slash below, giving "/img".
			path = path.Substring(1)
		End If

		' Ensure leading slash
		If Not path.StartsWith("/", StringComparison.Ordinal) Then
			path = "/" & path
		End If

		Dim basePath As String = appVirtualPath

		' Normalize app base path
		If String.IsNullOrEmpty(basePath) OrElse basePath = "/" Then
			' An empty or "/" base returns the path alone, so the result never starts with "//".
			Return path
		End If

		' Worked number: base " NOTES/ " with "~/a.png" gives "/NOTES/a.png".
		basePath = basePath.Trim()
		If Not basePath.StartsWith("/", StringComparison.Ordinal) Then
			basePath = "/" & basePath
		End If

		' Remove trailing slash from base path
		basePath = basePath.TrimEnd("/"c)

		' Combine
		Return basePath & path
	End Function

	''' <summary>
	''' Ensures a URL string ends with a trailing slash.
	''' Useful when using a Web base URL as Uri base.
	''' </summary>
	Public Shared Function EnsureTrailingSlash(url As String) As String
		If String.IsNullOrEmpty(url) Then
			' Empty input yields the root "/" rather than an empty string.
			Return "/"
		End If

		If url.EndsWith("/", StringComparison.Ordinal) Then
			Return url
		End If

		Return url & "/"
	End Function

	''' <summary>
	''' Removes all trailing slashes from a URL.
	''' </summary>
	Public Shared Function RemoveTrailingSlash(url As String) As String
		If String.IsNullOrEmpty(url) Then
			Return String.Empty
		End If

		' Every trailing slash is removed, so "/" and "///" both become "".
		Return url.TrimEnd("/"c)
	End Function

	''' <summary>
	''' Normalizes a virtual path to conventional URL style:
	''' strips leading "~" / "/" and uses forward slashes.
	''' </summary>
	Public Shared Function NormalizeVirtualPath(path As String) As String
		If String.IsNullOrEmpty(path) Then
			Return String.Empty
		End If

		Dim p As String = path.Trim()
		' Any run of leading "~" and "/" characters is removed; "~//docs/a" becomes "docs/a".
		p = p.Replace("\"c, "/"c)
		p = p.TrimStart("~"c, "/"c)

		Return p
	End Function

	''' <summary>
	''' Converts a virtual path to a server path under baseFolder.
	''' </summary>
	Public Shared Function ToPhysicalPath(baseFolder As String, virtualPath As String) As String
		Dim rel As String = NormalizeVirtualPath(virtualPath)
		' The path is relative at this point, so Path.Combine appends it under baseFolder using
		' the host's separator.
		rel = rel.Replace("/"c, System.IO.Path.DirectorySeparatorChar)

		Return System.IO.Path.Combine(baseFolder, rel)
	End Function

	''' <summary>
	''' Builds an absolute URL from components, using forward slashes.
	''' </summary>
	Public Shared Function BuildUrl(scheme As String, host As String, basePath As String, relativePath As String) As String
		' relativePath is turned into an absolute path starting with "/"
		Dim absolutePath As String = ToAbsolute(relativePath, "")

		' basePath is like "/NOTES" – we want "/NOTES" + absolutePath
		Dim bp As String = String.Empty

		If Not String.IsNullOrEmpty(basePath) Then
			' Trimming both ends makes "NOTES", "/NOTES/" and "NOTES/" all give "/NOTES".
			Dim tmp As String = basePath.Trim("/"c)
			If tmp.Length > 0 Then bp = "/" & tmp
		End If

		Return scheme & "://" & host & bp & absolutePath
	End Function

	''' <summary>
	''' Ensures that the given path ends with a trailing slash.
	''' Useful for URL prefixes like "http://host/NOTES/".
	''' </summary>
	Public Shared Function AppendTrailingSlash(path As String) As String
		If String.IsNullOrEmpty(path) Then
			Return "/"
		End If

		If path = "/" Then
			Return "/"
		End If

		If path.EndsWith("/", StringComparison.Ordinal) Then
			Return path
		End If

		Return path & "/"
	End Function

End Class
End Namespace
