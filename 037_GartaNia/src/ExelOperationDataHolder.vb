' Collects the wrapped parts of an opened spreadsheet package by content type and writes their
' edited XML back. Initialize must run first. It walks the package's parts and wraps each accepted
' part in a PartReperesentation: every worksheet within the size limit, plus the workbook,
' shared-strings and styles parts. Callers then edit those wrappers' XML. Close saves every
' wrapper that is marked modified, while the single-part Close methods save and release one part
' early. Dispose only drops the references and does not save.
Imports System.Xml
Imports System.IO
Imports System.IO.Packaging

Public Class ExelOperationDataHolder
    Implements System.IDisposable

    ''' <summary>
    ''' Holds the worksheet wrappers in the order the package enumerates them. Oversized worksheets
    ''' are left out, so an index here need not match the sheet's position in the workbook.
    ''' </summary>
    Public SheetParts As New List(Of PartReperesentation)
    Public WorkbookPart As PartReperesentation = Nothing
    Private _sharedStringsPart As PartReperesentation = Nothing
    Public StyleStringsPart As PartReperesentation = Nothing

    ''' <summary>
    ''' Initialize compares content types with exact string equality, so a part whose type differs
    ''' in casing or carries parameters is not picked up.
    ''' </summary>
    Private Const SheetPartContentType As String = "application/vnd.openxmlformats-officedocument.spreadsheetml.worksheet+xml"
    Private Const WorkBookPartContentType As String = "application/vnd.openxmlformats-officedocument.spreadsheetml.sheet.main+xml"
    Private Const WorkBookPartMacroEnabledContentType As String = "application/vnd.ms-excel.sheet.macroEnabled.main+xml"
    Private Const SharedStringsPartContentType As String = "application/vnd.openxmlformats-officedocument.spreadsheetml.sharedStrings+xml"
    Private Const StylePartContentType As String = "application/vnd.openxmlformats-officedocument.spreadsheetml.styles+xml"

    Public Sub New()
        Start()
    End Sub

    Public Property SharedStringsPart() As PartReperesentation
        Get
            Return _sharedStringsPart
        End Get
        Set(ByVal value As PartReperesentation)
            _sharedStringsPart = value
        End Set
    End Property

    Private Sub Start()

    End Sub

    ''' <summary>
    ''' Saves the workbook, then the worksheets, then shared strings, then styles. Each wrapper
    ''' writes only if its XML was loaded and flagged modified, and it clears its in-memory document
    ''' after writing.
    ''' </summary>
    Public Sub Close()
        If Not Me.WorkbookPart Is Nothing Then
            Me.WorkbookPart.SaveXmlDocumentToPackagePart()

        End If
        For Each part As PartReperesentation In SheetParts
            If Not part Is Nothing Then
                part.SaveXmlDocumentToPackagePart()
            End If
        Next
        If Not Me.SharedStringsPart Is Nothing Then
            Me.SharedStringsPart.SaveXmlDocumentToPackagePart()
        End If
        If Not Me.StyleStringsPart Is Nothing Then
            Me.StyleStringsPart.SaveXmlDocumentToPackagePart()
        End If
    End Sub

    ''' <summary>
    ''' Both the standard and the macro-enabled workbook types fill WorkbookPart. If a package has
    ''' several parts of the same single-part type, the last one enumerated is kept, because each
    ''' match overwrites the field. Parts of any other content type are ignored.
    ''' </summary>
    Public Sub Initialize(ByVal packagePartCollection As PackagePartCollection, ByVal max_Worksheet_Length As Long)

        Dim part As PackagePart
        For Each part In packagePartCollection
            If part.ContentType = SheetPartContentType Then
                If CheckWorksheetPartSize(part, max_Worksheet_Length) Then
                    part.GetRelationships()
                    SheetParts.Add(New PartReperesentation(part))
                End If
            ElseIf part.ContentType = WorkBookPartContentType Or part.ContentType = WorkBookPartMacroEnabledContentType Then
                Me.WorkbookPart = New PartReperesentation(part)
            ElseIf part.ContentType = SharedStringsPartContentType Then
                Me.SharedStringsPart = New PartReperesentation(part)
            ElseIf part.ContentType = StylePartContentType Then
                StyleStringsPart = New PartReperesentation(part)
            End If
        Next part
    End Sub
    ''' <summary>
    ''' The limit is in megabytes. With max_Worksheet_Length = 5, a part over 5 * 1024 * 1024 =
    ''' 5,242,880 bytes is rejected. A limit of zero or below accepts any size, and so does a
    ''' missing stream.
    ''' </summary>
    Private Function CheckWorksheetPartSize(ByVal worksheetPart As PackagePart, ByVal max_Worksheet_Length As Long) As Boolean
        Using s As Stream = worksheetPart.GetStream(FileMode.Open, FileAccess.Read)
            If Not s Is Nothing Then
                If max_Worksheet_Length > 0 AndAlso s.Length > (max_Worksheet_Length * 1024 * 1024) Then
                    Return False
                End If
            End If
        End Using
        Return True
    End Function
    ''' <summary>
    ''' Close writes the style XML if it was modified, and Dispose drops the wrapper's references.
    ''' The field itself stays set, so a later Close or Dispose of the holder still reaches this
    ''' wrapper, where the wrapper's own state turns those calls into no-ops.
    ''' </summary>
    Public Sub CloseStyleStringsPart()
        If Not StyleStringsPart Is Nothing Then
            StyleStringsPart.Close()
            StyleStringsPart.Dispose()
            System.GC.Collect()
        End If
    End Sub
    Public Sub CloseWorkbookPart()
        If Not Me.WorkbookPart Is Nothing Then
            Me.WorkbookPart.Close()
            Me.WorkbookPart.Dispose()
            System.GC.Collect()
        End If
    End Sub
    Public Sub CloseSharedStringsPart()
        If Not Me.SharedStringsPart Is Nothing Then
            Me.SharedStringsPart.Close()
            Me.SharedStringsPart.Dispose()
            System.GC.Collect()
        End If
    End Sub
    ''' <summary>
    ''' Set after the first Dispose call, so repeated calls do nothing.
    ''' </summary>
    Private disposedValue As Boolean = False

    ''' <summary>
    ''' Any exception during cleanup is swallowed, and disposedValue is set either way, so cleanup
    ''' never runs twice. When no exception occurs, SheetParts and all the part fields end up as
    ''' Nothing.
    ''' </summary>
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        If Not disposedValue Then
            If disposing Then
                Try

                    If Not Me.WorkbookPart Is Nothing Then
                        Me.WorkbookPart.Dispose()
                        Me.WorkbookPart = Nothing
                    End If
                    For Each part As PartReperesentation In SheetParts
                        If Not part Is Nothing Then
                            part.Dispose()
                            ' Assigning Nothing to the loop variable clears only the local copy,
                            ' not the list entry. The whole list is released just below.
                            part = Nothing
                        End If
                    Next

                    Me.SheetParts = Nothing

                    If Not Me.SharedStringsPart Is Nothing Then
                        Me.SharedStringsPart.Dispose()
                        Me.SharedStringsPart = Nothing
                    End If
                    If Not Me.StyleStringsPart Is Nothing Then
                        Me.StyleStringsPart.Dispose()
                        Me.StyleStringsPart = Nothing
                    End If

                Catch
                End Try

            End If
        End If
        Me.disposedValue = True
    End Sub


#Region " IDisposable Support "
    ' Do not change or add Overridable to these methods.
    ' Put cleanup code in Dispose(ByVal disposing As Boolean).
    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)

        GC.SuppressFinalize(Me)
    End Sub
#End Region


End Class
