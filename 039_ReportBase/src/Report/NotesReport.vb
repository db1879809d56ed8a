' Turns a list of notes into a PDF report table with one row per note, and supplies the report's
' header text, metadata strings and column layout to the inherited report code. Derived classes
' provide the license and each note's icon image. The column headers, the column widths and the
' cells that FillPDFTable writes all depend on the same MyGartaNiaFeatures license check. They
' must stay aligned by position, so a column added in one place has to be added in all three.
Imports ReportBase.ReportHelper
Imports ReportBase.Utf32PdfTextStamp
Imports System.Drawing
Imports GartaNia.Fundamentals
Imports GartaNia.Fundamentals.Classes
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Functions
Imports GartaNia.Fundamentals.Logging
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.License
Imports ReportBase.ImageExtension

Namespace Report
    ''' <summary>
    ''' Abstract notes report; a subclass must supply License and GetNoteImage before any table can
    ''' be built.
    ''' </summary>
    Public MustInherit Class NotesReport
        Inherits ReportBase

        'private properties 
        Private _TableColumns As List(Of String)
        Private _TableColumnWidths As List(Of Integer)

#Region "Abstract properties"
        Protected MustOverride ReadOnly Property License As GartaNia.Fundamentals.Model.License.License
        Protected MustOverride Function GetNoteImage(note As Note, imageResolution As ImageResolution) As Image

#End Region

#Region "Overriden properties"

        ''' <summary>
        ''' Builds up to three lines: the formatted title, then the parent name and the object
        ''' number, each on its own line and left out when empty.
        ''' </summary>
        Protected Overrides ReadOnly Property Header As String
            Get

                Dim _Header As String = String.Format(Label.GetLabel("@Notes_NotesFor"), ParentObjectTypeName)
                Dim _ParentObjectName As String = ParentObjectName
                If Not String.IsNullOrEmpty(_ParentObjectName) Then
                    _Header += vbNewLine & _ParentObjectName
                End If

                Dim _ObjectNumber As String = GetObjectNumber(ParentObject, ParentParentFile)
                If Not String.IsNullOrEmpty(_ObjectNumber) Then
                    _Header += vbNewLine & _ObjectNumber
                End If

                Return _Header
            End Get
        End Property

        Protected Overrides ReadOnly Property Subject As String
            Get
                Return "DocumentNotesReport"
            End Get
        End Property

        Protected Overrides ReadOnly Property Keywords As String
            Get
                Return "DocumentNotes, Report, PDF"
            End Get
        End Property

        Protected Overrides ReadOnly Property ReportName As String
            Get
                Return "DocumentNotesReport"
            End Get
        End Property

        Protected Overrides ReadOnly Property TableColumns As List(Of String)
            Get
                ' The list is built only once, so the license is consulted on the first read only
                ' and later license changes do not alter the headers.
                If _TableColumns Is Nothing Then
                    _TableColumns = New List(Of String)
                    ' The icon column has an empty header.
                    _TableColumns.Add(String.Empty)
                    _TableColumns.Add(Label.GetLabel("@Note_Occurance"))
                    _TableColumns.Add(Label.GetLabel("@general_subject"))
                    _TableColumns.Add(Label.GetLabel("@general_lastedited"))
                    _TableColumns.Add(Label.GetLabel("@general_lasteditedby"))


                    If License.HasModule(LicenseType.MyGartaNiaFeatures) Then
                        _TableColumns.Add(Label.GetLabel("@general_publicaccess"))
                    End If

                    _TableColumns.Add(Label.GetLabel("@general_permissionprofile"))
                End If
                Return _TableColumns
            End Get
        End Property


        Protected Overrides ReadOnly Property TableColumnWidths As List(Of Integer)
            Get
                If _TableColumnWidths Is Nothing Then
                    _TableColumnWidths = New List(Of Integer)

                    ' Widths pair with TableColumns by index and total 670 either way: without the
                    ' module 20+70+310+80+100+90, with it 20+70+210+80+100+100+90, because the
                    ' subject column gives 100 to the public access column.
                    _TableColumnWidths.Add(20)
                    _TableColumnWidths.Add(70)
                    If License.HasModule(LicenseType.MyGartaNiaFeatures) Then
                        _TableColumnWidths.Add(210)
                    Else
                        _TableColumnWidths.Add(310)
                    End If


                    _TableColumnWidths.Add(80)
                    _TableColumnWidths.Add(100)
                    If License.HasModule(LicenseType.MyGartaNiaFeatures) Then
                        _TableColumnWidths.Add(100)
                    End If

                    _TableColumnWidths.Add(90)
                End If
                Return _TableColumnWidths
            End Get
        End Property

        Protected Overrides ReadOnly Property ReportType As TypeOfPDFReport
            Get
                Return TypeOfPDFReport.Notes
            End Get
        End Property

