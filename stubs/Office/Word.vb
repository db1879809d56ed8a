' Stand-in for Microsoft.Office.Interop.Word: the application, its documents, selection, ranges,
' fields and pictures as the project's parts call them. No Word here: a document is its text in
' memory, read from a .docx (DocumentFormat.OpenXml) or text file when opened, and written back as
' a .docx (or plain text) when it was changed; an unchanged document is saved by copying its file.
Imports System.IO
Imports System.Runtime.InteropServices
Imports DocumentFormat.OpenXml.Packaging
Imports Microsoft.Office.Core
Imports W = DocumentFormat.OpenXml.Wordprocessing

Namespace Microsoft.Office.Interop.Word

    Public Enum WdSaveFormat
        wdFormatDocument = 0
        wdFormatXMLDocument = 12
        wdFormatXMLDocumentMacroEnabled = 13
    End Enum

    Public Enum WdAlertLevel
        wdAlertsNone = 0
        wdAlertsAll = -1
    End Enum

    Public Enum WdWindowState
        wdWindowStateMaximize = 1
    End Enum

    Public Enum WdFieldType
        wdFieldMergeField = 59
    End Enum

    Public Enum WdWrapType
        wdWrapNone = 3
    End Enum

    Public Enum WdRelativeVerticalPosition
        wdRelativeVerticalPositionPage = 1
    End Enum

    Public Class _Application

        Private ReadOnly _Documents As Documents
        Private ReadOnly _Selection As Selection
        Friend ActiveDocumentField As Document

        ''' <summary>What Copy put on the clipboard (shared by all the Word applications, like the system's).</summary>
        Friend Shared Clipboard As String = String.Empty

        Public Sub New()
            _Documents = New Documents(Me)
            _Selection = New Selection(Me)
        End Sub

        Public ReadOnly Property Application As Application
            Get
                Return CType(Me, Application)
            End Get
        End Property

        Public ReadOnly Property Documents As Documents
            Get
                Return _Documents
            End Get
        End Property

        Public ReadOnly Property ActiveDocument As Document
            Get
                If ActiveDocumentField Is Nothing Then Throw New COMException("This command is not available because no document is open.")
                Return ActiveDocumentField
            End Get
        End Property

        Public ReadOnly Property ActiveWindow As Window
            Get
                Return ActiveDocument.ActiveWindowField
            End Get
        End Property

        Public ReadOnly Property Selection As Selection
            Get
                Return _Selection
            End Get
        End Property

        Public Property DisplayAlerts As WdAlertLevel = WdAlertLevel.wdAlertsAll
        Public Property WindowState As WdWindowState
        Public Property Visible As Boolean = True
        Public Property Caption As String = "Word"

        Public ReadOnly Property Version As String
            Get
                Return "16.0"
            End Get
        End Property

        Public ReadOnly Property LanguageSettings As LanguageSettings = New LanguageSettings

        ''' <summary>Raised as a document is about to close (Word's application event).</summary>
        Public Event DocumentBeforeClose(ByVal Doc As Document, ByRef Cancel As Boolean)

        Friend Function RaiseDocumentBeforeClose(ByVal doc As Document) As Boolean
            Dim cancel As Boolean = False
            RaiseEvent DocumentBeforeClose(doc, cancel)
            Return cancel
        End Function

        Public Sub Quit(Optional ByRef SaveChanges As Object = Nothing, Optional ByRef OriginalFormat As Object = Nothing, Optional ByRef RouteDocument As Object = Nothing)
            For Each d In _Documents.ToList()
                d.Close(SaveChanges)
            Next
        End Sub

    End Class

    Public Class Application
        Inherits _Application
    End Class

    <ProgId("Word.Application")>
    Public Class ApplicationClass
        Inherits Application
    End Class

    Public Class Documents
        Implements IEnumerable

        Private ReadOnly _App As _Application
        Private ReadOnly _Items As New List(Of Document)
        Private _Counter As Integer

        Friend Sub New(ByVal app As _Application)
            _App = app
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return _Items.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Index As Object) As Document
            Get
                If TypeOf Index Is String Then
                    Dim key = CStr(Index)
                    Return _Items.First(Function(d) String.Equals(d.Name, key, StringComparison.OrdinalIgnoreCase) OrElse String.Equals(d.FullName, key, StringComparison.OrdinalIgnoreCase))
                End If
                Return _Items(CInt(Index) - 1)
            End Get
        End Property

        Public Function Add(Optional ByRef Template As Object = Nothing, Optional ByRef NewTemplate As Object = Nothing, Optional ByRef DocumentType As Object = Nothing, Optional ByRef Visible As Object = Nothing) As Document
            _Counter += 1
            Dim doc As New Document(_App, "Document" & _Counter)
            If OfficeArguments.IsGiven(Template) AndAlso File.Exists(CStr(Template)) Then doc.Content.Text = Document.ReadText(CStr(Template))
            Register(doc)
            Return doc
        End Function

        Public Function Open(ByRef FileName As Object, Optional ByRef ConfirmConversions As Object = Nothing, Optional ByRef [ReadOnly] As Object = Nothing, Optional ByRef AddToRecentFiles As Object = Nothing, Optional ByRef PasswordDocument As Object = Nothing, Optional ByRef PasswordTemplate As Object = Nothing, Optional ByRef Revert As Object = Nothing, Optional ByRef WritePasswordDocument As Object = Nothing, Optional ByRef WritePasswordTemplate As Object = Nothing, Optional ByRef Format As Object = Nothing, Optional ByRef Encoding As Object = Nothing, Optional ByRef Visible As Object = Nothing, Optional ByRef OpenAndRepair As Object = Nothing, Optional ByRef DocumentDirection As Object = Nothing, Optional ByRef NoEncodingDialog As Object = Nothing, Optional ByRef XMLTransform As Object = Nothing) As Document
            Dim path As String = System.IO.Path.GetFullPath(CStr(FileName))
            Dim existing = _Items.FirstOrDefault(Function(d) String.Equals(d.FullName, path, StringComparison.OrdinalIgnoreCase))
            If existing IsNot Nothing Then
                _App.ActiveDocumentField = existing
                Return existing
            End If
            Dim doc As New Document(_App, Nothing)
            doc.OpenFile(path, OfficeArguments.AsBoolean([ReadOnly], False))
            Register(doc)
            Return doc
        End Function

        Private Sub Register(ByVal doc As Document)
            _Items.Add(doc)
            _App.ActiveDocumentField = doc
        End Sub

        Friend Sub Remove(ByVal doc As Document)
            _Items.Remove(doc)
            If _App.ActiveDocumentField Is doc Then _App.ActiveDocumentField = _Items.LastOrDefault()
        End Sub

        Friend Function ToList() As List(Of Document)
            Return New List(Of Document)(_Items)
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _Items.GetEnumerator()
        End Function
    End Class

    Public Class _Document
        Inherits OfficeFileDocument

        Friend ReadOnly App As _Application
        Friend ActiveWindowField As Window
        Private _LoadedText As String = String.Empty
        Private ReadOnly _Content As Range
        Private ReadOnly _Fields As Fields
        Private ReadOnly _InlineShapes As InlineShapes
        Private ReadOnly _Variables As New Variables
        Private ReadOnly _Windows As New List(Of Window)
        Friend TextValue As String = String.Empty

        Friend Sub New(ByVal app As _Application, ByVal untitledName As String)
            Me.App = app
            If untitledName IsNot Nothing Then SetUntitled(untitledName)
            _Content = New Range(Me, -1, -1)
            _Fields = New Fields(Me)
            _InlineShapes = New InlineShapes(Me)
            ActiveWindowField = New Window(Me)
            _Windows.Add(ActiveWindowField)
        End Sub

        Friend Overrides Sub OpenFile(ByVal fileName As String, ByVal isReadOnly As Boolean)
            MyBase.OpenFile(fileName, isReadOnly)
            TextValue = ReadText(fileName)
            _LoadedText = TextValue
        End Sub

        ''' <summary>The text of a .docx (its paragraphs, each ended by a carriage return, as Word
        ''' gives it) or of any other file read as text.</summary>
        Friend Shared Function ReadText(ByVal fileName As String) As String
            Dim ext = System.IO.Path.GetExtension(fileName).ToLowerInvariant()
            If ext = ".docx" OrElse ext = ".docm" OrElse ext = ".dotx" OrElse ext = ".dotm" Then
                If New FileInfo(fileName).Length = 0 Then Return String.Empty
                Using doc = WordprocessingDocument.Open(fileName, False)
                    Dim body = doc.MainDocumentPart?.Document?.Body
                    If body Is Nothing Then Return String.Empty
                    Dim sb As New Text.StringBuilder
                    For Each p In body.Descendants(Of W.Paragraph)()
                        sb.Append(p.InnerText).Append(vbCr)
                    Next
                    Return sb.ToString()
                End Using
            End If
            If ext = ".doc" OrElse ext = ".dot" OrElse ext = ".rtf" Then Return String.Empty
            Return File.ReadAllText(fileName)
        End Function

        Protected Overrides Sub WriteTo(ByVal fileName As String)
            If TextValue = _LoadedText AndAlso Not String.IsNullOrEmpty(MyBase.FullName) AndAlso File.Exists(MyBase.FullName) Then
                MyBase.WriteTo(fileName)
                Return
            End If
            Dim dir = System.IO.Path.GetDirectoryName(fileName)
            If Not Directory.Exists(dir) Then Directory.CreateDirectory(dir)
            Dim ext = System.IO.Path.GetExtension(fileName).ToLowerInvariant()
            If ext = ".docx" OrElse ext = ".docm" OrElse ext = ".dotx" OrElse ext = ".dotm" OrElse ext = ".doc" Then
                Using doc = WordprocessingDocument.Create(fileName, DocumentFormat.OpenXml.WordprocessingDocumentType.Document)
                    Dim main = doc.AddMainDocumentPart()
                    Dim body As New W.Body
                    For Each line In TextValue.TrimEnd(ControlChars.Cr).Split(ControlChars.Cr)
                        body.AppendChild(New W.Paragraph(New W.Run(New W.Text(line) With {.Space = DocumentFormat.OpenXml.SpaceProcessingModeValues.Preserve})))
                    Next
                    main.Document = New W.Document(body)
                    main.Document.Save()
                End Using
            Else
                File.WriteAllText(fileName, TextValue)
            End If
            _LoadedText = TextValue
        End Sub

        Public ReadOnly Property Application As Application
            Get
                Return CType(App, Application)
            End Get
        End Property

        Public ReadOnly Property SaveFormat As Integer
            Get
                Select Case System.IO.Path.GetExtension(If(MyBase.FullName, "")).ToLowerInvariant()
                    Case ".doc" : Return WdSaveFormat.wdFormatDocument
                    Case ".docm" : Return WdSaveFormat.wdFormatXMLDocumentMacroEnabled
                    Case Else : Return WdSaveFormat.wdFormatXMLDocument
                End Select
            End Get
        End Property

        Public ReadOnly Property Content As Range
            Get
                Return _Content
            End Get
        End Property

        Public Function Range(Optional ByRef Start As Object = Nothing, Optional ByRef [End] As Object = Nothing) As Range
            Dim s As Integer = If(OfficeArguments.IsGiven(Start), CInt(Start), 0)
            Dim e As Integer = If(OfficeArguments.IsGiven([End]), CInt([End]), TextValue.Length)
            Return New Range(Me, s, e)
        End Function

        Public ReadOnly Property Fields As Fields
            Get
                Return _Fields
            End Get
        End Property

        Public ReadOnly Property InlineShapes As InlineShapes
            Get
                Return _InlineShapes
            End Get
        End Property

        Public ReadOnly Property Variables As Variables
            Get
                Return _Variables
            End Get
        End Property

        Public ReadOnly Property Windows As IEnumerable
            Get
                Return _Windows
            End Get
        End Property

        ''' <summary>Told the new text on every change (an Outlook item edited in this document).</summary>
        Friend TextChangedCallback As Action(Of String)

        Friend Sub Changed()
            Me.Saved = False
            If TextChangedCallback IsNot Nothing Then TextChangedCallback(TextValue)
        End Sub

        Public Sub Activate()
            App.ActiveDocumentField = CType(Me, Document)
        End Sub

        Public Sub SaveAs(Optional ByRef FileName As Object = Nothing, Optional ByRef FileFormat As Object = Nothing, Optional ByRef LockComments As Object = Nothing, Optional ByRef Password As Object = Nothing, Optional ByRef AddToRecentFiles As Object = Nothing, Optional ByRef WritePassword As Object = Nothing, Optional ByRef ReadOnlyRecommended As Object = Nothing, Optional ByRef EmbedTrueTypeFonts As Object = Nothing, Optional ByRef SaveNativePictureFormat As Object = Nothing, Optional ByRef SaveFormsData As Object = Nothing, Optional ByRef SaveAsAOCELetter As Object = Nothing, Optional ByRef Encoding As Object = Nothing, Optional ByRef InsertLineBreaks As Object = Nothing, Optional ByRef AllowSubstitutions As Object = Nothing, Optional ByRef LineEnding As Object = Nothing, Optional ByRef AddBiDiMarks As Object = Nothing)
            If Not OfficeArguments.IsGiven(FileName) Then
                Save()
            Else
                SaveFileAs(FileName)
            End If
        End Sub

        Public Sub Close(Optional ByRef SaveChanges As Object = Nothing, Optional ByRef OriginalFormat As Object = Nothing, Optional ByRef RouteDocument As Object = Nothing)
            If App.RaiseDocumentBeforeClose(CType(Me, Document)) Then Return
            If OfficeArguments.IsGiven(SaveChanges) AndAlso CInt(SaveChanges) <> 0 AndAlso Not Me.Saved AndAlso Not String.IsNullOrEmpty(MyBase.Path) Then Save()
            App.Documents.Remove(CType(Me, Document))
        End Sub

    End Class

    Public Class Document
        Inherits _Document

        Friend Sub New(ByVal app As _Application, ByVal untitledName As String)
            MyBase.New(app, untitledName)
        End Sub
    End Class

    ''' <summary>
    ''' A stretch of a document's text from Start to End. A range made with -1/-1 is the whole
    ''' content and follows the text as it grows.
    ''' </summary>
    Public Class Range

        Friend ReadOnly Doc As _Document
        Private ReadOnly _Whole As Boolean
        Private _Start As Integer
        Private _End As Integer

        Friend Sub New(ByVal doc As _Document, ByVal start As Integer, ByVal [end] As Integer)
            Me.Doc = doc
            _Whole = start < 0
            _Start = Math.Max(0, start)
            _End = Math.Max(_Start, [end])
        End Sub

        Public Property Start As Integer
            Get
                Return If(_Whole, 0, Math.Min(_Start, Doc.TextValue.Length))
            End Get
            Set(value As Integer)
                _Start = value
            End Set
        End Property

        Public Property [End] As Integer
            Get
                Return If(_Whole, Doc.TextValue.Length, Math.Min(_End, Doc.TextValue.Length))
            End Get
            Set(value As Integer)
                _End = value
            End Set
        End Property

        Public Property Text As String
            Get
                Return Doc.TextValue.Substring(Start, [End] - Start)
            End Get
            Set(value As String)
                Dim s = Start, e = [End]
                If value Is Nothing Then value = String.Empty
                Doc.TextValue = Doc.TextValue.Substring(0, s) & value & Doc.TextValue.Substring(e)
                If Not _Whole Then
                    _Start = s
                    _End = s + value.Length
                End If
                Doc.Changed()
            End Set
        End Property

        Public Sub InsertAfter(ByVal Text As String)
            Dim e = [End]
            Doc.TextValue = Doc.TextValue.Insert(e, Text)
            If Not _Whole Then _End = e + Text.Length
            Doc.Changed()
        End Sub

        ''' <summary>Puts the text of the range on the application's clipboard.</summary>
        Public Sub Copy()
            _Application.Clipboard = Me.Text
        End Sub

        ''' <summary>Replaces the range by the application's clipboard.</summary>
        Public Sub Paste()
            Me.Text = _Application.Clipboard
        End Sub

        ''' <summary>Inserts the text of a file at the range.</summary>
        Public Sub InsertFile(ByVal FileName As String, Optional ByRef Range As Object = Nothing, Optional ByRef ConfirmConversions As Object = Nothing, Optional ByRef Link As Object = Nothing, Optional ByRef Attachment As Object = Nothing)
            Me.Text = _Document.ReadText(FileName)
        End Sub

    End Class

    ''' <summary>
    ''' The insertion point of the active document's window (a range that the edits move).
    ''' </summary>
    Public Class Selection

        Private ReadOnly _App As _Application
        Private _Window As Window

        Friend Sub New(ByVal app As _Application)
            _App = app
        End Sub

        Friend Sub New(ByVal window As Window)
            _Window = window
        End Sub

        Public ReadOnly Property Range As Range
            Get
                Dim w = If(_Window, _App.ActiveWindow)
                Return w.SelectionRange
            End Get
        End Property

        Public Property Text As String
            Get
                Return Range.Text
            End Get
            Set(value As String)
                Range.Text = value
            End Set
        End Property

        Public ReadOnly Property Start As Integer
            Get
                Return Range.Start
            End Get
        End Property

        Public ReadOnly Property [End] As Integer
            Get
                Return Range.End
            End Get
        End Property

        Public Sub Copy()
            Range.Copy()
        End Sub

        Public Sub Paste()
            Range.Paste()
            CollapseToEnd()
        End Sub

        Public Sub InsertAfter(ByVal Text As String)
            Range.InsertAfter(Text)
        End Sub

        Public Sub InsertFile(ByVal FileName As String, Optional ByRef Range As Object = Nothing, Optional ByRef ConfirmConversions As Object = Nothing, Optional ByRef Link As Object = Nothing, Optional ByRef Attachment As Object = Nothing)
            Me.Range.InsertFile(FileName)
            CollapseToEnd()
        End Sub

        Private Sub CollapseToEnd()
            Dim r = Me.Range
            r.Start = r.End
        End Sub

    End Class

    Public Class Window

        Private ReadOnly _Doc As _Document
        Friend ReadOnly SelectionRange As Range
        Private ReadOnly _Selection As Selection

        Friend Sub New(ByVal doc As _Document)
            _Doc = doc
            SelectionRange = New Range(doc, 0, 0)
            _Selection = New Selection(Me)
        End Sub

        Public ReadOnly Property Selection As Selection
            Get
                Return _Selection
            End Get
        End Property

        Public Property WindowState As WdWindowState

        Public Sub Activate()
            _Doc.Activate()
        End Sub

        Public Sub Close(Optional ByRef SaveChanges As Object = Nothing, Optional ByRef RouteDocument As Object = Nothing)
            _Doc.Close(SaveChanges)
        End Sub

    End Class

    Public Class Field
        Public Property Code As Range
        Public Property Type As WdFieldType
    End Class

    ''' <summary>The fields of a document; a merge field shows as «name» in the text.</summary>
    Public Class Fields
        Implements IEnumerable

        Private ReadOnly _Doc As _Document
        Private ReadOnly _Items As New List(Of Field)

        Friend Sub New(ByVal doc As _Document)
            _Doc = doc
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return _Items.Count
            End Get
        End Property

        Public Function Add(ByVal Range As Range, Optional ByRef Type As Object = Nothing, Optional ByRef Text As Object = Nothing, Optional ByRef PreserveFormatting As Object = Nothing) As Field
            Dim fieldType = If(OfficeArguments.IsGiven(Type), CType(CInt(Type), WdFieldType), WdFieldType.wdFieldMergeField)
            Dim code As String = If(OfficeArguments.IsGiven(Text), CStr(Text), String.Empty)
            Range.Text = If(fieldType = WdFieldType.wdFieldMergeField, ChrW(171) & code & ChrW(187), code)
            Dim f As New Field With {.Code = Range, .Type = fieldType}
            _Items.Add(f)
            Return f
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _Items.GetEnumerator()
        End Function
    End Class

    Public Class Variable
        Public Property Name As String
        Public Property Value As String
    End Class

    ''' <summary>The document variables: Item throws for an unknown name, as callers expect.</summary>
    Public Class Variables
        Implements IEnumerable

        Private ReadOnly _Items As New List(Of Variable)

        Public ReadOnly Property Count As Integer
            Get
                Return _Items.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Index As Object) As Variable
            Get
                If TypeOf Index Is String Then
                    Dim key = CStr(Index)
                    Dim v = _Items.FirstOrDefault(Function(x) String.Equals(x.Name, key, StringComparison.OrdinalIgnoreCase))
                    If v Is Nothing Then Throw New COMException("The requested member of the collection does not exist.")
                    Return v
                End If
                Return _Items(CInt(Index) - 1)
            End Get
        End Property

        Public Function Add(ByVal Name As String, Optional ByRef Value As Object = Nothing) As Variable
            Dim v As New Variable With {.Name = Name, .Value = If(OfficeArguments.IsGiven(Value), CStr(Value), String.Empty)}
            _Items.Add(v)
            Return v
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _Items.GetEnumerator()
        End Function
    End Class

    Public Class InlineShapes
        Implements IEnumerable

        Private ReadOnly _Doc As _Document
        Private ReadOnly _Items As New List(Of InlineShape)

        Friend Sub New(ByVal doc As _Document)
            _Doc = doc
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return _Items.Count
            End Get
        End Property

        Public Function AddPicture(ByVal FileName As String, Optional ByRef LinkToFile As Object = Nothing, Optional ByRef SaveWithDocument As Object = Nothing, Optional ByRef Range As Object = Nothing) As InlineShape
            If Not File.Exists(FileName) Then Throw New FileNotFoundException("The picture could not be found.", FileName)
            Dim s As New InlineShape(Me, FileName)
            _Items.Add(s)
            _Doc.Changed()
            Return s
        End Function

        Friend Sub Remove(ByVal s As InlineShape)
            _Items.Remove(s)
            _Doc.Changed()
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _Items.GetEnumerator()
        End Function
    End Class

    Public Class InlineShape

        Private ReadOnly _Owner As InlineShapes
        Public ReadOnly Property FileName As String

        Friend Sub New(ByVal owner As InlineShapes, ByVal fileName As String)
            _Owner = owner
            Me.FileName = fileName
        End Sub

        ''' <summary>Makes a floating shape of the picture; the inline picture goes away.</summary>
        Public Function ConvertToShape() As Shape
            _Owner.Remove(Me)
            Return New Shape With {.FileName = FileName}
        End Function

        Public Sub Delete()
            _Owner.Remove(Me)
        End Sub
    End Class

    Public Class WrapFormat
        Public Property Type As WdWrapType
    End Class

    Public Class Shape
        Public Property FileName As String
        Public ReadOnly Property WrapFormat As New WrapFormat
        Public Property RelativeVerticalPosition As WdRelativeVerticalPosition
        Public Property ZOrderPosition As MsoZOrderCmd

        Public Sub ZOrder(ByVal ZOrderCmd As MsoZOrderCmd)
            ZOrderPosition = ZOrderCmd
        End Sub

        ''' <summary>The document here keeps no floating pictures (ConvertToShape), so none is left to remove.</summary>
        Public Sub Delete()
        End Sub
    End Class

End Namespace
