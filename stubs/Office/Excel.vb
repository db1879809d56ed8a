' Stand-in for Microsoft.Office.Interop.Excel: the application, its workbooks, the active cell and
' worksheet pictures as the project's parts call them. No Excel here: a workbook is its file, which
' Save As writes to the new place.
Imports System.IO
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Core

Namespace Microsoft.Office.Interop.Excel

    Public Enum XlSaveAsAccessMode
        xlNoChange = 1
    End Enum

    Public Enum XlWindowState
        xlMaximized = -4137
    End Enum

    Public Class _Application

        Private ReadOnly _Workbooks As Workbooks

        Public Sub New()
            _Workbooks = New Workbooks(Me)
        End Sub

        Friend ActiveWorkbookField As Workbook

        Public ReadOnly Property Workbooks As Workbooks
            Get
                Return _Workbooks
            End Get
        End Property

        ''' <summary>The workbook in front, or Nothing when none is open (as Excel gives it).</summary>
        Public ReadOnly Property ActiveWorkbook As Workbook
            Get
                Return ActiveWorkbookField
            End Get
        End Property

        Public ReadOnly Property ActiveCell As Range
            Get
                If ActiveWorkbookField Is Nothing Then Return Nothing
                Return ActiveWorkbookField.ActiveSheet.ActiveCellField
            End Get
        End Property

        Public ReadOnly Property ActiveWindow As Window
            Get
                If ActiveWorkbookField Is Nothing Then Return Nothing
                Return ActiveWorkbookField.WindowField
            End Get
        End Property

        Public Property DisplayAlerts As Boolean = True
        Public Property Interactive As Boolean = True
        Public Property Visible As Boolean = True
        Public Property Caption As String = "Excel"
        Public Property WindowState As XlWindowState

        Public ReadOnly Property Version As String
            Get
                Return "16.0"
            End Get
        End Property

        Public ReadOnly Property LanguageSettings As LanguageSettings = New LanguageSettings

        Public Sub Quit()
            For Each wb In _Workbooks.ToList()
                wb.Close(False)
            Next
        End Sub

    End Class

    Public Class Application
        Inherits _Application
    End Class

    <ProgId("Excel.Application")>
    Public Class ApplicationClass
        Inherits Application
    End Class

    Public Class Workbooks
        Implements IEnumerable

        Private ReadOnly _App As _Application
        Private ReadOnly _Items As New List(Of Workbook)
        Private _Counter As Integer

        Friend Sub New(ByVal app As _Application)
            _App = app
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return _Items.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Index As Object) As Workbook
            Get
                If TypeOf Index Is String Then
                    Dim key = CStr(Index)
                    Return _Items.First(Function(w) String.Equals(w.Name, key, StringComparison.OrdinalIgnoreCase))
                End If
                Return _Items(CInt(Index) - 1)
            End Get
        End Property

        Public Function Add(Optional ByVal Template As Object = Nothing) As Workbook
            _Counter += 1
            Dim wb As New Workbook(_App, "Book" & _Counter)
            Register(wb)
            Return wb
        End Function

        Public Function Open(ByVal Filename As String, Optional ByVal UpdateLinks As Object = Nothing, Optional ByVal [ReadOnly] As Object = Nothing, Optional ByVal Format As Object = Nothing, Optional ByVal Password As Object = Nothing, Optional ByVal WriteResPassword As Object = Nothing, Optional ByVal IgnoreReadOnlyRecommended As Object = Nothing, Optional ByVal Origin As Object = Nothing, Optional ByVal Delimiter As Object = Nothing, Optional ByVal Editable As Object = Nothing, Optional ByVal Notify As Object = Nothing, Optional ByVal Converter As Object = Nothing, Optional ByVal AddToMru As Object = Nothing, Optional ByVal Local As Object = Nothing, Optional ByVal CorruptLoad As Object = Nothing) As Workbook
            Dim wb As New Workbook(_App, Nothing)
            wb.OpenFile(Filename, OfficeArguments.AsBoolean([ReadOnly], False))
            Register(wb)
            Return wb
        End Function

        Private Sub Register(ByVal wb As Workbook)
            _Items.Add(wb)
            _App.ActiveWorkbookField = wb
        End Sub

        Friend Sub Remove(ByVal wb As _Workbook)
            _Items.Remove(CType(wb, Workbook))
            If _App.ActiveWorkbookField Is wb Then _App.ActiveWorkbookField = _Items.LastOrDefault()
        End Sub

        Friend Function ToList() As List(Of Workbook)
            Return New List(Of Workbook)(_Items)
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _Items.GetEnumerator()
        End Function
    End Class

    Public Class _Workbook
        Inherits OfficeFileDocument

        Friend ReadOnly App As _Application
        Friend ReadOnly WindowField As Window
        Private ReadOnly _Sheet As Worksheet

        Friend Sub New(ByVal app As _Application, ByVal untitledName As String)
            Me.App = app
            If untitledName IsNot Nothing Then SetUntitled(untitledName)
            WindowField = New Window(Me)
            _Sheet = New Worksheet(Me)
        End Sub

        Public ReadOnly Property ActiveSheet As Worksheet
            Get
                Return _Sheet
            End Get
        End Property

        ''' <summary>The file format number Excel gives for the file's extension.</summary>
        Public ReadOnly Property FileFormat As Integer
            Get
                Select Case System.IO.Path.GetExtension(If(MyBase.FullName, "")).ToLowerInvariant()
                    Case ".xls" : Return -4143
                    Case ".xlsm" : Return 52
                    Case ".xltx" : Return 54
                    Case ".xltm" : Return 53
                    Case ".xlsb" : Return 50
                    Case Else : Return 51
                End Select
            End Get
        End Property

        Public Property DoNotPromptForConvert As Boolean

        Public Sub SaveAs(Optional ByVal Filename As Object = Nothing, Optional ByVal FileFormat As Object = Nothing, Optional ByVal Password As Object = Nothing, Optional ByVal WriteResPassword As Object = Nothing, Optional ByVal ReadOnlyRecommended As Object = Nothing, Optional ByVal CreateBackup As Object = Nothing, Optional ByVal AccessMode As XlSaveAsAccessMode = XlSaveAsAccessMode.xlNoChange, Optional ByVal ConflictResolution As Object = Nothing, Optional ByVal AddToMru As Object = Nothing, Optional ByVal TextCodepage As Object = Nothing, Optional ByVal TextVisualLayout As Object = Nothing, Optional ByVal Local As Object = Nothing)
            If Not OfficeArguments.IsGiven(Filename) Then
                Save()
            Else
                SaveFileAs(Filename)
            End If
        End Sub

        Public Sub SaveCopyAs(Optional ByVal Filename As Object = Nothing)
            SaveFileCopyAs(Filename)
        End Sub

        Public Sub Close(Optional ByVal SaveChanges As Object = Nothing, Optional ByVal Filename As Object = Nothing, Optional ByVal RouteWorkbook As Object = Nothing)
            If OfficeArguments.AsBoolean(SaveChanges, False) AndAlso Not Me.Saved Then
                If OfficeArguments.IsGiven(Filename) Then SaveFileAs(Filename) Else Save()
            End If
            App.Workbooks.Remove(Me)
        End Sub

        Public Sub Activate()
            App.ActiveWorkbookField = CType(Me, Workbook)
        End Sub

    End Class

    Public Class Workbook
        Inherits _Workbook

        Friend Sub New(ByVal app As _Application, ByVal untitledName As String)
            MyBase.New(app, untitledName)
        End Sub
    End Class

    Public Class Window

        Private ReadOnly _Book As _Workbook

        Friend Sub New(ByVal book As _Workbook)
            _Book = book
        End Sub

        Public Sub Activate()
            _Book.Activate()
        End Sub

        Public Sub Close(Optional ByVal SaveChanges As Object = Nothing)
            _Book.Close(SaveChanges)
        End Sub

    End Class

    Public Class Worksheet

        Friend ReadOnly Book As _Workbook
        Friend ReadOnly ActiveCellField As Range
        Private ReadOnly _Shapes As New Shapes

        Friend Sub New(ByVal book As _Workbook)
            Me.Book = book
            ActiveCellField = New Range(Me)
        End Sub

        Public ReadOnly Property Shapes As Shapes
            Get
                Return _Shapes
            End Get
        End Property

    End Class

    ''' <summary>A cell: its place on the sheet in points (cells of 48 x 15 points).</summary>
    Public Class Range

        Private ReadOnly _Sheet As Worksheet
        Friend Row As Integer = 1
        Friend Column As Integer = 1

        Friend Sub New(ByVal sheet As Worksheet)
            _Sheet = sheet
        End Sub

        Public ReadOnly Property Worksheet As Worksheet
            Get
                Return _Sheet
            End Get
        End Property

        Public ReadOnly Property Left As Double
            Get
                Return (Column - 1) * 48.0
            End Get
        End Property

        Public ReadOnly Property Top As Double
            Get
                Return (Row - 1) * 15.0
            End Get
        End Property

        Public Function [Select]() As Object
            _Sheet.ActiveCellField.Row = Row
            _Sheet.ActiveCellField.Column = Column
            Return True
        End Function

    End Class

    Public Class Shape
        Public Property Name As String
        Public Property FileName As String
        Public Property Left As Single
        Public Property Top As Single
        Public Property Width As Single
        Public Property Height As Single
    End Class

    Public Class Shapes
        Implements IEnumerable

        Private ReadOnly _Items As New List(Of Shape)

        Public ReadOnly Property Count As Integer
            Get
                Return _Items.Count
            End Get
        End Property

        Public Function AddPicture(ByVal Filename As String, ByVal LinkToFile As MsoTriState, ByVal SaveWithDocument As MsoTriState, ByVal Left As Single, ByVal Top As Single, ByVal Width As Single, ByVal Height As Single) As Shape
            If Not File.Exists(Filename) Then Throw New FileNotFoundException("The picture could not be found.", Filename)
            Dim s As New Shape With {.Name = "Picture " & (_Items.Count + 1), .FileName = Filename, .Left = Left, .Top = Top, .Width = Width, .Height = Height}
            _Items.Add(s)
            Return s
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _Items.GetEnumerator()
        End Function
    End Class

End Namespace
