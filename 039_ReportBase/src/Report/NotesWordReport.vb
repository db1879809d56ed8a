' Builds a landscape Aspose.Words report listing the notes of one parent object and saves it into
' a temporary folder. GenerateReport is the entry point: it skips an empty note list, asks
' GetWordReport for the document, then saves it under a shortened file name. GetWordReport sets
' the page margins, lets SetHeader fill the page header with the logo, the title, a printed-by
' line and the column headings, adds a page-number footer, and then writes one body row per note.
' SetHeader and the row loop both read LicenseHasPublicAccess, so the headings and the rows get
' the same column set and widths. Header text, report name, file name and the license flag are
' each worked out once and kept in private fields, and each failure is logged rather than passed
' to the caller.
Imports System.Drawing
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.License
Imports GartaNia.Fundamentals
Imports GartaNia.Fundamentals.Enums
Imports Gartania.StringHelperFunctions
Imports Gartania.CacheHelperFunctions
Imports Aspose.Words
Imports Aspose.Words.Tables
Imports Aspose.Words.Fonts

Namespace Report
    Public Class NotesWordReport
        Inherits ReportBase
#Region "Constants"
        ''' <summary>
        ''' File extensions that ReportFileName appends, chosen by the SaveFormat value.
        ''' </summary>
        Private Const REPORT_DOCX_EXTENCION As String = ".docx"
        Private Const REPORT_HTML_EXTENCION As String = ".html"
        Private Const REPORT_PDF_EXTENCION As String = ".pdf"

        ''' <summary>
        ''' Column widths in points for the notes table, used both by the heading row in SetHeader
        ''' and by every body row. With the public access column the widths are
        ''' 20+70+250+80+100+100+90 = 710. Without it they are 20+70+350+80+100+90 = 710. The
        ''' subject column takes up the width of the missing column, so the table is 710 points wide
        ''' either way.
        ''' </summary>
        Private Const MAINTABLE_COLUMN_0_ICON_WIDTH As Integer = 20
        Private Const MAINTABLE_COLUMN_1_OCCURRENCEDATE_WIDTH As Integer = 70
        Private Const MAINTABLE_COLUMN_2_SUBJECT_BODY_HASMODULE_WIDTH As Integer = 250
        Private Const MAINTABLE_COLUMN_2_SUBJECT_BODY_NOMODULE_WIDTH As Integer = 350
        Private Const MAINTABLE_COLUMN_3_LAST_EITED_WIDTH As Integer = 80
        Private Const MAINTABLE_COLUMN_4_LAST_EITEDBY_WIDTH As Integer = 100
        Private Const MAINTABLE_COLUMN_5_PUBLICACCESS_WIDTH As Integer = 100
        Private Const MAINTABLE_COLUMN_6_PERMISSIONPROFILE_WIDTH As Integer = 90
        Private Const HEADERTABLE_2ND_COLUMNTEXT_WIDTH As Integer = 702
        Private Const HEADERTABLE_BOTTOMBLUELINE_THICKNESS As Integer = 3

        ''' <summary>
        ''' Border width in points used for the heading table's outer borders and for its top and
        ''' bottom cell borders.
        ''' </summary>
        Private Const TABLE_BORDER_THICKNESS As Double = 0.25

