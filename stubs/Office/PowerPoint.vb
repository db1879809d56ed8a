' Stand-in for Microsoft.Office.Interop.PowerPoint: the application, its presentations, slides and
' text boxes as the project's parts call them. No PowerPoint here: a presentation is its file, which
' Save As writes to the new place; slides and shapes are kept in memory.
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Core

Namespace Microsoft.Office.Interop.PowerPoint

    Public Enum PpSaveAsFileType
        ppSaveAsPresentation = 1
        ppSaveAsOpenXMLPresentationMacroEnabled = 25
        ppSaveAsDefault = 11
    End Enum

    Public Enum PpWindowState
        ppWindowMaximized = 3
    End Enum

    Public Class _Application

        Private ReadOnly _Presentations As Presentations
        Friend ActivePresentationField As Presentation

        Public Sub New()
            _Presentations = New Presentations(Me)
        End Sub

        Public ReadOnly Property Presentations As Presentations
            Get
                Return _Presentations
            End Get
        End Property

        Public ReadOnly Property ActivePresentation As Presentation
            Get
                If ActivePresentationField Is Nothing Then Throw New COMException("No presentation is open.")
                Return ActivePresentationField
            End Get
        End Property

        Public ReadOnly Property ActiveWindow As DocumentWindow
            Get
                Return ActivePresentation.WindowField
            End Get
        End Property

        Public Property WindowState As PpWindowState
        Public Property DisplayAlerts As Integer = 2
        Public Property Visible As MsoTriState = MsoTriState.msoTrue
        Public Property Caption As String = "PowerPoint"

        Public ReadOnly Property Version As String
            Get
                Return "16.0"
            End Get
        End Property

        Public Sub Quit()
            For Each p In _Presentations.ToList()
                p.Close()
            Next
        End Sub

    End Class

    Public Class Application
        Inherits _Application
    End Class

    <ProgId("PowerPoint.Application")>
    Public Class ApplicationClass
        Inherits Application
    End Class

    Public Class Presentations
        Implements IEnumerable

        Private ReadOnly _App As _Application
        Private ReadOnly _Items As New List(Of Presentation)

        Friend Sub New(ByVal app As _Application)
            _App = app
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return _Items.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Index As Object) As Presentation
            Get
                If TypeOf Index Is String Then
                    Dim key = CStr(Index)
                    Return _Items.First(Function(p) String.Equals(p.Name, key, StringComparison.OrdinalIgnoreCase))
                End If
                Return _Items(CInt(Index) - 1)
            End Get
        End Property

        Public Function Open(ByVal FileName As String, Optional ByVal [ReadOnly] As MsoTriState = MsoTriState.msoFalse, Optional ByVal Untitled As MsoTriState = MsoTriState.msoFalse, Optional ByVal WithWindow As MsoTriState = MsoTriState.msoTrue) As Presentation
            Dim p As New Presentation(_App)
            p.OpenFile(FileName, [ReadOnly] = MsoTriState.msoTrue)
            _Items.Add(p)
            _App.ActivePresentationField = p
            Return p
        End Function

        Friend Sub Remove(ByVal p As _Presentation)
            _Items.Remove(CType(p, Presentation))
            If _App.ActivePresentationField Is p Then _App.ActivePresentationField = _Items.LastOrDefault()
        End Sub

        Friend Function ToList() As List(Of Presentation)
            Return New List(Of Presentation)(_Items)
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _Items.GetEnumerator()
        End Function
    End Class

    Public Class _Presentation
        Inherits OfficeFileDocument

        Friend ReadOnly App As _Application
        Friend ReadOnly WindowField As DocumentWindow
        Private ReadOnly _Slides As New Slides

        Friend Sub New(ByVal app As _Application)
            Me.App = app
            WindowField = New DocumentWindow(Me)
        End Sub

        Public ReadOnly Property Slides As Slides
            Get
                Return _Slides
            End Get
        End Property

        Public Sub SaveAs(ByVal FileName As String, Optional ByVal FileFormat As PpSaveAsFileType = PpSaveAsFileType.ppSaveAsDefault, Optional ByVal EmbedTrueTypeFonts As MsoTriState = MsoTriState.msoTriStateMixed)
            SaveFileAs(FileName)
        End Sub

        Public Sub SaveCopyAs(ByVal FileName As String, Optional ByVal FileFormat As PpSaveAsFileType = PpSaveAsFileType.ppSaveAsDefault, Optional ByVal EmbedTrueTypeFonts As MsoTriState = MsoTriState.msoTriStateMixed)
            SaveFileCopyAs(FileName)
        End Sub

        Public Sub Close()
            App.Presentations.Remove(Me)
        End Sub

    End Class

    Public Class Presentation
        Inherits _Presentation

        Friend Sub New(ByVal app As _Application)
            MyBase.New(app)
        End Sub
    End Class

    Public Class DocumentWindow

        Private ReadOnly _Presentation As _Presentation

        Friend Sub New(ByVal presentation As _Presentation)
            _Presentation = presentation
        End Sub

        Public Sub Close()
            _Presentation.Close()
        End Sub

        Public Sub Activate()
            _Presentation.App.ActivePresentationField = CType(_Presentation, Presentation)
        End Sub

    End Class

    ''' <summary>The slides of a presentation; a slide is made on first use.</summary>
    Public Class Slides
        Implements IEnumerable

        Private ReadOnly _Items As New List(Of Slide)

        Public ReadOnly Property Count As Integer
            Get
                Return _Items.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Index As Object) As Slide
            Get
                Dim i = CInt(Index)
                While _Items.Count < i
                    _Items.Add(New Slide)
                End While
                Return _Items(i - 1)
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _Items.GetEnumerator()
        End Function
    End Class

    Public Class Slide
        Public ReadOnly Property Shapes As New Shapes
    End Class

    Public Class Shapes
        Implements IEnumerable

        Private ReadOnly _Items As New List(Of Shape)

        Public ReadOnly Property Count As Integer
            Get
                Return _Items.Count
            End Get
        End Property

        Public Function AddTextbox(ByVal Orientation As MsoTextOrientation, ByVal Left As Single, ByVal Top As Single, ByVal Width As Single, ByVal Height As Single) As Shape
            Dim s As New Shape With {.Name = "TextBox " & (_Items.Count + 1), .Left = Left, .Top = Top, .Width = Width, .Height = Height}
            _Items.Add(s)
            Return s
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _Items.GetEnumerator()
        End Function
    End Class

    Public Class Shape
        Public Property Name As String
        Public Property Left As Single
        Public Property Top As Single
        Public Property Width As Single
        Public Property Height As Single
        Public ReadOnly Property TextFrame As New TextFrame
    End Class

    Public Class TextFrame
        Public ReadOnly Property TextRange As New TextRange
    End Class

    Public Class TextRange
        Public Property Text As String = String.Empty
    End Class

End Namespace