#End Region


        Private Property NotesItems As GartaNiaObjectList(Of Note)

        ''' <summary>
        ''' The list is stored as given, and a null or empty list is accepted here; CheckItems
        ''' reports it later.
        ''' </summary>
        Public Sub New(notesItems As GartaNiaObjectList(Of Note))


            Me.NotesItems = notesItems


        End Sub
        Protected Overrides Function CheckItems() As Boolean
            ' False for a null or empty list, so an empty report can be detected before any table
            ' is filled.
            Return Not NotesItems Is Nothing AndAlso NotesItems.Count > 0
        End Function

        Protected Overrides Sub FillPDFTable(table As Aspose.Pdf.Table)
            ' Cells are added in TableColumns order, one per column, so every row lines up with
            ' the headers and widths.
            For Each noteItem As Note In NotesItems

                Dim row As Aspose.Pdf.Row = CreateRow(table)

                Dim iconHiRes As Bitmap = GetNoteImage(noteItem, ImageResolution.high)

                ' icon
                CreateImageCell(row, iconHiRes, False, ImageResolution.high, "")

                '   2  occurence

                Dim _Occurence As String = String.Empty
                ' An occurrence at or below either the .NET or the SQL Server minimum date counts
                ' as unset and leaves the cell empty; otherwise the local time is printed as
                ' day-month-year.
                If noteItem.Occurrence > Date.MinValue Then
                    If noteItem.Occurrence > SqlTypes.SqlDateTime.MinValue.Value Then
                        _Occurence = noteItem.Occurrence_Local.ToString("dd-MM-yyyy")
                    End If
                End If
                CreateTextCell(row, _Occurence, Nothing, 10.0F, False, False, Aspose.Pdf.HorizontalAlignment.Left, Nothing)

                ' The subject and the optional body share one cell, with the body added below the
                ' subject after a line break.
                Dim celltext As Aspose.Pdf.Cell = CreateTextCell(row, noteItem.Subject, Nothing, 10.0F, True, False, Aspose.Pdf.HorizontalAlignment.Left, Nothing)

                If Not String.IsNullOrEmpty(noteItem.Body) Then
                    AddTextToCell(celltext, vbNewLine & noteItem.Body, Nothing, 10.0F, False, Aspose.Pdf.HorizontalAlignment.Left, Nothing)
                End If

                'lastediteddate
                Dim usePrepositionWithDate As Boolean
                ' The edit time is formatted for the current user's language.
                Dim editedDate As String = DateTime.FormatForStartPage(noteItem.Edited_LocalTime, CType(Provider.CurrentUser.Language, Languages), False, True, False, usePrepositionWithDate, True)
                CreateTextCell(row, editedDate, Nothing, 10.0F, False, False, Aspose.Pdf.HorizontalAlignment.Left, Nothing)

                'lasteditedby
                CreateTextCell(row, noteItem.EditedByLoginName, Nothing, 10.0F, False, False, Aspose.Pdf.HorizontalAlignment.Left, Nothing)

                ' Must use the same license test as TableColumns and TableColumnWidths, or the row
                ' would have one cell too many or too few.
                If License.HasModule(LicenseType.MyGartaNiaFeatures) Then
                    'publicaccess
                    Dim _PublicAccessEnumeration As String = EnumValueToLabel.EnumValueToString(noteItem.PublicAccess)
                    CreateTextCell(row, _PublicAccessEnumeration, Nothing, 10.0F, False, False, Aspose.Pdf.HorizontalAlignment.Left, Nothing)
                End If

                'permissionprofile
                CreateTextCell(row, noteItem.NoteProfileName, Nothing, 10.0F, False, False, Aspose.Pdf.HorizontalAlignment.Left, Nothing)
            Next

        End Sub

        Protected Overrides Sub SetCommonInfoFromParentObject()
            ' Without a parent object no owner information is requested and the owner fields are
            ' left as they are.
            If Not ParentObject Is Nothing Then
                GartaNiaObjectHelper.ObjectDataGetCommonInfo(Provider, ParentObject, OwnerName, OwnerTableId, OwnerRecordId, OwnerTypeName)
            End If
        End Sub

    End Class
End Namespace
