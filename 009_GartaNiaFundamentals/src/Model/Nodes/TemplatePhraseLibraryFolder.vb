Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Templates
Imports GartaNia.Fundamentals.Enums.Templates

Namespace Model.Nodes
''' <summary>
''' A phrase library template contains a sterling table where records can be stored
''' </summary>
''' <remarks></remarks>
Public Class TemplatePhraseLibraryFolder
	Inherits TemplateFolderBase

#Region "Constructor"

	Friend Sub New(ByVal provider As Provider)
		MyBase.New(provider)
		NodeType = NodeType.TemplatePhraseLibraryFolder
	End Sub

#End Region

#Region "SharedFunctions"

	''' <summary>
	''' Creates a new TemplatePhraseLibraryFolder
	''' </summary>
	''' <param name="provider"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Shared Function Create(ByVal provider As Provider) As TemplatePhraseLibraryFolder
		If (provider Is Nothing) Then
			Throw New ArgumentNullException("provider")
		End If
		Return New TemplatePhraseLibraryFolder(provider)
	End Function


	''' <summary>
	''' Checks if a file can be used to create a new template
	''' </summary>
	''' <param name="fileName"></param>
	''' <returns></returns>
	Public Shared Function IsFileAllowedForPhraseLibraryTemplate(fileName As String) As Boolean
		' Null or empty names are rejected before Path.GetExtension is reached.
		If String.IsNullOrEmpty(fileName) Then Return False

		Dim fileExtension As String = System.IO.Path.GetExtension(fileName)
		If Not String.IsNullOrEmpty(fileExtension) Then
			' The comparison is case-insensitive: "Letter.DOCX" and "x.docm" pass, while
			' "Letter.doc" and a name without an extension return False.
			If fileExtension.ToLower() = ".docx" OrElse fileExtension.ToLower() = ".docm" Then Return True
		End If

		Return False
	End Function

#End Region
End Class
End Namespace
