' Builds landscape PDF table reports with Aspose.Pdf. A subclass supplies the header text,
' metadata, column names and widths, a logo and the row content, and Generate turns them into a
' file in a given folder. Generate checks the subclass's items and the folder, asks GetPdfReport
' for a document, saves it, then disposes the document and every image stream cached during the
' build. GetPdfReport lays out a titled first table, plus a second table when the subclass
' supplies second columns, then puts a header table and a page-number footer on the pages.
' Parent-object details are filled lazily from a subclass hook, with fallback values when nothing
' is set.
Imports System.IO
Imports Aspose.Pdf
Imports Aspose.Pdf.Text
Imports Gartania.CacheHelperFunctions
Imports Gartania.StringHelperFunctions
Imports GartaNia.Fundamentals
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Exceptions
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Log
Imports GartaNia.Fundamentals.Model.WFForm
Imports GartaNia.Fundamentals.Model.Users

Namespace Report
    ''' <summary>
    ''' Subclasses implement the MustOverride members and may override the Overridable ones. Callers
    ''' set ParentObject if parent details are needed, then call Generate.
    ''' </summary>
    Public MustInherit Class ReportBase

#Region "constants"

        ''' <summary>
        ''' Written into the document's Author metadata by GetPdfReport.
        ''' </summary>
        Protected Const AUTHOR As String = "GartaNia"
        ''' <summary>
        ''' Appended by ReportFileName to the cleaned report name.
        ''' </summary>
        Protected Const REPORT_EXTENCION As String = ".pdf"

#End Region

#Region "protected Must Override Functions /properties"

        ''' <summary>
        ''' Shown to the right of the logo in every page header; its first line also becomes the
        ''' document title through GetTitle.
        ''' </summary>
        Protected MustOverride ReadOnly Property Header() As String
        Protected MustOverride ReadOnly Property Subject() As String
        Protected MustOverride ReadOnly Property Keywords() As String
        Protected MustOverride ReadOnly Property ReportName() As String
        ''' <summary>
        ''' Each string becomes a bold heading cell. The widths list is joined into the library's
        ''' space-separated ColumnWidths string, and the two counts are not compared here.
        ''' </summary>
        Protected MustOverride ReadOnly Property TableColumns() As List(Of String)
        Protected MustOverride ReadOnly Property TableColumnWidths() As List(Of Integer)
        ''' <summary>
        ''' Drawn at 24 by 24 in the header under the cache key "LogoImage"; Nothing leaves the logo
        ''' cell empty.
        ''' </summary>
        Protected MustOverride ReadOnly Property LogoImage() As System.Drawing.Image
        ''' <summary>
        ''' Read by Generate to decide whether the saved file is opened, and by GetLogoImageScale.
        ''' </summary>
        Protected MustOverride ReadOnly Property ReportType() As TypeOfPDFReport
        Protected MustOverride ReadOnly Property Provider() As Provider

        ''' <summary>
        ''' Returning False makes Generate return an empty string before any folder check, license
        ''' call or file creation.
        ''' </summary>
        Protected MustOverride Function CheckItems() As Boolean
        ''' <summary>
        ''' Receives the first table already added to the page and already holding its heading row
        ''' when columns exist; rows are expected to come from CreateRow and cells from
        ''' CreateTextCell or CreateImageCell.
        ''' </summary>
        Protected MustOverride Sub FillPDFTable(ByVal table As Table)
        ''' <summary>
        ''' Expected to set the Owner* properties. It is called only from
        ''' SetCommonInfoFromParentObjectBase, and only while ParentObject is set.
        ''' </summary>
        Protected MustOverride Sub SetCommonInfoFromParentObject()

#End Region

