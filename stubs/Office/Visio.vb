' Stand-in for Microsoft.Office.Interop.Visio: the application and its documents as the project's
' parts call them. No Visio here: a document is its file, which Save As writes to the new place.
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Core

Namespace Microsoft.Office.Interop.Visio

    Public Class Application

        Private ReadOnly _Documents As Documents
        Friend ActiveDocumentField As Document

        Public Sub New()
            _Documents = New Documents(Me)
        End Sub

        Public ReadOnly Property Application As Application
            Get
                Return Me
            End Get
        End Property

        Public ReadOnly Property Documents As Documents
            Get
                Return _Documents
            End Get
        End Property

        ''' <summary>The document in front, or Nothing when none is open.</summary>
        Public ReadOnly Property ActiveDocument As Document
            Get
                Return ActiveDocumentField
            End Get
        End Property

        Public ReadOnly Property ActiveWindow As Window
            Get
                If ActiveDocumentField Is Nothing Then Return Nothing
                Return ActiveDocumentField.WindowField
            End Get
        End Property

        Public Sub Quit()
            For Each d In _Documents.ToList()
                d.Close()
            Next
        End Sub

    End Class

    <ProgId("Visio.Application")>
    Public Class ApplicationClass
        Inherits Application
    End Class

    Public Class Documents
        Implements IEnumerable

        Private ReadOnly _App As Application
        Private ReadOnly _Items As New List(Of Document)

        Friend Sub New(ByVal app As Application)
            _App = app
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return _Items.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Index As Object) As Document
            Get
                Return _Items(CInt(Index) - 1)
            End Get
        End Property

        ''' <summary>Opens a document from a file (Visio's Documents.Add with a file name does the same).</summary>
        Public Function Add(ByVal FileName As String) As Document
            Return Open(FileName)
        End Function

        Public Function Open(ByVal FileName As String) As Document
            Dim d As New DocumentClass(_App)
            d.OpenFile(FileName, False)
            _Items.Add(d)
            _App.ActiveDocumentField = d
            Return d
        End Function

        Friend Sub Remove(ByVal d As IVDocument)
            _Items.Remove(CType(d, Document))
            If _App.ActiveDocumentField Is d Then _App.ActiveDocumentField = _Items.LastOrDefault()
        End Sub

        Friend Function ToList() As List(Of Document)
            Return New List(Of Document)(_Items)
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _Items.GetEnumerator()
        End Function
    End Class

    Public Class IVDocument
        Inherits OfficeFileDocument

        Friend ReadOnly App As Application
        Friend ReadOnly WindowField As Window

        Friend Sub New(ByVal app As Application)
            Me.App = app
            WindowField = New Window(Me)
        End Sub

        Public Sub SaveAs(ByVal FileName As String)
            SaveFileAs(FileName)
        End Sub

        Public Sub Close()
            App.Documents.Remove(Me)
        End Sub

    End Class

    Public Class Document
        Inherits IVDocument

        Friend Sub New(ByVal app As Application)
            MyBase.New(app)
        End Sub
    End Class

    Public Class DocumentClass
        Inherits Document

        Friend Sub New(ByVal app As Application)
            MyBase.New(app)
        End Sub
    End Class

    Public Class Window

        Private ReadOnly _Document As IVDocument

        Friend Sub New(ByVal document As IVDocument)
            _Document = document
        End Sub

        Public Sub Close()
            _Document.Close()
        End Sub

    End Class

End Namespace
