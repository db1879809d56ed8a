' Stand-in for the part that Word documents, Excel workbooks, PowerPoint presentations, Visio
' documents and Project files share in the Office interop libraries: a document opened from a file,
' with its name, path, read-only and saved state, its custom properties, Save and Save As. No Office
' here: the file itself is the document's content, so Save As writes the file to the new place.
Imports System.IO

Namespace Microsoft.Office.Core

    Public MustInherit Class OfficeFileDocument

        Private _FullName As String = String.Empty
        Private _Untitled As String

        Protected Sub New()
        End Sub

        ''' <summary>The name a new document shows until it is saved ("Document1", "Book1", ...).</summary>
        Protected Sub SetUntitled(ByVal name As String)
            _Untitled = name
            _FullName = String.Empty
        End Sub

        Friend Overridable Sub OpenFile(ByVal fileName As String, ByVal isReadOnly As Boolean)
            If Not File.Exists(fileName) Then Throw New FileNotFoundException("The file could not be found.", fileName)
            _FullName = System.IO.Path.GetFullPath(fileName)
            _Untitled = Nothing
            Me.ReadOnly = isReadOnly OrElse (New FileInfo(fileName).Attributes And FileAttributes.ReadOnly) = FileAttributes.ReadOnly
            Me.Saved = True
        End Sub

        Public ReadOnly Property FullName As String
            Get
                If String.IsNullOrEmpty(_FullName) Then Return _Untitled
                Return _FullName
            End Get
        End Property

        Public ReadOnly Property Name As String
            Get
                If String.IsNullOrEmpty(_FullName) Then Return _Untitled
                Return System.IO.Path.GetFileName(_FullName)
            End Get
        End Property

        ''' <summary>The folder of the file; empty for a document never saved.</summary>
        Public ReadOnly Property Path As String
            Get
                If String.IsNullOrEmpty(_FullName) Then Return String.Empty
                Return System.IO.Path.GetDirectoryName(_FullName)
            End Get
        End Property

        Public Property [ReadOnly] As Boolean

        Public Property Saved As Boolean = True

        Private _CustomDocumentProperties As New DocumentProperties

        Public ReadOnly Property CustomDocumentProperties As Object
            Get
                Return _CustomDocumentProperties
            End Get
        End Property

        ''' <summary>Writes the document's content to the given file (the file held, by default).</summary>
        Protected Overridable Sub WriteTo(ByVal fileName As String)
            OfficeArguments.CopyDocumentFile(_FullName, fileName)
        End Sub

        Public Overridable Sub Save()
            If String.IsNullOrEmpty(_FullName) Then Throw New InvalidOperationException("The document has no file name yet; use SaveAs.")
            If Me.ReadOnly Then Throw New IOException("The document is read-only: " & _FullName)
            WriteTo(_FullName)
            Me.Saved = True
        End Sub

        ''' <summary>Writes the document to a new file and goes on as that file.</summary>
        Protected Sub SaveFileAs(ByVal fileName As Object)
            Dim target As String = Convert.ToString(fileName)
            If String.IsNullOrEmpty(target) Then Throw New ArgumentException("A file name is needed.")
            target = System.IO.Path.GetFullPath(target)
            WriteTo(target)
            _FullName = target
            _Untitled = Nothing
            Me.ReadOnly = False
            Me.Saved = True
        End Sub

        ''' <summary>Writes a copy of the document; the document stays as it is.</summary>
        Protected Sub SaveFileCopyAs(ByVal fileName As Object)
            Dim target As String = Convert.ToString(fileName)
            If String.IsNullOrEmpty(target) Then Throw New ArgumentException("A file name is needed.")
            WriteTo(System.IO.Path.GetFullPath(target))
        End Sub

    End Class

End Namespace