#Region "Protected Overridable functions"

        ''' <summary>
        ''' Nothing means no second table. A subclass that returns columns here must also return
        ''' TableColumnWidths2, because GetColumnWidthsString2 reads its Count.
        ''' </summary>
        Protected Overridable ReadOnly Property TableColumns2() As List(Of String)
            Get
                Return Nothing
            End Get
        End Property

        Protected Overridable ReadOnly Property TableColumnWidths2() As List(Of Integer)
            Get
                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' The quoted separators keep the dashes, space and colon literal, whatever the culture's
        ''' date and time separators are. The value is built on each read, so each header table gets
        ''' the current time; an empty result drops the printed-by row.
        ''' </summary>
        Protected Overridable ReadOnly Property PrintedByString() As String
            Get
                Dim userDisplayName As String = CurrentUser.DisplayName
                Return GartaNia.Fundamentals.Label.GetLabel("@MailList_PrintedBy", {DateTime.Now.ToString("dd'-'MM'-'yyyy' 'HH':'mm' '"), userDisplayName})
            End Get
        End Property

        ''' <summary>
        ''' A non-empty value adds its own full-width row under the printed-by row in the header.
        ''' </summary>
        Protected Overridable ReadOnly Property AdditionalInfoString() As String
            Get
                Return String.Empty
            End Get
        End Property

        ''' <summary>
        ''' Italic caption placed above the first table; an empty value adds no caption.
        ''' </summary>
        Protected Overridable ReadOnly Property TableTitle() As String
            Get
                Return String.Empty
            End Get
        End Property

        Protected Overridable ReadOnly Property TableTitle2() As String
            Get
                Return String.Empty
            End Get
        End Property

        ''' <summary>
        ''' The ".pdf" suffix is always added, so the empty check in Generate can only trigger when
        ''' a subclass overrides this property.
        ''' </summary>
        Protected Overridable ReadOnly Property ReportFileName() As String
            Get
                Return ReportName.FixFileName() & REPORT_EXTENCION
            End Get
        End Property

#End Region

#Region "private Veriables"

        Private _CurrentUser As UserInformation
        Private _HeaderColor As Color
        ''' <summary>
        ''' Marks that the parent-file lookup has been tried, so a Nothing result is not looked up
        ''' again on later reads.
        ''' </summary>
        Private WasLoadedParentParentFile As Boolean = False
        Private _ParentParentFile As GartaNia.Fundamentals.Model.File
        Private _ParentTableId As Nullable(Of TableId)
        Private _ParentRecordId As Nullable(Of Integer)
        Private _ParentObjectName As String
        Private _ParentObjectTypeName As String
        ''' <summary>
        ''' Maps an image key to its PNG stream. It is shared by every image cell built during one
        ''' generation and emptied by DisposeImages.
        ''' </summary>
        Private _AllImages As Dictionary(Of String, MemoryStream)

#End Region

#Region "Protected Properties"

        ''' <summary>
        ''' Loaded once through UserCache for Provider.UserId on first use, then kept for the life
        ''' of this instance.
        ''' </summary>
        Private ReadOnly Property CurrentUser() As UserInformation
            Get
                If _CurrentUser Is Nothing Then
                    _CurrentUser = UserCache.UserInformationCache_LoadById(Provider, Provider.UserId)
                End If
                Return _CurrentUser
            End Get
        End Property

        Protected ReadOnly Property GrayColor() As Color
            Get
                Return Color.LightGray
            End Get
        End Property

        Protected ReadOnly Property WhiteColor() As Color
            Get
                Return Color.White
            End Get
        End Property

        ''' <summary>
        ''' Created on first read and reused after that; it is the background of every table heading
        ''' row.
        ''' </summary>
        Protected ReadOnly Property HeaderColor() As Color
            Get
                If _HeaderColor Is Nothing Then
                    _HeaderColor = Color.FromArgb(230, 230, 250)
                End If
                Return _HeaderColor
            End Get
        End Property

        ''' <summary>
        ''' Fallback for ParentObjectName and ParentObjectTypeName; the angle brackets are stored as
        ''' HTML character entities.
        ''' </summary>
        Protected Const NO_NAME As String = "&lt; no name &gt;"

        ''' <summary>
        ''' Source for ParentParentFile and the Parent* properties; it must be set before those are
        ''' first read.
        ''' </summary>
        Public Property ParentObject As GartaNiaObject

        Protected ReadOnly Property ParentParentFile As GartaNia.Fundamentals.Model.File
            Get
                ' The flag is set before the lookup, so only one attempt is ever made. Setting
                ' ParentObject after the first read does not refresh the cached file.
                If _ParentParentFile Is Nothing And WasLoadedParentParentFile = False Then
                    WasLoadedParentParentFile = True
                    If Not ParentObject Is Nothing Then
                        _ParentParentFile = GetParentFileOfObject(ParentObject, Provider)
                    End If
                End If
                Return _ParentParentFile
            End Get
        End Property

        ''' <summary>
        ''' With ParentObject Nothing, each read re-enters the base fill, which exits at once, and
        ''' NO_TABLE_SELECTED is returned. After a fill, the OwnerTableId copy is kept and reused.
        ''' </summary>
        Protected ReadOnly Property ParentTableId() As TableId
            Get
                If Not _ParentTableId.HasValue Then
                    SetCommonInfoFromParentObjectBase()
                End If
                Return If(Not _ParentTableId.HasValue, TableId.NO_TABLE_SELECTED, _ParentTableId.Value)
            End Get
        End Property

        Protected ReadOnly Property ParentRecordId() As Integer
            Get
                ' OwnerRecordId defaults to 0, so a single fill gives this field a value, and
                ' later reads skip the hook and return the stored number.
                If Not _ParentRecordId.HasValue Then
                    SetCommonInfoFromParentObjectBase()
                End If
                Return If(Not _ParentRecordId.HasValue, 0, _ParentRecordId.Value)
            End Get
        End Property

        Protected ReadOnly Property ParentObjectName() As String
            Get
                ' An empty stored name counts as unset. As long as OwnerName stays empty, every
                ' read runs the subclass hook again and then returns NO_NAME.
                If String.IsNullOrEmpty(_ParentObjectName) Then
                    SetCommonInfoFromParentObjectBase()
                End If
                Return If(String.IsNullOrEmpty(_ParentObjectName), NO_NAME, _ParentObjectName)
            End Get
        End Property

        Protected ReadOnly Property ParentObjectTypeName() As String
            Get
                If String.IsNullOrEmpty(_ParentObjectTypeName) Then
                    SetCommonInfoFromParentObjectBase()
                End If
                Return If(String.IsNullOrEmpty(_ParentObjectTypeName), NO_NAME, _ParentObjectTypeName)
            End Get
        End Property

        ''' <summary>
        ''' The Owner* values are meant to be set by SetCommonInfoFromParentObject. They are copied
        ''' into the Parent* fields only where those are still unset.
        ''' </summary>
        Protected Property OwnerRecordId() As Integer

        Protected Property OwnerTableId() As TableId = TableId.NO_TABLE_SELECTED

        Protected Property OwnerName() As String

        Protected Property OwnerTypeName() As String

#End Region

#Region "Private properties"

        ''' <summary>
        ''' Created on demand, so code that reads through this property never gets Nothing.
        ''' </summary>
        Private ReadOnly Property AllImages() As Dictionary(Of String, MemoryStream)
            Get
                If _AllImages Is Nothing Then
                    _AllImages = New Dictionary(Of String, MemoryStream)
                End If
                Return _AllImages
            End Get
        End Property