#End Region
#Region "Locals"
        ''' <summary>
        ''' Notes to print, in list order. The list may hold Nothing entries, which the row loop
        ''' skips.
        ''' </summary>
        Private _Entries As GartaNiaObjectList(Of Note)
        Private _SaveFormat As SaveFormat = Nothing
        Private _License As GartaNia.Fundamentals.Model.License.License = Nothing
        ''' <summary>
        ''' Nullable cache for the license check: no value means it has not been computed yet.
        ''' </summary>
        Private _LicenseHasPublicAccess As Boolean?
        Private _ReportFileName As String = String.Empty
        Private _Provider As Provider = Nothing
        Private _Header As String
        Private _ReportName As String = String.Empty
#End Region

        ''' <summary>
        ''' Stores the provider, the license and the notes, then builds the report name last, after
        ''' ParentObject has been assigned.
        ''' </summary>
        Public Sub New(ByVal provider As Provider, ByVal notes As GartaNiaObjectList(Of Note), ByVal parentObject As GartaNiaObject, ByVal license As GartaNia.Fundamentals.Model.License.License)
            Me.ParentObject = parentObject
            _Provider = provider
            _License = license
            _Entries = notes
            Me.ParentObject = parentObject
            SetReportName()
        End Sub


#Region "Properites from base class"


        Private ReadOnly Property Entries As GartaNiaObjectList(Of Note)
            Get
                Return _Entries
            End Get
        End Property

        ''' <summary>
        ''' Lazy getter. Nothing else in this class assigns _SaveFormat, so the first read stores
        ''' Pdf and every later read returns Pdf.
        ''' </summary>
        Private ReadOnly Property SaveFormat As SaveFormat
            Get
                If _SaveFormat = Nothing Then
                    _SaveFormat = SaveFormat.Pdf
                End If
                Return _SaveFormat
            End Get
        End Property

        Private ReadOnly Property TableBorderRegularColor As Color
            Get
                Return Color.Navy
            End Get
        End Property

        Private ReadOnly Property License As GartaNia.Fundamentals.Model.License.License
            Get
                Return _License
            End Get
        End Property

        ''' <summary>
        ''' Computed on first read and cached. It is True only when a license exists and reports the
        ''' PublicAccess module, and a missing license gives False. This one flag decides whether
        ''' the public access column appears and whether the subject column is 250 or 350 points
        ''' wide.
        ''' </summary>
        Private ReadOnly Property LicenseHasPublicAccess As Boolean
            Get
                If Not _LicenseHasPublicAccess.HasValue Then
                    If Not License Is Nothing Then
                        _LicenseHasPublicAccess = License.HasModule(LicenseType.PublicAccess)
                    Else
                        _LicenseHasPublicAccess = False
                    End If
                End If
                Return _LicenseHasPublicAccess
            End Get
        End Property

        ''' <summary>
        ''' Built once from ReportName plus the extension for SaveFormat and then cached. A format
        ''' outside the three cases leaves the extension empty.
        ''' </summary>
        Protected Overrides ReadOnly Property ReportFileName As String
            Get
                If String.IsNullOrEmpty(_ReportFileName) Then
                    Dim reportFileNameExt As String = String.Empty
                    Select Case SaveFormat
                        Case SaveFormat.Pdf


                            reportFileNameExt = REPORT_PDF_EXTENCION
                        Case SaveFormat.Docx


                            reportFileNameExt = REPORT_DOCX_EXTENCION
                        Case SaveFormat.Html


                            reportFileNameExt = REPORT_HTML_EXTENCION
                    End Select
                    ' ReportName has already been passed through FixFileName in SetReportName, and
                    ' it is passed through again here before the extension is added. With the Pdf
                    ' format the result is the fixed name followed by ".pdf".
                    _ReportFileName = Gartania.StringHelperFunctions.String.FixFileName((ReportName), True) & reportFileNameExt
                End If
                Return _ReportFileName
            End Get
        End Property


        Protected Overrides ReadOnly Property LogoImage As Image
            Get
                Return My.Resources.GartaNia_128x128
            End Get
        End Property

        Protected Overrides ReadOnly Property Provider As Provider
            Get
                Return _Provider
            End Get
        End Property

        ''' <summary>
        ''' Cached title for the page header, up to three lines: the formatted "notes for" label
        ''' with the parent type name, then the parent name or NO_NAME, then the object number. The
        ''' second and third lines are appended only when their text is non-empty.
        ''' </summary>
        Protected Overrides ReadOnly Property Header As String
            Get
                If String.IsNullOrEmpty(_Header) Then
                    ' HEADER:   "Notes for" any Object
                    _Header = String.Format(Label.GetLabel("@Notes_NotesFor"), ParentObjectTypeName)
                    Dim name As String
                    If Not String.IsNullOrEmpty(ParentObjectName) Then
                        name = ParentObjectName
                    Else
                        name = NO_NAME
                    End If
                    If Not String.IsNullOrEmpty(name) Then
                        _Header &= vbNewLine & name
                    End If
                    ' The number comes from ParentObject together with ParentParentFile. An empty
                    ' result adds no third line.
                    Dim objectNumberString As String = GetObjectNumber(ParentObject, ParentParentFile)
                    If Not String.IsNullOrEmpty(objectNumberString) Then
                        _Header &= vbNewLine & objectNumberString
                    End If

                End If
                Return _Header
            End Get
        End Property

        ''' <summary>
        ''' Does nothing when there is no parent object. Otherwise it hands the provider, the parent
        ''' and the owner properties to the shared helper.
        ''' </summary>
        Protected Overrides Sub SetCommonInfoFromParentObject()
            If Not Me.ParentObject Is Nothing Then
                Functions.GartaNiaObjectHelper.ObjectDataGetCommonInfo(Me.Provider, Me.ParentObject, Me.OwnerName, Me.OwnerTableId, Me.OwnerRecordId, Me.OwnerTypeName)
            End If
        End Sub

        Protected Overrides ReadOnly Property ReportName As String
            Get
                Return _ReportName
            End Get
        End Property

        Protected Overrides ReadOnly Property Subject As String
            Get
                Throw New NotImplementedException
            End Get
        End Property

        Protected Overrides ReadOnly Property Keywords As String
            Get
                Throw New NotImplementedException
            End Get
        End Property

        Protected Overrides ReadOnly Property TableColumns As System.Collections.Generic.List(Of String)
            Get
                Throw New NotImplementedException
            End Get
        End Property

        Protected Overrides ReadOnly Property TableColumnWidths As System.Collections.Generic.List(Of Integer)
            Get
                Throw New NotImplementedException
            End Get
        End Property

        Protected Overrides ReadOnly Property ReportType As Enums.TypeOfPDFReport
            Get
                Throw New NotImplementedException
            End Get
        End Property

        Protected Overrides Function CheckItems() As Boolean
            Throw New NotImplementedException

        End Function

        Protected Overrides Sub FillPDFTable(ByVal table As Aspose.Pdf.Table)
            Throw New NotImplementedException()
        End Sub

