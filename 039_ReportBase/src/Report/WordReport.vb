' Produces a landscape Word document that lists conversation entries in a three-column table of
' edit time, editor name and body text, and saves it into a given folder, by default as PDF. The
' constructor stores the provider, the entries and the parent object and computes the report name,
' which later feeds the cached ReportFileName. GenerateReport calls GetWordReport, which sets up
' the page, writes the page header through SetHeader, adds a page-number footer and then fills the
' body table. Each of these methods logs exceptions through LogException instead of rethrowing, so
' callers get an empty path or a partly built document rather than an error.
Imports Aspose.Words
Imports Aspose.Words.Saving
Imports Aspose.Words.Tables
Imports GartaNia.Fundamentals
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Functions
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Log
Imports GartaNia.Fundamentals.Model.ConversationV2
Imports System.Drawing
Imports StringFunctions = Gartania.StringHelperFunctions.String

Namespace Report

Public Class WordReport

  Inherits ReportBase

#Region "private constants"

  Private Const REPORT_DOCX_EXTENCION As String = ".docx"
  Private Const REPORT_HTML_EXTENCION As String = ".html"
  Private Const REPORT_PDF_EXTENCION As String = ".pdf"

  ''' <summary>
  ''' Widths are in points and are shared by the heading row in SetHeader and the body rows, so the
  ''' column titles line up over the entry columns; together they span 560 points.
  ''' </summary>
  Private Const MAINTABLE_COLUMN_0_DATE_WIDTH As Integer = 120
  Private Const MAINTABLE_COLUMN_1_SENDER_WIDTH As Integer = 120
  Private Const MAINTABLE_COLUMN_2_TEXT_WIDTH As Integer = 320

  ''' <summary>
  ''' With the 42-point logo cell, the header row spans 744 points.
  ''' </summary>
  Private Const HEADERTABLE_2ND_COLUMNTEXT_WIDTH As Integer = 702
  Private Const HEADERTABLE_BOTTOMBLUELINE_THICKNESS As Integer = 3

  Private Const TABLE_BORDER_THICKNESS As Double = 0.25

#End Region

#Region "private variables"

  Private _Entries As GartaNiaObjectList(Of Conversation)
  ''' <summary>
  ''' This stays at its default here; the SaveFormat getter reports Pdf while the value is Unknown,
  ''' and that format drives both the file extension and the save call.
  ''' </summary>
  Private _SaveFormat As SaveFormat = Nothing
  Private _ReportFileName As String = String.Empty
  Private _Provider As Provider = Nothing
  Private _Header As String
  Private _ReportName As String = String.Empty

#End Region


#Region "private properties"

  Private ReadOnly Property Entries As GartaNiaObjectList(Of Conversation)
    Get
      Return _Entries
    End Get
  End Property

  Private ReadOnly Property SaveFormat As SaveFormat
    Get
      If (_SaveFormat = SaveFormat.Unknown AndAlso _SaveFormat = SaveFormat.Unknown) Then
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

#End Region

#Region "protected properties"

  Protected Overrides ReadOnly Property ReportFileName As String
    Get
      ' The name is computed on first read and cached, so later reads return the same value.
      If String.IsNullOrEmpty(_ReportFileName) Then
        Dim downloadName As String = String.Empty
        Dim fileNameTransformed As String = String.Empty
        If Not String.IsNullOrEmpty(downloadName) Then
          fileNameTransformed = downloadName
        Else
          fileNameTransformed = ReportName
        End If

        ' The extension follows SaveFormat: Pdf gives .pdf, Docx gives .docx, Html gives .html,
        ' and any other format leaves the name without an extension.
        Dim ext As String = String.Empty
        Select Case SaveFormat
        Case SaveFormat.Pdf
          ext = REPORT_PDF_EXTENCION
          Exit Select
        Case SaveFormat.Docx


          ext = REPORT_DOCX_EXTENCION
          Exit Select
        Case SaveFormat.Html


          ext = REPORT_HTML_EXTENCION
          Exit Select
        End Select

        ' Only the base name goes through FixFileName; the extension is appended afterwards, so
        ' its dot is not touched by that cleaning.
        _ReportFileName = StringFunctions.FixFileName(fileNameTransformed, True) & ext
      End If
      Return _ReportFileName
    End Get
  End Property

  Protected Overrides ReadOnly Property LogoImage As System.Drawing.Image
    Get
      Return My.Resources.GartaNia_128x128
    End Get
  End Property

  Protected Overrides ReadOnly Property Provider As Provider
    Get
      Return _Provider
    End Get
  End Property

  Protected Overrides ReadOnly Property Header As String
    Get
      ' The header text is built once and cached. It holds the formatted title with the parent
      ' object's type name, then, on new lines, the object name (or NO_NAME) and the document
      ' number when GetObjectNumber returns one. Unlike SetReportName, it is not run through
      ' FixFileName, so it keeps its line breaks for the header cell.
      If String.IsNullOrEmpty(_Header) Then
        _Header = String.Format(Label.GetLabel("@General_ConversationForX"), ParentObjectTypeName)
        Dim objectName As String
        If Not String.IsNullOrEmpty(ParentObjectName) Then
          objectName = ParentObjectName
        Else
          objectName = NO_NAME
        End If

        If Not String.IsNullOrEmpty(objectName) Then
          _Header += vbNewLine + objectName
        End If
        Dim docNumber As String = GetObjectNumber(ParentObject, ParentParentFile)
        If Not String.IsNullOrEmpty(docNumber) Then
          _Header += vbNewLine + docNumber
        End If
      End If
      Return _Header
    End Get
  End Property

  Protected Overrides Sub SetCommonInfoFromParentObject()
    ' Without a parent object, the owner fields are left as they are.
    If (ParentObject IsNot Nothing) Then
      GartaNiaObjectHelper.ObjectDataGetCommonInfo(Provider, ParentObject, OwnerName, OwnerTableId, OwnerRecordId, OwnerTypeName)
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

  Protected Overrides ReadOnly Property TableColumns As List(Of String)
    Get
      Throw New NotImplementedException
    End Get
  End Property

  Protected Overrides ReadOnly Property TableColumnWidths As List(Of Integer)
    Get
      Throw New NotImplementedException
    End Get
  End Property

  Protected Overrides ReadOnly Property ReportType As TypeOfPDFReport
    Get
      Throw New NotImplementedException
    End Get
  End Property

#End Region

#Region "constructor & destructors"

  Public Sub New(ByVal provider As Provider, ByVal entries As GartaNiaObjectList(Of Conversation), ByVal parentObject As GartaNiaObject)
    ' ParentObject has to be set before SetReportName, which reads ParentObjectTypeName and
    ' ParentObjectName.
    MyBase.ParentObject = parentObject
    _Provider = provider
    _Entries = entries
    MyBase.ParentObject = parentObject
    SetReportName()
  End Sub

#End Region

#Region "protected methods"

  '  Report specific - check if there is enough data to generate it
  Protected Overrides Function CheckItems() As Boolean

    Throw New NotImplementedException
  End Function

  Protected Overrides Sub FillPDFTable(table As Aspose.Pdf.Table)
    Throw New NotImplementedException

  End Sub

#End Region

#Region "public functions"

  ''' <summary>
  ''' Returns the full path of the saved file, or an empty string when there are no entries or
  ''' GetWordReport yields Nothing. saveOutputParameters is ByRef and receives the result of Save;
  ''' it stays as passed in when nothing is saved.
  ''' </summary>
  Public Function GenerateReport(ByVal temporaryFolder As String, ByRef saveOutputParameters As SaveOutputParameters) As String
    Dim fileFullPath As String = String.Empty
    Try
      If Entries Is Nothing OrElse Entries.Count = 0 Then
        Return fileFullPath
      End If
      Dim wordDocument As Aspose.Words.Document = GetWordReport()
      If wordDocument IsNot Nothing Then
        ' The file name is limited to 160 minus the folder path's length. For example, a
        ' 40-character folder passes 120 as the limit, which keeps the combined path near 160
        ' characters.
        fileFullPath = IO.Path.Combine(temporaryFolder, StringFunctions.CutLongFileName(ReportFileName, 160 - temporaryFolder.Length))
        saveOutputParameters = wordDocument.Save(fileFullPath, SaveFormat)
      End If
    Catch ex As Exception
      ' On any failure, including a Nothing folder whose Length is read above, the exception is
      ' logged and the path computed so far is returned; that path is empty if the failure came
      ' before it was built.
      Dim msg As String = $"Debug exception 124355 - DEV says:  FileFullPath - {fileFullPath} in GenerateReport ..\\ReportBase\WordReport.vb" & vbNewLine & ex.ToString()
      LogException.MultipleLog(Provider, "124355_GenerateReport", msg, ExceptionType.Exception, True, 1)
    End Try
    Return fileFullPath
  End Function

  ''' <summary>
  ''' Returns the built document, or Nothing if creating it failed; a later failure is logged and
  ''' the partly built document is still returned.
  ''' </summary>
  Private Function GetWordReport() As Aspose.Words.Document
    Dim wordDocument As Aspose.Words.Document = Nothing
    Dim wordDocBuilder As DocumentBuilder = Nothing

    Try


      '   Setup LandScape orientation '

      ' Set Margin's ( Its in Inches )
      ' Left and Right are 0.5 inch each and Top and bottom are 0.2 inch each.
      ' Here the column width is expressed in Points in word where in PDF this is mentioned in % ..

      ' Create the new Word document.
      wordDocument = New Aspose.Words.Document()
      wordDocBuilder = New DocumentBuilder(wordDocument)
      ' Settings on wordDocBuilder.PageSetup apply to the current section; 0.2 inch converts to
      ' 14.4 points and 0.5 inch to 36 points.
      wordDocBuilder.PageSetup.Orientation = Orientation.Landscape
      wordDocBuilder.PageSetup.TopMargin = Aspose.Words.ConvertUtil.InchToPoint(0.2)
      wordDocBuilder.PageSetup.BottomMargin = Aspose.Words.ConvertUtil.InchToPoint(0.2)
      wordDocBuilder.PageSetup.LeftMargin = Aspose.Words.ConvertUtil.InchToPoint(0.5)
      wordDocBuilder.PageSetup.RightMargin = Aspose.Words.ConvertUtil.InchToPoint(0.5)
      wordDocBuilder.PageSetup.HeaderDistance = Aspose.Words.ConvertUtil.InchToPoint(0.2)
      wordDocBuilder.PageSetup.FooterDistance = Aspose.Words.ConvertUtil.InchToPoint(0.2)

      ' This is the same section's PageSetup, so the header distance of 20 points and the later
      ' footer distance of 10 points replace the 14.4 points set above.
      Dim pageSetup As PageSetup = wordDocBuilder.CurrentSection.PageSetup
      ' The first page uses the same primary header, so the logo, title and column headings repeat
      ' on every page.
      pageSetup.DifferentFirstPageHeaderFooter = False
      pageSetup.HeaderDistance = 20
      wordDocBuilder.MoveToHeaderFooter(HeaderFooterType.HeaderPrimary)
      wordDocBuilder.ParagraphFormat.Alignment = Aspose.Words.ParagraphAlignment.Left
      ' SetHeader writes into the primary header story because the builder was just moved there,
      ' and it leaves the builder's font bold and dark blue.
      SetHeader(wordDocBuilder)

      '   Footer '
      pageSetup.FooterDistance = 10
      wordDocBuilder.MoveToHeaderFooter(HeaderFooterType.FooterPrimary)
      wordDocBuilder.Font.Name = "Segoe UI"
      wordDocBuilder.Font.Size = 10
      wordDocBuilder.Font.Color = Color.Navy
      ' Font settings persist in the builder, so bold has to be switched off here after SetHeader
      ' turned it on.
      wordDocBuilder.Font.Bold = False

      wordDocBuilder.CurrentParagraph.ParagraphFormat.Alignment = ParagraphAlignment.Center

      ' The PAGE field shows the current page number, centred in each page's footer.
      wordDocBuilder.InsertField("PAGE", "")

      ' Moving back to the body of the first section puts the entries table into the document text
      ' rather than the footer.
      wordDocBuilder.MoveToSection(0)

      ' Write the Table content here '

      Dim entriesTable As Table = wordDocBuilder.StartTable()

      ' CellFormat settings carry over to each following InsertCell, so these top and bottom
      ' borders apply to every cell of the table.
      wordDocBuilder.CellFormat.Borders.Top.LineStyle = LineStyle.Single
      wordDocBuilder.CellFormat.Borders.Top.Color = TableBorderRegularColor
      wordDocBuilder.CellFormat.Borders.Bottom.LineStyle = LineStyle.Single
      wordDocBuilder.CellFormat.Borders.Bottom.Color = TableBorderRegularColor

      wordDocBuilder.Font.Color = System.Drawing.Color.Black

      ' counter tracks the position in Entries, including Nothing entries, which are skipped
      ' without a row. isLastLine is True when counter equals Entries.Count - 1, for example at
      ' counter 2 for the third of three entries.
      Dim counter As Integer = 0
      For Each entry As Conversation In Entries
        Dim isLastLine As Boolean
        If entry Is Nothing Then
          counter += 1
          Continue For
        Else
          isLastLine = (counter = Entries.Count - 1)
        End If

        wordDocBuilder.InsertCell()
        ' Only the first cell gets a left border and only the third gets a right border, so each
        ' row is boxed without vertical lines between its columns.
        wordDocBuilder.CellFormat.Borders.Left.LineStyle = LineStyle.Single
        wordDocBuilder.CellFormat.Borders.Left.Color = TableBorderRegularColor
        wordDocBuilder.CellFormat.Borders.Right.LineStyle = LineStyle.None
        If isLastLine Then
          wordDocBuilder.CellFormat.Borders.Bottom.LineStyle = LineStyle.Single
          wordDocBuilder.CellFormat.Borders.Bottom.Color = TableBorderRegularColor
        End If

        wordDocBuilder.CellFormat.Width = MAINTABLE_COLUMN_0_DATE_WIDTH
        ' The edit time is written with DateTime.ToString, so its format follows the current
        ' culture.
        wordDocBuilder.Write(entry.LastEdited_LocalTime.ToString())

        wordDocBuilder.InsertCell()
        wordDocBuilder.CellFormat.Borders.Left.LineStyle = LineStyle.None
        wordDocBuilder.CellFormat.Borders.Right.LineStyle = LineStyle.None
        wordDocBuilder.CellFormat.Width = MAINTABLE_COLUMN_1_SENDER_WIDTH
        wordDocBuilder.Write(entry.LastEditedBy_DisplayName)

        wordDocBuilder.InsertCell()
        wordDocBuilder.CellFormat.Borders.Left.LineStyle = LineStyle.None
        wordDocBuilder.CellFormat.Borders.Right.LineStyle = LineStyle.Single
        wordDocBuilder.CellFormat.Borders.Right.Color = TableBorderRegularColor
        wordDocBuilder.CellFormat.Width = MAINTABLE_COLUMN_2_TEXT_WIDTH
        wordDocBuilder.Write(entry.Body)
        wordDocBuilder.EndRow()

        counter += 1
      Next
      wordDocBuilder.EndTable()
      ' The table style is applied after the rows exist and adds row banding; the borders set on
      ' the cells remain as direct formatting on top of it.
      entriesTable.StyleIdentifier = StyleIdentifier.MediumList2Accent1
      entriesTable.StyleOptions = TableStyleOptions.RowBands

    Catch ex As Exception
      Dim msg As String = "Debug exception 124355 in GetWordReport ..\\ReportBase\WordReport.vb" & vbNewLine & ex.ToString()
      LogException.MultipleLog(Provider, "124355_GetWordReport", msg, ExceptionType.Exception, True, 1)
    End Try
    Return wordDocument
  End Function

  ''' <summary>
  ''' Writes the page header content at the builder's current position. It consists of a two-cell
  ''' table with the logo and the Header text above a thick dark-blue line, the printed-by line
  ''' between blank lines, and a bold row of column headings. Failures are logged, and the header
  ''' may then be left partly written.
  ''' </summary>
  Private Sub SetHeader(ByVal wordDocBuilder As DocumentBuilder)
    Try

      wordDocBuilder.Font.Name = "Segoe UI"
      wordDocBuilder.Font.Size = 10
      wordDocBuilder.Font.Color = Color.Navy
      wordDocBuilder.StartTable()
      wordDocBuilder.InsertCell()


      '   Set Cell padding ( Data from the edge of the cell )
      wordDocBuilder.CellFormat.Width = 42
      wordDocBuilder.CellFormat.LeftPadding = 5
      wordDocBuilder.CellFormat.RightPadding = 5
      wordDocBuilder.CellFormat.TopPadding = 5
      wordDocBuilder.CellFormat.BottomPadding = 5
      wordDocBuilder.CellFormat.FitText = False
      wordDocBuilder.CellFormat.WrapText = True
      wordDocBuilder.CellFormat.VerticalAlignment = CellVerticalAlignment.Center
      ' The 3-point dark-blue bottom border under both cells forms the line below the logo and
      ' title. The left, top and right borders removed here stay removed for the second cell.
      wordDocBuilder.CellFormat.Borders.Bottom.LineWidth = HEADERTABLE_BOTTOMBLUELINE_THICKNESS
      wordDocBuilder.CellFormat.Borders.Bottom.LineStyle = LineStyle.Single
      wordDocBuilder.CellFormat.Borders.Bottom.Color = Color.DarkBlue
      wordDocBuilder.CellFormat.Borders.Left.LineStyle = LineStyle.None
      wordDocBuilder.CellFormat.Borders.Top.LineStyle = LineStyle.None
      wordDocBuilder.CellFormat.Borders.Right.LineStyle = LineStyle.None

      ' The logo is drawn at 32 by 32 points inside the 42-point cell, which leaves room for the
      ' 5-point padding on each side.
      If Not LogoImage Is Nothing Then
        wordDocBuilder.InsertImage(LogoImage, 32, 32)
      End If

      wordDocBuilder.InsertCell()
      wordDocBuilder.CellFormat.Width = HEADERTABLE_2ND_COLUMNTEXT_WIDTH
      wordDocBuilder.CellFormat.LeftPadding = 5
      wordDocBuilder.CellFormat.RightPadding = 5
      wordDocBuilder.CellFormat.TopPadding = 5
      wordDocBuilder.CellFormat.BottomPadding = 5
      wordDocBuilder.CellFormat.FitText = False
      wordDocBuilder.CellFormat.WrapText = True
      wordDocBuilder.CellFormat.Borders.Bottom.LineWidth = HEADERTABLE_BOTTOMBLUELINE_THICKNESS
      wordDocBuilder.CellFormat.Borders.Bottom.LineStyle = LineStyle.Single
      wordDocBuilder.CellFormat.Borders.Bottom.Color = Color.DarkBlue

      ' Header can hold several lines (title, object name, document number), and all of them go
      ' into this one wrapping cell.
      Dim rowText As String = Header
      If Not String.IsNullOrEmpty(rowText) Then
        wordDocBuilder.Write(rowText)
      End If

      wordDocBuilder.EndRow()
      wordDocBuilder.EndTable()
      wordDocBuilder.Writeln("")

      Dim printedBy As String = MyBase.PrintedByString
      If Not String.IsNullOrEmpty(printedBy) Then
        wordDocBuilder.Writeln(printedBy)
      End If

      wordDocBuilder.Writeln("")

      wordDocBuilder.Font.Bold = True
      wordDocBuilder.Font.Color = Color.DarkBlue

      ' This heading row uses the same three widths and border pattern as the rows in
      ' GetWordReport, so it sits directly above the entry columns on every page.
      Dim headerTable As Table = wordDocBuilder.StartTable()
      headerTable.SetBorders(LineStyle.Single, TABLE_BORDER_THICKNESS, Color.Black)
      wordDocBuilder.CellFormat.FitText = False
      wordDocBuilder.CellFormat.WrapText = True
      wordDocBuilder.CellFormat.Borders.Top.LineStyle = LineStyle.Single
      wordDocBuilder.CellFormat.Borders.Top.Color = TableBorderRegularColor
      wordDocBuilder.CellFormat.Borders.Top.LineWidth = TABLE_BORDER_THICKNESS
      wordDocBuilder.CellFormat.Borders.Bottom.LineStyle = LineStyle.Single
      wordDocBuilder.CellFormat.Borders.Bottom.Color = TableBorderRegularColor
      wordDocBuilder.CellFormat.Borders.Bottom.LineWidth = TABLE_BORDER_THICKNESS
      wordDocBuilder.InsertCell()
      wordDocBuilder.CellFormat.Borders.Left.LineStyle = LineStyle.Single
      wordDocBuilder.CellFormat.Borders.Left.Color = TableBorderRegularColor
      wordDocBuilder.CellFormat.Borders.Right.LineStyle = LineStyle.None
      wordDocBuilder.CellFormat.Width = MAINTABLE_COLUMN_0_DATE_WIDTH
      wordDocBuilder.Write(Label.GetLabel("@General_Date"))

      wordDocBuilder.InsertCell()
      wordDocBuilder.CellFormat.Borders.Left.LineStyle = LineStyle.None
      wordDocBuilder.CellFormat.Borders.Right.LineStyle = LineStyle.None
      wordDocBuilder.CellFormat.Width = MAINTABLE_COLUMN_1_SENDER_WIDTH
      wordDocBuilder.Write(Label.GetLabel("@MailList_Sender"))

      wordDocBuilder.InsertCell()
      wordDocBuilder.CellFormat.Borders.Left.LineStyle = LineStyle.None
      wordDocBuilder.CellFormat.Borders.Right.LineStyle = LineStyle.Single
      wordDocBuilder.CellFormat.Borders.Right.Color = TableBorderRegularColor
      wordDocBuilder.CellFormat.Width = MAINTABLE_COLUMN_2_TEXT_WIDTH
      wordDocBuilder.Write(Label.GetLabel("@Note_Text"))

      wordDocBuilder.EndRow()
      wordDocBuilder.EndTable()

    Catch ex As Exception
      Dim msg As String = "Debug exception 124355 in SetHeader ..\\ReportBase\WordReport.vb" & vbNewLine & ex.ToString()
      LogException.MultipleLog(Provider, "124355_SetHeader", msg, ExceptionType.Exception, True, 1)
    End Try
  End Sub

  ''' <summary>
  ''' Builds the report name from the same title and object name as Header, but without the document
  ''' number. The name is cleaned with FixFileName so it can serve as the base for ReportFileName.
  ''' </summary>
  Private Sub SetReportName()
    _ReportName = String.Format(Label.GetLabel("@General_ConversationForX"), ParentObjectTypeName)
    Dim objectName As String
    If Not String.IsNullOrEmpty(ParentObjectName) Then
      objectName = ParentObjectName
    Else
      objectName = NO_NAME
    End If

    If Not String.IsNullOrEmpty(objectName) Then
      _ReportName += vbNewLine + objectName
    End If

    _ReportName = StringFunctions.FixFileName(_ReportName, True)
  End Sub

#End Region

End Class

End Namespace