#End Region

#Region "SubClass Overridable functions"

        ''' <summary>
        ''' The default does nothing, so a second table keeps only its heading row unless a subclass
        ''' fills it.
        ''' </summary>
        Protected Overridable Sub FillPDFTable2(ByVal table As Table)

        End Sub

#End Region

#Region "Public Functions"

        ''' <summary>
        ''' Returns the full path of the saved file, or an empty string when CheckItems fails or the
        ''' file name is empty. An empty temporaryFolder throws instead.
        ''' </summary>
        Public Function Generate(ByVal temporaryFolder As String, Optional ByVal provider As Provider = Nothing, Optional ByVal calledFromWeb As Boolean = False) As String
            If CheckItems() = False Then
                Return ""
            End If
            If String.IsNullOrEmpty(ReportFileName) Then
                Return ""
            End If

            ' This raises before any license or document work is done.
            If String.IsNullOrEmpty(temporaryFolder) Then
                Throw New ConversionServerConversionException(GartaNia.Fundamentals.Label.GetLabel("@General_CannotCreateTemporaryDirectory"))
            End If

            If String.IsNullOrEmpty(temporaryFolder) Then
                Return ""
            End If
            ' The library license is applied on every call, before the document is built.
            Dim license As Aspose.Pdf.License = New Aspose.Pdf.License()
            license.SetLicense("Aspose.Total.lic")

            ' The name is cut to a budget of 160 minus the folder length. For example, a
            ' 40-character folder leaves 120 characters for the file name.
            Dim ReportPath As String = System.IO.Path.Combine(temporaryFolder, CutLongFileName(ReportFileName, 160 - temporaryFolder.Length))
            ' The inner Finally disposes the document even if Save throws. The outer one then
            ' releases the cached image streams, so those streams stay open for the whole save.
            Try

                Dim PDFReport As Aspose.Pdf.Document = GetPdfReport()
                Try
                    PDFReport.Save(ReportPath)
                Finally
                    PDFReport.Dispose()
                End Try
            Finally
                DisposeImages()
            End Try
            ' Opens the saved file through Process.Start only for desktop calls, and only when the
            ' file exists and ReportType is neither 13 nor 14.
            If Not calledFromWeb AndAlso System.IO.File.Exists(ReportPath) AndAlso Not ReportType = 13 AndAlso Not ReportType = 14 Then
                Process.Start(ReportPath)
            End If
            Return ReportPath
        End Function

        ''' <summary>
        ''' Order matters: metadata first, then the page, then the first table is attached and
        ''' filled, then the optional second table, and headers and footers last so they are applied
        ''' to the pages the content produced.
        ''' </summary>
        Protected Function GetPdfReport() As Aspose.Pdf.Document
            Dim PDFReport As Aspose.Pdf.Document = New Aspose.Pdf.Document
            ' Sets landscape for the document's page info. InsertPage sets it again on the page it
            ' adds.
            PDFReport.PageInfo.IsLandscape = True

            PDFReport.Info.Title = GetTitle()
            PDFReport.Info.Author = AUTHOR
            PDFReport.Info.Subject = Subject
            PDFReport.Info.Keywords = Keywords

            Dim NewPage As Page = InsertPage(PDFReport)
            AddTableHeader(NewPage, TableTitle)
            ' The table is added to the page before FillPDFTable runs, so the subclass fills a
            ' table that is already placed.
            Dim table As Table = CreateTableObject(TableColumns)
            table.ColumnWidths = GetColumnWidthsString()

            NewPage.Paragraphs.Add(table)
            FillPDFTable(table)


            ' The second table shares the first table's page and follows it, with its own optional
            ' caption.
            If Not TableColumns2 Is Nothing Then
                AddTableHeader(NewPage, TableTitle2)
                Dim table2 As Table = CreateTableObject(TableColumns2)
                table2.ColumnWidths = GetColumnWidthsString2()
                NewPage.Paragraphs.Add(table2)
                FillPDFTable2(table2)
            End If

            ' Header and footer loops run over the Pages collection as it stands at this point.
            InsertHeaders(PDFReport)
            InsertFooters(PDFReport)
            Return PDFReport
        End Function

#End Region

#Region "private Functions"

        ''' <summary>
        ''' Margins are in points. The top value of 25 is replaced by InsertHeaders with the
        ''' measured header height.
        ''' </summary>
        Private Function InsertPage(ByRef pdfDocument As Aspose.Pdf.Document) As Page
            Dim NewPage As Page = pdfDocument.Pages.Add()
            NewPage.PageInfo.Margin.Left = 35
            NewPage.PageInfo.Margin.Right = 35
            NewPage.PageInfo.Margin.Top = 25
            NewPage.PageInfo.Margin.Bottom = 35
            NewPage.PageInfo.IsLandscape = True
            Return NewPage
        End Function

        ''' <summary>
        ''' Gives each page in the collection its own header: zero margins except 40 on the left and
        ''' right, holding a fresh header table.
        ''' </summary>
        Private Sub InsertHeaders(ByRef pdfDocument As Aspose.Pdf.Document)
            For Each SePage As Page In pdfDocument.Pages
                SePage.Header = New HeaderFooter()
                SePage.Header.Margin = CreateZeroMargin()
                SePage.Header.Margin.Left = 40
                SePage.Header.Margin.Right = 40
                Dim headerTable As Table = CreateHeaderTable()
                SePage.Header.Paragraphs.Add(headerTable)
                ' A second header table is built only to measure its height. For example, a
                ' measured height of 60 gives a top margin of 65. Both builds reuse the logo
                ' stream cached under "LogoImage".
                SePage.PageInfo.Margin.Top = CreateHeaderTable.GetHeight(Nothing) + 5
            Next
        End Sub

        ''' <summary>
        ''' Two columns, a narrow one for the logo and a wide one for the text. The separator,
        ''' printed-by and additional-info rows span both columns.
        ''' </summary>
        Private Function CreateHeaderTable() As Table

            Dim headerTable As Table = New Table
            headerTable.DefaultCellPadding = CreateTableMargin()
            ' Space-separated widths: 30 for the logo column and 1000 for the header text.
            headerTable.ColumnWidths = "30 1000"

            Dim headerRow As Row = headerTable.Rows.Add()
            ' Medium resolution fixes the logo at 24 by 24 whatever its pixel size.
            CreateImageCell(headerRow, LogoImage, True, ImageResolution.Medium, "LogoImage")
            CreateTextCell(headerRow, Header, Color.Navy, 10, False, False, HorizontalAlignment.Left)

            Dim separatorRow As Row = headerTable.Rows.Add()
            ' A 2-point row whose only cell spans both columns and is filled navy, drawing a rule
            ' under the logo and title.
            separatorRow.FixedRowHeight = 2
            Dim sepparatorCell As Cell = CreateTextCell(separatorRow, "", , 10, False, False, HorizontalAlignment.Left, Color.Navy)
            sepparatorCell.BackgroundColor = Color.Navy
            sepparatorCell.ColSpan = 2

            If Not String.IsNullOrEmpty(PrintedByString) Then
                Dim printedByRow As Row = headerTable.Rows.Add()
                CreateTextCell(printedByRow, PrintedByString, Color.Navy, 10, False, True, HorizontalAlignment.Left).ColSpan = 2
            End If
            If Not String.IsNullOrEmpty(AdditionalInfoString) Then
                Dim additionalInfoRow As Row = headerTable.Rows.Add()
                CreateTextCell(additionalInfoRow, AdditionalInfoString, Color.Navy, 10, False, True, HorizontalAlignment.Left).ColSpan = 2
            End If
            Return headerTable
        End Function

        ''' <summary>
        ''' Every page gets a centred navy footer with zero margins that holds one text fragment.
        ''' </summary>
        Private Sub InsertFooters(ByRef pdfDocument As Aspose.Pdf.Document)
            For Each SePage As Page In pdfDocument.Pages
                SePage.Footer = New HeaderFooter()
                SePage.Footer.Margin = CreateZeroMargin()
                Dim fragment As TextFragment = New TextFragment
                ' "$p" is the library's page-number placeholder, replaced with each page's own
                ' number when the document is rendered.
                fragment.Text = "$p"
                fragment.TextState.FontSize = 10
                fragment.TextState.Font = FontRepository.FindFont("Segoe UI")
                fragment.TextState.ForegroundColor = Color.Navy
                fragment.TextState.HorizontalAlignment = HorizontalAlignment.Center
                SePage.Footer.Paragraphs.Add(fragment)
            Next
        End Sub

        ''' <summary>
        ''' Adds an italic navy caption with 20 points above and below. An empty or Nothing text
        ''' adds nothing.
        ''' </summary>
        Private Sub AddTableHeader(ByVal page As Page, ByVal text As String)
            If String.IsNullOrEmpty(text) Then
                Exit Sub
            End If
            Dim txt As New TextFragment(text)
            txt.Margin = CreateTableMargin()
            txt.Margin.Left = 5
            txt.Margin.Top = 20
            txt.Margin.Bottom = 20
            txt.TextState.FontSize = 10
            txt.TextState.Font = FontRepository.FindFont("Segoe UI")
            txt.TextState.ForegroundColor = Color.Navy
            txt.TextState.FontStyle = FontStyles.Italic
            txt.TextState.HorizontalAlignment = HorizontalAlignment.Left
            page.Paragraphs.Add(txt)
        End Sub

        ''' <summary>
        ''' The table gets an outer gray border and borderless cells. A heading row is added only
        ''' when the column list is non-empty, and RepeatingRowsCount of 1 repeats that row on each
        ''' page the table spans.
        ''' </summary>
        Private Function CreateTableObject(ByVal tableColumns As List(Of String)) As Table
            Dim newtable As Table = New Table
            newtable.Alignment = HorizontalAlignment.Center
            newtable.Border = New BorderInfo(BorderSide.All, Color.Gray)
            newtable.DefaultCellBorder = New BorderInfo(BorderSide.None, 0.1F, Color.Gray)
            newtable.DefaultCellPadding = CreateTableMargin()

            If Not tableColumns Is Nothing AndAlso tableColumns.Count > 0 Then
                newtable.RepeatingRowsCount = 1
                Dim headingRow As Row = newtable.Rows.Add()
                headingRow.BackgroundColor = HeaderColor
                For Each column As String In tableColumns
                    CreateTextCell(headingRow, column, Color.Navy, 10, True, False, HorizontalAlignment.Left)
                Next
            End If
            Return newtable
        End Function

        Private Function CreateTableMargin() As MarginInfo
            Return New MarginInfo() With {.Top = 3, .Left = 3, .Right = 3, .Bottom = 3}
        End Function

        Private Function CreateZeroMargin() As MarginInfo
            Return New MarginInfo() With {.Top = 0, .Left = 0, .Right = 0, .Bottom = 0}
        End Function

        ''' <summary>
        ''' Colour follows the row's index in the table. With a heading row at index 0, the first
        ''' data row (index 1) is white and the second (index 2) is gray; without a heading row, the
        ''' first data row is gray.
        ''' </summary>
        Protected Function CreateRow(ByVal table As Table) As Row
            Dim newRow As Row = table.Rows.Add()
            If table.Rows.IndexOf(newRow) Mod 2 = 0 Then
                newRow.BackgroundColor = GrayColor
            Else
                newRow.BackgroundColor = WhiteColor
            End If
            Return newRow
        End Function

        ''' <summary>
        ''' Returns the new cell so callers can adjust it further, as the header code does with
        ''' ColSpan. A Nothing text becomes empty, and a Nothing colour becomes black.
        ''' </summary>
        Protected Function CreateTextCell(ByVal parentRow As Row _
                                              , ByVal cellText As String _
                                              , Optional ByVal fontColor As Color = Nothing _
                                              , Optional ByVal fontSize As Single = 10 _
                                              , Optional ByVal fontBold As Boolean = False _
                                              , Optional ByVal fontItalic As Boolean = False _
                                              , Optional ByVal horizontalAlignment As HorizontalAlignment = HorizontalAlignment.Left _
                                              , Optional ByVal backColor As Color = Nothing _
                                              ) As Cell
            If cellText Is Nothing Then
                cellText = String.Empty
            End If
            ' The cell starts empty, and the text goes in as a separate fragment, so the
            ' fragment's own font, style and alignment are what render.
            Dim newCell As Cell = parentRow.Cells.Add(String.Empty)
            newCell.Alignment = horizontalAlignment
            newCell.VerticalAlignment = VerticalAlignment.Center
            newCell.ColSpan = 1
            newCell.IsWordWrapped = True
            newCell.DefaultCellTextState.FontSize = fontSize
            newCell.DefaultCellTextState.Font = FontRepository.FindFont("Segoe UI")
            If fontColor Is Nothing Then
                fontColor = Color.Black
            End If
            newCell.DefaultCellTextState.ForegroundColor = fontColor
            Dim TextParagraph As New TextFragment
            TextParagraph.Text = cellText
            TextParagraph.TextState.FontSize = fontSize
            TextParagraph.TextState.Font = FontRepository.FindFont("Segoe UI")
            If fontColor Is Nothing Then
                fontColor = Color.Black
            End If
            TextParagraph.TextState.ForegroundColor = fontColor
            If fontBold Then
                TextParagraph.TextState.FontStyle = FontStyles.Bold
            Else
                TextParagraph.TextState.FontStyle = FontStyles.Regular
            End If

            ' backColor colours only the text fragment, not the whole cell. For that reason the
            ' header separator also sets the cell's BackgroundColor.
            If Not backColor Is Nothing Then
                TextParagraph.TextState.BackgroundColor = backColor
            End If

            TextParagraph.TextState.HorizontalAlignment = horizontalAlignment
            newCell.Paragraphs.Add(TextParagraph)

            Return newCell
        End Function

        ''' <summary>
        ''' Appends one more styled fragment to an existing cell. The cell's default font size and
        ''' colour are overwritten by each call, so the last call's values win.
        ''' </summary>
        Protected Sub AddTextToCell(ByVal cell As Cell _
                                              , ByVal cellText As String _
                                              , Optional ByVal fontColor As Color = Nothing _
                                              , Optional ByVal fontSize As Single = 10 _
                                              , Optional ByVal fontBold As Boolean = False _
                                              , Optional ByVal horizontalAlignment As HorizontalAlignment = HorizontalAlignment.Left _
                                              , Optional ByVal backColor As Color = Nothing _
                                              )
            If cellText Is Nothing Then
                cellText = String.Empty
            End If
            cell.DefaultCellTextState.FontSize = fontSize
            cell.DefaultCellTextState.Font = FontRepository.FindFont("Segoe UI")
            If fontColor Is Nothing Then
                fontColor = Color.Black
            End If
            cell.DefaultCellTextState.ForegroundColor = fontColor
            Dim TextParagraph As New TextFragment
            TextParagraph.Text = cellText
            TextParagraph.TextState.FontSize = fontSize
            TextParagraph.TextState.Font = FontRepository.FindFont("Segoe UI")
            If fontColor Is Nothing Then
                fontColor = Color.Black
            End If
            TextParagraph.TextState.ForegroundColor = fontColor
            If fontBold Then
                TextParagraph.TextState.FontStyle = FontStyles.Bold
            Else
                TextParagraph.TextState.FontStyle = FontStyles.Regular
            End If

            If Not backColor Is Nothing Then
                TextParagraph.TextState.BackgroundColor = backColor
            End If

            TextParagraph.TextState.HorizontalAlignment = horizontalAlignment
            cell.Paragraphs.Add(TextParagraph)
        End Sub

        ''' <summary>
        ''' Adds a left-aligned, vertically centred single-column cell and fills it through
        ''' AddImageToCell. A Nothing image leaves the cell empty.
        ''' </summary>
        Protected Function CreateImageCell(ByVal parentRow As Row _
                                           , ByVal image As System.Drawing.Image _
                                           , Optional ByVal applyImageResolution As Boolean = False _
                                           , Optional ByVal imageResolution As ImageResolution = ImageResolution.Small _
                                           , Optional ByVal imageKey As String = "" _
                                           ) As Cell
            Dim newCell As Cell = parentRow.Cells.Add("")
            newCell.Alignment = HorizontalAlignment.Left
            newCell.VerticalAlignment = VerticalAlignment.Center
            newCell.ColSpan = 1

            AddImageToCell(newCell, image, applyImageResolution, imageResolution, imageKey)

            Return newCell
        End Function

        ''' <summary>
        ''' When applyImageResolution is set, the image is drawn at a fixed square size from the
        ''' resolution tables. Otherwise it is drawn at its pixel width and height, used directly as
        ''' the fixed size.
        ''' </summary>
        Protected Sub AddImageToCell(ByVal cell As Cell _
                                           , ByVal image As System.Drawing.Image _
                                           , Optional ByVal applyImageResolution As Boolean = False _
                                           , Optional ByVal imageResolution As ImageResolution = ImageResolution.Small _
                                           , Optional ByVal imageKey As String = "" _
                                           )
            If Not image Is Nothing Then
                ' The stream comes from the per-key cache, so repeated images share a single PNG
                ' encoding.
                Dim imageStream As MemoryStream = GetImageStream(image, imageKey)
                Dim img As New Aspose.Pdf.Image
                img.ImageStream = imageStream
                img.FileType = ImageFileType.Unknown
                If applyImageResolution Then
                    img.FixHeight = GetHeightByResolution(imageResolution)
                    img.FixWidth = GetWidthByResolution(imageResolution)
                Else
                    img.FixHeight = image.Height
                    img.FixWidth = image.Width
                End If

                cell.Paragraphs.Add(img)
            End If
        End Sub

        ''' <summary>
        ''' Maps Small to 16, Medium to 24, Large to 32 and ExtraLarge to 48; any other value gives
        ''' 0. The width table uses the same numbers, so fixed images are square.
        ''' </summary>
        Private Function GetHeightByResolution(ByVal imageResolution As ImageResolution) As Double
            Dim ResolutionValue As Double = 0
            Select Case imageResolution
                Case ImageResolution.Small
                    ResolutionValue = 16
                Case ImageResolution.Medium
                    ResolutionValue = 24
                Case ImageResolution.Large
                    ResolutionValue = 32
                Case ImageResolution.ExtraLarge
                    ResolutionValue = 48
            End Select
            Return ResolutionValue
        End Function

        Private Function GetWidthByResolution(ByVal imageResolution As ImageResolution) As Double
            Dim ResolutionValue As Double = 0
            Select Case imageResolution
                Case ImageResolution.Small
                    ResolutionValue = 16
                Case ImageResolution.Medium
                    ResolutionValue = 24
                Case ImageResolution.Large
                    ResolutionValue = 32
                Case ImageResolution.ExtraLarge
                    ResolutionValue = 48
            End Select
            Return ResolutionValue
        End Function

        ''' <summary>
        ''' A File object is returned as is. Documents and folders give their FileId, and form data
        ''' is resolved through its parent Document or File; the file is loaded only when a positive
        ''' id was found.
        ''' </summary>
        Public Shared Function GetParentFileOfObject(ByVal dataObject As GartaNiaObject, ByVal provider As Provider) As GartaNia.Fundamentals.Model.File
            If dataObject Is Nothing Then
                Return Nothing
            End If
            If TypeOf dataObject Is GartaNia.Fundamentals.Model.File Then
                Return dataObject
            End If

            Dim parentFileId As Integer = 0

            If TypeOf dataObject Is GartaNia.Fundamentals.Model.Document Then
                parentFileId = CType(dataObject, GartaNia.Fundamentals.Model.Document).FileId
            ElseIf TypeOf dataObject Is FileFolder Then
                parentFileId = CType(dataObject, FileFolder).FileId
            ElseIf TypeOf dataObject Is FormData Then
                ' Only the form data's direct parent is checked. A Nothing parent leaves the id at
                ' 0, and the result is Nothing.
                Dim parentDodumentTemplate As FormData = dataObject
                Dim parentDodument As GartaNiaObject = parentDodumentTemplate.ParentObject
                If Not parentDodument Is Nothing Then
                    If TypeOf parentDodument Is GartaNia.Fundamentals.Model.Document Then
                        parentFileId = CType(parentDodument, GartaNia.Fundamentals.Model.Document).FileId
                    ElseIf TypeOf parentDodument Is GartaNia.Fundamentals.Model.File Then
                        parentFileId = CType(parentDodument, GartaNia.Fundamentals.Model.File).Id
                    Else
                        Dim ParentObjectName As String = parentDodument.GetType.Name
                        Dim exText = String.Format("DEV say: please add case to ..\ClientControls\New designer\GartaNiaControl.vb, GetParentFileOfObject for current ParentObject: ""{0}""", ParentObjectName)
                        ' Any other parent type is reported through
                        ' LogException.ThrowDebugExceptionFromClient. If that call returns, the id
                        ' stays 0 and Nothing is returned.
                        LogException.ThrowDebugExceptionFromClient(provider, exText, False)
                    End If

                End If
            End If

            If parentFileId > 0 Then
                Return GartaNia.Fundamentals.Model.File.LoadById(provider, parentFileId, False, False, True, True)
            Else
                Return Nothing
            End If

        End Function

        ''' <summary>
        ''' Resolves a file id from a node type and record id, loading a Document or FileFolder to
        ''' read its FileId. A record id of 0 or less, a failed load or another node type leaves the
        ''' id at 0, and the function then returns Nothing.
        ''' </summary>
        Public Shared Function GetParentFileOfObject(ByVal nodeType As NodeType, ByVal recordId As Integer, ByVal provider As Provider) As GartaNia.Fundamentals.Model.File
            Dim parentFileId As Integer = 0

            If recordId > 0 Then
                Select Case nodeType
                    Case NodeType.File
                        parentFileId = recordId
                    Case NodeType.Document
                        Dim currentDocument As GartaNia.Fundamentals.Model.Document = GartaNia.Fundamentals.Model.Document.LoadById(provider, recordId)
                        If Not currentDocument Is Nothing Then
                            parentFileId = currentDocument.FileId
                        End If
                    Case NodeType.FileFolder
                        Dim parentFileFolder As FileFolder = FileFolder.LoadById(provider, recordId)
                        If Not parentFileFolder Is Nothing Then
                            parentFileId = parentFileFolder.FileId
                        End If
                    Case Else
                End Select
            End If

            If parentFileId > 0 Then
                Return GartaNia.Fundamentals.Model.File.LoadById(provider, parentFileId, False, False, True, True)
            End If

        End Function

        ''' <summary>
        ''' Builds the number text for a row. The file number comes from the passed parent file, or
        ''' is looked up when that is Nothing, and a document's own number is put above it.
        ''' </summary>
        Protected Function GetObjectNumber(ByVal dataObject As GartaNiaObject, ByVal parentFileOfObject As GartaNia.Fundamentals.Model.File) As String
            If dataObject Is Nothing Then
                Return String.Empty
            End If
            ' Reading ParentTableId may run the lazy parent fill. For the listed tables, an empty
            ' string is returned before any type check.
            Select Case ParentTableId
                Case TableId.TAGS_TABLE, TableId.USER_INFORMATION_TABLE, TableId.CONTRACTOR_TABLE, TableId.USER_GROUP_TABLE, TableId.CONTACT_PERSON_TABLE
                    Return String.Empty
            End Select

            Dim fileNumber As String = String.Empty
            If TypeOf dataObject Is GartaNia.Fundamentals.Model.Document _
                    Or TypeOf dataObject Is FileFolder _
                    Or TypeOf dataObject Is FormFolder _
                    Or TypeOf dataObject Is FormData Then

                If parentFileOfObject Is Nothing Then
                    parentFileOfObject = GetParentFileOfObject(dataObject, Provider)
                End If

                If parentFileOfObject Is Nothing Then
                    Return String.Empty
                End If
                fileNumber = GartaNia.Fundamentals.Label.GetLabel("@Notes_FileNumber", parentFileOfObject.Number)
            ElseIf TypeOf dataObject Is GartaNia.Fundamentals.Model.File Then
                Dim currentFile As GartaNia.Fundamentals.Model.File = dataObject
                If Not String.IsNullOrEmpty(currentFile.Number) Then
                    fileNumber = GartaNia.Fundamentals.Label.GetLabel("@Notes_FileNumber", currentFile.Number)
                End If
                currentFile = Nothing
            End If

            Dim documentNumber = String.Empty
            If TypeOf dataObject Is GartaNia.Fundamentals.Model.Document Then
                Dim currentDocument As GartaNia.Fundamentals.Model.Document = dataObject
                If Not String.IsNullOrEmpty(currentDocument.Number) Then
                    documentNumber = GartaNia.Fundamentals.Label.GetLabel("@Notes_DocumentNumber", currentDocument.Number)
                End If
                currentDocument = Nothing
            End If
            ' A document with a number gives its document label, a line break, then the file
            ' label. Without a document number, only the file label is returned, which may be
            ' empty.
            If Not String.IsNullOrEmpty(documentNumber) Then
                documentNumber = String.Concat(documentNumber, Environment.NewLine, fileNumber)
            Else
                documentNumber = fileNumber
            End If
            Return documentNumber
        End Function

        ''' <summary>
        ''' The header is split on CR and LF characters, and the first piece becomes the title. For
        ''' "Report&lt;CR&gt;&lt;LF&gt;Details" the pieces are "Report", "" and "Details", so the
        ''' title is "Report"; a header that begins with a line break gives an empty title.
        ''' </summary>
        Private Function GetTitle() As String
            Dim tilte As String = String.Empty
            If Not String.IsNullOrEmpty(Header) Then
                Dim HaederArray() As String = Header.Split(vbCrLf.ToCharArray)
                If HaederArray Is Nothing OrElse HaederArray.Length <= 1 Then
                    tilte = Header
                Else
                    tilte = HaederArray(0)
                End If
            End If
            Return tilte
        End Function

        ''' <summary>
        ''' Joins the widths with single spaces and trims the trailing one. For example, {100, 200,
        ''' 50} gives "100 200 50", and an empty list gives an empty string.
        ''' </summary>
        Private Function GetColumnWidthsString() As String
            Dim CoulmnWidthString As String = String.Empty
            For i As Integer = 0 To TableColumnWidths.Count - 1
                CoulmnWidthString = CoulmnWidthString & TableColumnWidths(i).ToString & " "
            Next
            CoulmnWidthString = CoulmnWidthString.TrimEnd()
            Return CoulmnWidthString
        End Function

        Private Function GetColumnWidthsString2() As String
            Dim CoulmnWidthString As String = String.Empty
            For i As Integer = 0 To TableColumnWidths2.Count - 1
                CoulmnWidthString = CoulmnWidthString & TableColumnWidths2(i).ToString & " "
            Next
            CoulmnWidthString = CoulmnWidthString.TrimEnd()
            Return CoulmnWidthString
        End Function

        ''' <summary>
        ''' The cache key comes from a string Tag on the image first, then imageKey, then a new
        ''' Guid. A key already in the cache returns its first stream, even when a different image
        ''' is passed.
        ''' </summary>
        Private Function GetImageStream(ByVal image As System.Drawing.Image, Optional ByVal imageKey As String = "") As MemoryStream
            Dim KeyName As String = imageKey
            If Not image.Tag Is Nothing AndAlso TypeOf (image.Tag) Is String Then
                KeyName = CStr(image.Tag)
            End If
            If String.IsNullOrEmpty(KeyName) Then
                KeyName = Guid.NewGuid.ToString
            End If
            Dim imageStream As MemoryStream
            If AllImages.ContainsKey(KeyName) Then
                Return AllImages(KeyName)
            Else
                imageStream = New MemoryStream
                ' The stream is rewound after encoding, so the PDF image reads the PNG from its
                ' start.
                image.Save(imageStream, System.Drawing.Imaging.ImageFormat.Png)
                imageStream.Position = 0
                AllImages.Add(KeyName, imageStream)
                Return imageStream
            End If
        End Function

        ''' <summary>
        ''' Closes every cached stream and empties the cache, so a later Generate call on the same
        ''' instance re-encodes its images.
        ''' </summary>
        Private Sub DisposeImages()
            If AllImages Is Nothing OrElse AllImages.Count = 0 Then
                Exit Sub
            End If
            For Each ImgStream As MemoryStream In AllImages.Values
                If Not ImgStream Is Nothing Then
                    ImgStream.Close()
                    ImgStream.Dispose()
                End If
            Next
            AllImages.Clear()
        End Sub

        ''' <summary>
        ''' Returns 0.18 by default and for the listed workflow report types, 0.22 for
        ''' ClientLicense, and 1 for ServerIsOffline.
        ''' </summary>
        Private Function GetLogoImageScale() As Single
            Dim LogoImageScale As Single = 0.18
            Select Case ReportType
                Case TypeOfPDFReport.OpenWorkflowStep,
                 TypeOfPDFReport.CloseWorkflowStep,
                 TypeOfPDFReport.ExcludeWorkflowStep,
                 TypeOfPDFReport.ResumeWorkflowStep,
                 TypeOfPDFReport.AddRunningWorkflowTask,
                 TypeOfPDFReport.ExcludeRunningWorkflowTask,
                 TypeOfPDFReport.ParallelWorkflowStepDecision,
                 TypeOfPDFReport.SelectBranchWorkflowStep,
                 TypeOfPDFReport.RemoveRunningWorkflow,
                 TypeOfPDFReport.WorkflowHistory
                    LogoImageScale = 0.18
                Case TypeOfPDFReport.ClientLicense
                    LogoImageScale = 0.22
                Case TypeOfPDFReport.ServerIsOffline
                    LogoImageScale = 1
            End Select
            Return LogoImageScale
        End Function

        ''' <summary>
        ''' Runs the subclass hook, then copies each Owner* value only into a Parent* field that is
        ''' still unset. A Nothing ParentObject leaves every field unset, so readers fall back to
        ''' their default values.
        ''' </summary>
        Private Sub SetCommonInfoFromParentObjectBase()
            If ParentObject Is Nothing Then
                Exit Sub
            End If
            SetCommonInfoFromParentObject()
            If Not _ParentTableId.HasValue Then
                _ParentTableId = OwnerTableId
            End If
            If Not _ParentRecordId.HasValue Then
                _ParentRecordId = OwnerRecordId
            End If
            If Not String.IsNullOrEmpty(OwnerName) AndAlso String.IsNullOrEmpty(_ParentObjectName) Then
                _ParentObjectName = SplitLongText(OwnerName)
            End If
            If Not String.IsNullOrEmpty(OwnerTypeName) AndAlso String.IsNullOrEmpty(_ParentObjectTypeName) Then
                _ParentObjectTypeName = OwnerTypeName
            End If
        End Sub

#End Region

    End Class

End Namespace