#End Region

        ''' <summary>
        ''' Returns the full path of the saved file, or an empty string when there are no notes or
        ''' when something throws. An exception is logged and not rethrown. saveOutputParameters is
        ''' set only when Save runs.
        ''' </summary>
        Public Function GenerateReport(ByVal temporaryFolder As String, ByRef saveOutputParameters As Saving.SaveOutputParameters) As String
            Dim result As String = String.Empty
            Try

                ' An empty or missing list produces no file at all, not an empty report.
                If Me.Entries Is Nothing OrElse Me.Entries.Count = 0 Then Return result

                Dim documentReport As Aspose.Words.Document = GetWordReport()
                If Not documentReport Is Nothing Then

                    ' Keeps the file name short enough that folder plus name stays near 160
                    ' characters. For example, a 40-character folder allows 120 characters. A
                    ' 155-character folder gives 5, which is raised to the minimum of 8.
                    Dim maxFileNameLength As Integer = 160 - temporaryFolder.Length
                    If maxFileNameLength < 8 Then maxFileNameLength = 8

                    result = IO.Path.Combine(temporaryFolder, Gartania.StringHelperFunctions.String.CutLongFileName(ReportFileName, maxFileNameLength))

                    ' Saves in the format from SaveFormat, which also chose the extension inside
                    ' ReportFileName, so the extension and the content agree.
                    saveOutputParameters = documentReport.Save(result, Me.SaveFormat)

                End If
            Catch ex As Exception
                ' The message carries the target path, which is still empty if the failure came
                ' before the path was built.
                Dim errorDescription As String = String.Format("Debug exception 119390 - XYZ says:  FileFullPath - {0} in GenerateReport ..\\ReportBase\WordReport.vb", result) + vbCrLf + ex.ToString
                Dim errorNumber As String = "119390_GenerateReport"
                Log.LogException.MultipleLog(Provider, errorNumber, errorDescription, Log.ExceptionType.Exception, True, 1)
            End Try
            Return result
        End Function

        ''' <summary>
        ''' Builds the whole document through one DocumentBuilder: page setup, header, footer, then
        ''' the body table. An exception is logged, and whatever document exists at that point is
        ''' returned. That is Nothing only when the Document constructor itself failed.
        ''' </summary>
        Private Function GetWordReport() As Aspose.Words.Document
            Dim wordDoc As Aspose.Words.Document = Nothing
            Dim wordDocBuilder As DocumentBuilder = Nothing

            Try

                wordDoc = New Aspose.Words.Document()
                wordDocBuilder = New DocumentBuilder(wordDoc)

                With wordDocBuilder

                    ' Specify paper visual aspects.
                    .PageSetup.Orientation = Orientation.Landscape
                    ' Margins are given in inches and converted to points at 72 per inch, so 0.2
                    ' inch is 14.4 points and 0.5 inch is 36 points.
                    .PageSetup.TopMargin = ConvertUtil.InchToPoint(0.2)
                    .PageSetup.BottomMargin = ConvertUtil.InchToPoint(0.2)
                    .PageSetup.LeftMargin = ConvertUtil.InchToPoint(0.5)
                    .PageSetup.RightMargin = ConvertUtil.InchToPoint(0.5)
                    .PageSetup.HeaderDistance = ConvertUtil.InchToPoint(0.2)
                    .PageSetup.FooterDistance = ConvertUtil.InchToPoint(0.2)


                    ' ps is the same page setup as above. The header distance set below, 20
                    ' points, replaces the 14.4 points set a few lines earlier.
                    Dim ps As PageSetup = wordDocBuilder.CurrentSection.PageSetup
                    ' Set this property to false if you want to use the same header for the first page as other pages.
                    ps.DifferentFirstPageHeaderFooter = False

                    ' Set the distance from the top/bottom edge of the page to the relevant header/footer.
                    ps.HeaderDistance = 20

                    ' The builder writes into the primary header, so everything SetHeader writes,
                    ' including the column heading table, repeats at the top of each page.
                    wordDocBuilder.MoveToHeaderFooter(HeaderFooterType.HeaderPrimary)
                    wordDocBuilder.ParagraphFormat.Alignment = ParagraphAlignment.Left

                    SetHeader(wordDocBuilder)

                    ' This 10-point footer distance replaces the 14.4 points set earlier.
                    ps.FooterDistance = 10

                    wordDocBuilder.MoveToHeaderFooter(HeaderFooterType.FooterPrimary)
                    wordDocBuilder.Font.Name = "Segoe UI"
                    wordDocBuilder.Font.Size = 10
                    wordDocBuilder.Font.Color = Color.Navy
                    wordDocBuilder.Font.Bold = False
                    wordDocBuilder.CurrentParagraph.ParagraphFormat.Alignment = ParagraphAlignment.Center
                    ' A PAGE field, so the footer shows each page's own number, centred in navy
                    ' Segoe UI 10.
                    wordDocBuilder.InsertField("PAGE", "")

                    ' Returns the cursor to the body of the first section. Without this the notes
                    ' table would be written inside the footer.
                    wordDocBuilder.MoveToSection(0)


                    ' Top and bottom cell borders set here carry over to every cell the builder
                    ' inserts afterwards. Only the left and right borders are changed per cell.
                    Dim table1 As Table = wordDocBuilder.StartTable()
                    wordDocBuilder.CellFormat.Borders.Top.LineStyle = LineStyle.Single
                    wordDocBuilder.CellFormat.Borders.Top.Color = Me.TableBorderRegularColor
                    wordDocBuilder.CellFormat.Borders.Bottom.LineStyle = LineStyle.Single
                    wordDocBuilder.CellFormat.Borders.Bottom.Color = Me.TableBorderRegularColor
                    wordDocBuilder.Font.Color = Color.Black
                    ' Counts every list position, Nothing entries included, so it can be compared
                    ' with Entries.Count to find the last row.
                    Dim itemIndex As Integer = 0
                    For Each item As Note In Me.Entries
                        ' A Nothing entry adds no row, but the index still advances to keep the
                        ' last-row test aligned.
                        If item Is Nothing Then
                            itemIndex += 1
                            Continue For
                        End If
                        ' With 3 entries, the row at index 2 is the last one. If the last entry is
                        ' Nothing, no written row gets this flag.
                        Dim isLastItem As Boolean = (itemIndex = Me.Entries.Count - 1)
                        wordDocBuilder.InsertCell()

                        ' The icon cell is the leftmost column, so it alone gets the navy left
                        ' border, forming the table's left edge.
                        wordDocBuilder.CellFormat.Borders.Left.LineStyle = LineStyle.Single
                        wordDocBuilder.CellFormat.Borders.Left.Color = Me.TableBorderRegularColor

                        wordDocBuilder.CellFormat.Borders.Right.LineStyle = LineStyle.None

                        ' The 16×16 icon sits in a 20-point column. GetNoteImage falls back to a
                        ' placeholder, so an image is normally present.
                        wordDocBuilder.CellFormat.Width = MAINTABLE_COLUMN_0_ICON_WIDTH
                        Dim noteImage As Bitmap = GetNoteImage(item)
                        If Not noteImage Is Nothing Then
                            wordDocBuilder.InsertImage(noteImage, 16, 16)
                        End If

                        wordDocBuilder.InsertCell()

                        wordDocBuilder.CellFormat.Borders.Left.LineStyle = LineStyle.None
                        wordDocBuilder.CellFormat.Borders.Right.LineStyle = LineStyle.None
                        ' Only the last note's date cell restates the bottom border.
                        If (isLastItem) Then
                            wordDocBuilder.CellFormat.Borders.Bottom.LineStyle = LineStyle.Single
                            wordDocBuilder.CellFormat.Borders.Bottom.Color = Me.TableBorderRegularColor
                        End If
                        wordDocBuilder.CellFormat.Width = MAINTABLE_COLUMN_1_OCCURRENCEDATE_WIDTH
                        Dim noteOccurrence As String = String.Empty
                        ' A date is printed only when it is above both DateTime.MinValue and the
                        ' smallest SQL Server datetime. Unset or database-minimum dates leave the
                        ' cell blank. The local time is shown as day-month-year with dashes.
                        If item.Occurrence > DateTime.MinValue Then
                            If item.Occurrence > SqlTypes.SqlDateTime.MinValue.Value Then
                                noteOccurrence = item.Occurrence_Local.ToString("dd-MM-yyyy")
                            End If
                        End If
                        wordDocBuilder.Write(noteOccurrence)

                        wordDocBuilder.InsertCell()
                        wordDocBuilder.CellFormat.Borders.Left.LineStyle = LineStyle.None
                        wordDocBuilder.CellFormat.Borders.Right.LineStyle = LineStyle.None
                        ' The width must follow the same license test as the heading cell in
                        ' SetHeader, or headings and rows would not line up.
                        If Me.LicenseHasPublicAccess Then
                            wordDocBuilder.CellFormat.Width = MAINTABLE_COLUMN_2_SUBJECT_BODY_HASMODULE_WIDTH
                        Else
                            wordDocBuilder.CellFormat.Width = MAINTABLE_COLUMN_2_SUBJECT_BODY_NOMODULE_WIDTH
                        End If

                        ' Subject is bold. The body follows non-bold and always starts on a new
                        ' line, even when there is no subject.
                        If Not String.IsNullOrEmpty(item.Subject) Then
                            wordDocBuilder.Font.Bold = True
                            wordDocBuilder.Write(item.Subject)
                        End If

                        If Not String.IsNullOrEmpty(item.Body) Then

                            wordDocBuilder.Font.Bold = False
                            wordDocBuilder.Write(vbNewLine & item.Body)
                        End If
                        ' The bold setting persists in the builder, so it is reset before the
                        ' remaining cells of this row and the next rows.
                        wordDocBuilder.Font.Bold = False
                        wordDocBuilder.InsertCell()
                        Dim usePrepositionWithDate As Boolean
                        ' The edit time is formatted in the current user's language. The
                        ' usePrepositionWithDate variable is passed in but not read afterwards
                        ' here.
                        Dim dateTimeEdited As String = Functions.DateTime.FormatForStartPage(item.Edited_LocalTime, Me.Provider.CurrentUser.Language, False, True, False, usePrepositionWithDate, True)
                        wordDocBuilder.CellFormat.Width = MAINTABLE_COLUMN_3_LAST_EITED_WIDTH
                        wordDocBuilder.Write(dateTimeEdited)

                        wordDocBuilder.InsertCell()

                        wordDocBuilder.CellFormat.Width = MAINTABLE_COLUMN_4_LAST_EITEDBY_WIDTH
                        wordDocBuilder.Write(item.EditedByLoginName)

                        'Insert PUBLIC ACCESS column only if the customer has the PUBLIC ACCESS module

                        If Me.LicenseHasPublicAccess Then

                            ' Present only with the public access module, matching the optional
                            ' heading cell. The enum value is turned into display text.
                            wordDocBuilder.InsertCell()

                            wordDocBuilder.CellFormat.Width = MAINTABLE_COLUMN_5_PUBLICACCESS_WIDTH
                            Dim publicAccessString As String = EnumValueToLabel.EnumValueToString(item.PublicAccess)
                            wordDocBuilder.Write(publicAccessString)

                        End If

                        ' The permission profile is always the rightmost column.
                        wordDocBuilder.InsertCell()

                        wordDocBuilder.CellFormat.Width = MAINTABLE_COLUMN_6_PERMISSIONPROFILE_WIDTH
                        wordDocBuilder.Write(item.NoteProfileName)

                        ' A right border on the last cell closes the table's right edge. The next
                        ' row's icon cell resets the left and right borders again.
                        wordDocBuilder.CellFormat.Borders.Left.LineStyle = LineStyle.None
                        wordDocBuilder.CellFormat.Borders.Right.LineStyle = LineStyle.Single
                        wordDocBuilder.CellFormat.Borders.Right.Color = Me.TableBorderRegularColor

                        wordDocBuilder.EndRow()
                        itemIndex += 1
                    Next

                    ' The style is applied to the finished table as a whole. Banded rows alternate
                    ' the row shading.
                    wordDocBuilder.EndTable()

                    table1.StyleIdentifier = StyleIdentifier.MediumGrid1Accent1

                    table1.StyleOptions = TableStyleOptions.RowBands

                End With
            Catch ex As Exception
                Dim errorDescription As String = "Debug exception 119390 in GetWordReport ..\\ReportBase\WordReport.vb" + vbCrLf + ex.ToString
                Dim errorNumber As String = "119390_GetWordReport"
                Log.LogException.MultipleLog(Provider, errorNumber, errorDescription, Log.ExceptionType.Exception, True, 1)
            End Try

            ' The document is returned even after a logged failure, so the caller may save a
            ' partly built report.
            Return wordDoc
        End Function

        ''' <summary>
        ''' Writes the page header: a two-cell band with the logo and the title over a thick
        ''' dark-blue line, an optional printed-by line, and a bold dark-blue row of column
        ''' headings. Failures are logged and the method returns, so the body can still be built.
        ''' </summary>
        Private Sub SetHeader(ByVal wordDocBuilder As DocumentBuilder)
            Try

                With wordDocBuilder

                    'header first row
                    ' LOGO

                    .Font.Name = "Segoe UI"
                    .Font.Size = 10
                    .Font.Color = Color.Navy

                    ' Logo band: the two cells share a 3-point dark-blue bottom border that draws
                    ' a line under the title.
                    .StartTable()

                    .InsertCell()
                    ' A 32-point logo plus 5 points of padding on each side needs exactly 42
                    ' points.
                    .CellFormat.Width = 42
                    .CellFormat.LeftPadding = 5
                    .CellFormat.RightPadding = 5
                    .CellFormat.TopPadding = 5
                    .CellFormat.BottomPadding = 5
                    .CellFormat.FitText = True
                    .CellFormat.WrapText = True
                    .CellFormat.VerticalAlignment = CellVerticalAlignment.Center
                    .CellFormat.Borders.Bottom.LineWidth = 3
                    .CellFormat.Borders.Bottom.LineStyle = LineStyle.Single
                    .CellFormat.Borders.Bottom.Color = System.Drawing.Color.DarkBlue

                    .CellFormat.Borders.Left.LineStyle = LineStyle.None
                    .CellFormat.Borders.Top.LineStyle = LineStyle.None
                    .CellFormat.Borders.Right.LineStyle = LineStyle.None

                    If Not Me.LogoImage Is Nothing Then
                        .InsertImage(LogoImage, 32, 32)
                    End If

                    ' The title cell is 702 points wide and wraps, so the three-line Header text
                    ' stays inside the band.
                    .InsertCell()
                    .CellFormat.Width = 702
                    .CellFormat.LeftPadding = 5
                    .CellFormat.RightPadding = 5
                    .CellFormat.TopPadding = 5
                    .CellFormat.BottomPadding = 5
                    .CellFormat.FitText = False
                    .CellFormat.WrapText = True
                    .CellFormat.Borders.Bottom.LineWidth = 3
                    .CellFormat.Borders.Bottom.LineStyle = LineStyle.Single
                    .CellFormat.Borders.Bottom.Color = System.Drawing.Color.DarkBlue

                    ' Header is cached, so reading it here does not rebuild the label text.
                    Dim currentString As String = Me.Header
                    If Not String.IsNullOrEmpty(currentString) Then
                        .Write(currentString)
                    End If

                    .EndRow()
                    .EndTable()
                    .Writeln("")

                    ' The printed-by line is written only when the base class supplies text,
                    ' between two empty paragraphs that space the band and the heading table
                    ' apart.
                    Dim printedBy As String = Me.PrintedByString
                    If Not String.IsNullOrEmpty(printedBy) Then
                        .Writeln(printedBy)
                    End If

                    .Writeln("")
                    .Font.Bold = True
                    .Font.Color = Color.DarkBlue

                    ' Heading table: the same column widths and border pattern as the body rows,
                    ' so the headings line up over the note columns on every page.
                    Dim table1 As Table = .StartTable()

                    table1.SetBorders(LineStyle.Single, TABLE_BORDER_THICKNESS, System.Drawing.Color.Black)

                    .ParagraphFormat.Alignment = ParagraphAlignment.Left
                    ' Allow the cell contents to wrap.
                    .CellFormat.FitText = True
                    .CellFormat.WrapText = True

                    .CellFormat.Borders.Top.LineStyle = LineStyle.Single
                    .CellFormat.Borders.Top.Color = Me.TableBorderRegularColor
                    .CellFormat.Borders.Top.LineWidth = TABLE_BORDER_THICKNESS

                    .CellFormat.Borders.Bottom.LineStyle = LineStyle.Single
                    .CellFormat.Borders.Bottom.Color = Me.TableBorderRegularColor
                    .CellFormat.Borders.Bottom.LineWidth = TABLE_BORDER_THICKNESS

                    ' Empty heading over the icon column. It also carries the left border of the
                    ' table edge.
                    .InsertCell()
                    .CellFormat.Borders.Left.LineStyle = LineStyle.Single
                    .CellFormat.Borders.Left.Color = Me.TableBorderRegularColor
                    .CellFormat.Borders.Right.LineStyle = LineStyle.None
                    .CellFormat.Width = MAINTABLE_COLUMN_0_ICON_WIDTH

                    .InsertCell()
                    .CellFormat.Borders.Left.LineStyle = LineStyle.None
                    .CellFormat.Borders.Right.LineStyle = LineStyle.None

                    .CellFormat.VerticalAlignment = CellVerticalAlignment.Top
                    .CellFormat.Width = MAINTABLE_COLUMN_1_OCCURRENCEDATE_WIDTH
                    .Write(Label.GetLabel("@Note_Occurance"))

                    ' The subject heading width uses the same license test as the body rows.
                    .InsertCell()
                    If Me.LicenseHasPublicAccess Then
                        .CellFormat.Width = MAINTABLE_COLUMN_2_SUBJECT_BODY_HASMODULE_WIDTH
                    Else
                        .CellFormat.Width = MAINTABLE_COLUMN_2_SUBJECT_BODY_NOMODULE_WIDTH
                    End If

                    .CellFormat.VerticalAlignment = CellVerticalAlignment.Top
                    .Write(Label.GetLabel("@general_subject"))

                    .InsertCell()
                    .CellFormat.VerticalAlignment = CellVerticalAlignment.Top
                    .CellFormat.Width = MAINTABLE_COLUMN_3_LAST_EITED_WIDTH
                    .Write(Label.GetLabel("@general_lastedited"))

                    .InsertCell()

                    .CellFormat.VerticalAlignment = CellVerticalAlignment.Top
                    .CellFormat.Width = MAINTABLE_COLUMN_4_LAST_EITEDBY_WIDTH
                    .Write(Label.GetLabel("@general_lasteditedby"))

                    ' The public access heading is added only with the module, just as the body
                    ' adds its cell.
                    If Me.LicenseHasPublicAccess Then
                        .InsertCell()

                        .CellFormat.VerticalAlignment = CellVerticalAlignment.Top
                        .CellFormat.Width = MAINTABLE_COLUMN_5_PUBLICACCESS_WIDTH
                        .Write(Label.GetLabel("@general_publicaccess"))
                    End If

                    .InsertCell()

                    .CellFormat.VerticalAlignment = CellVerticalAlignment.Top
                    .CellFormat.Width = MAINTABLE_COLUMN_6_PERMISSIONPROFILE_WIDTH
                    .Write(Label.GetLabel("@general_permissionprofile"))

                    ' As in the body rows, the right border on the last heading cell closes the
                    ' table's right edge.
                    .CellFormat.Borders.Left.LineStyle = LineStyle.None
                    .CellFormat.Borders.Right.LineStyle = LineStyle.Single
                    .CellFormat.Borders.Right.Color = Me.TableBorderRegularColor

                    .EndRow()

                    .EndTable()
                End With
            Catch ex As Exception
                ' Logs under this method's own tag. The header may be left incomplete, but
                ' document creation continues.
                Dim errorDescription As String = "Debug exception 119390 in SetHeader ..\\ReportBase\NotesWordReport.vb" + vbCrLf + ex.ToString
                Dim errorNumber As String = "119390_SetHeader"
                Log.LogException.MultipleLog(Provider, errorNumber, errorDescription, Log.ExceptionType.Exception, True, 1)
            End Try
        End Sub


        ''' <summary>
        ''' Builds the report title, the "notes for" label with the parent type and then the parent
        ''' name or NO_NAME on a second line, and stores it through FixFileName because
        ''' ReportFileName uses it as a file name.
        ''' </summary>
        Private Sub SetReportName()

            ' TITLE:   Notes for XXX
            Dim name As String = String.Format(Label.GetLabel("@Notes_NotesFor"), Me.ParentObjectTypeName)
            Dim objName As String
            If Not String.IsNullOrEmpty(Me.ParentObjectName) Then
                objName = Me.ParentObjectName
            Else
                objName = NO_NAME
            End If
            If Not String.IsNullOrEmpty(objName) Then
                name &= vbNewLine & objName
            End If

            _ReportName = Gartania.StringHelperFunctions.String.FixFileName(name, True)
        End Sub


        ''' <summary>
        ''' Shared so that other code can reuse it. It picks a 16×16 icon: the note type's own icon
        ''' when HasOwnImage is set, otherwise a fixed icon per Public, Favourite or Private type. A
        ''' Nothing note, any other type, or a missing type icon gives the None placeholder.
        ''' </summary>
        Public Shared Function GetNoteImage(ByVal note As Note) As Image
            Dim noteImage As Image = Nothing
            If note Is Nothing Then
                noteImage = My.Resources.None_16x16
            Else

                ' HasOwnImage means the note type carries its own icon image.
                If note.HasOwnImage Then
                    noteImage = note.NoteType.Icon.Image16x16
                Else
                    Select Case note.Type
                        Case Enums.NoteType.Public
                            noteImage = My.Resources.Pencil_16x16
                        Case Enums.NoteType.Favourite
                            noteImage = My.Resources.key_16x16
                        Case Enums.NoteType.Private
                            noteImage = My.Resources.NotePrivate_16x16
                        Case Else
                            ' do nothing
                    End Select
                End If
            End If

            ' Final fallback, so callers always get an image and never Nothing.
            If noteImage Is Nothing Then
                noteImage = My.Resources.None_16x16
            End If
            Return noteImage
        End Function

    End Class
End Namespace
