' Wraps one workflow model as a row object for a DataGridViewX and paints its text columns itself.
' The constructor snapshots the created, edited and published dates as OLE Automation numbers, and
' the read-only properties supply the bound column values and icons. The grid's cell-painting
' handler calls the instance PaintCell, which maps the column's DataPropertyName to one of the
' shared PaintCell overloads. Each overload fills the background, gets a line box from
' FillCoordsForTextCell and draws title and detail lines with TextRenderer. Old-format workflows
' get a composite icon, cached per table id in ImageDict, and a suffix on their description.
Imports DevComponents.DotNetBar
Imports GartaNia.Fundamentals
Imports DevComponents.DotNetBar.Controls
Imports GartaNia.Fundamentals.Ext


Public Class WorkflowSearchResultItem
    ''' <summary>
    ''' Used for both title and detail text in every shared painter whenever the row is selected,
    ''' overriding the cell style's selection fore color.
    ''' </summary>
    Protected Shared SELECTED_FOCUSED_TEXT_COLOR As Color = Color.White
    Protected Shared SELECTED_UNFOCUSED_TEXT_COLOR As Color = Color.Black

    Private _Workflow As GartaNia.Fundamentals.Model.Workflow.Workflow
    ''' <summary>
    ''' The three dates are kept as OA doubles, and 0 means the model's date was not later than
    ''' General.MIN_DATE. The values are fixed at construction, so later changes to the model's
    ''' dates are not reflected here.
    ''' </summary>
    Private _Created As Double = 0
    Private _LastEdited As Double = 0
    Private _Published As Double = 0
    Private _IsNewWorkfow As Boolean
    ''' <summary>
    ''' Per-instance cache of composite old-format icons keyed by table id. It is created on first
    ''' use by GetOldWorkflowImage.
    ''' </summary>
    Dim _ImageDict As Dictionary(Of Integer, Bitmap)

#Region "Properties"
    Public Sub New(workflow As GartaNia.Fundamentals.Model.Workflow.Workflow)
        _Workflow = workflow
        If _Workflow.Created > General.MIN_DATE Then _Created = _Workflow.Created.ToOADate
        If _Workflow.LastEdited > General.MIN_DATE Then _LastEdited = _Workflow.LastEdited.ToOADate
        If _Workflow.Published > General.MIN_DATE Then _Published = _Workflow.Published.ToOADate
        ' Copied once from the model. ItemImage and FormDescription read Workflow.IsNewWorkflow
        ' directly, so setting this property does not change the icon or description.
        IsNewWorkfow = workflow.IsNewWorkflow
    End Sub

    Public ReadOnly Property Workflow As Fundamentals.Model.Workflow.Workflow
        Get
            Return _Workflow
        End Get
    End Property

    ''' <summary>
    ''' Returns -1 as a sentinel when no workflow is held.
    ''' </summary>
    Public ReadOnly Property WorkflowId As Integer
        Get
            If _Workflow IsNot Nothing Then Return _Workflow.WorkflowId
            Return -1
        End Get
    End Property

    ''' <summary>
    ''' A new workflow gets the plain 24x24 table icon. An old one gets the cached icon with the
    ''' edited badge, so repeated reads return the same Bitmap instance.
    ''' </summary>
    Public ReadOnly Property ItemImage As Bitmap
        Get
            If Me.Workflow.IsNewWorkflow Then
                Return CommonMethods.EnumToImage24x24(Me.Workflow.TableId)
            End If
            Return GetOldWorkflowImage(Me.Workflow.TableId)
        End Get
    End Property

    ''' <summary>
    ''' A published workflow shows its name and version, e.g. "Invoice" and version 3 give "Invoice
    ''' (3)". Otherwise the localized "not published" label is used with the name as its argument.
    ''' Returns Nothing with no workflow.
    ''' </summary>
    Public ReadOnly Property Name As String
        Get
            If _Workflow IsNot Nothing Then
                If _Workflow.Published > Date.MinValue Then
                    Return String.Format("{0} ({1})", _Workflow.Name, _Workflow.PublishedVersion)
                Else
                    Return Label.GetLabel("@Workflow_XNotPublished", _Workflow.Name)
                End If
            End If
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property Permissions As String
        Get
            Return _Workflow.GetPermissionsString()
        End Get
    End Property

    ''' <summary>
    ''' Returns the Empty bitmap rather than Nothing when the flag is off, so the column always has
    ''' an image of the same 16x16 size.
    ''' </summary>
    Public ReadOnly Property EventManagerImage As Bitmap
        Get
            If _Workflow.AllowToUseInEventManager Then
                Return GartaNia.Client.Images.GetBitmap(Fundamentals.Enums.Images.Start, Fundamentals.Enums.ImageResolution.I16x16)
            End If
            Return GartaNia.Client.Images.GetBitmap(Fundamentals.Enums.Images.Empty, Fundamentals.Enums.ImageResolution.I16x16)
        End Get
    End Property

    Public ReadOnly Property ManualStartImage As Bitmap
        Get
            If _Workflow.AllowToStartManually Then
                Return GartaNia.Client.Images.GetBitmap(Fundamentals.Enums.Images.Start, Fundamentals.Enums.ImageResolution.I16x16)
            End If
            Return GartaNia.Client.Images.GetBitmap(Fundamentals.Enums.Images.Empty, Fundamentals.Enums.ImageResolution.I16x16)
        End Get
    End Property

    Public ReadOnly Property Created As Double
        Get
            Return _Created
        End Get
    End Property

    Public ReadOnly Property LastEdited As Double
        Get
            Return _LastEdited
        End Get
    End Property

    Public ReadOnly Property Published As Double
        Get
            Return _Published
        End Get
    End Property

    Public Property IsNewWorkfow As Boolean
        Get
            Return _IsNewWorkfow
        End Get
        Set
            _IsNewWorkfow = Value
        End Set
    End Property

    Private Property ImageDict As Dictionary(Of Integer, Bitmap)
        Get
            Return _ImageDict
        End Get
        Set(value As Dictionary(Of Integer, Bitmap))
            _ImageDict = value
        End Set
    End Property

#End Region


#Region "Methods"

    ''' <summary>
    ''' Skips header cells (RowIndex -1). Colors come from the cell style, with selection colors
    ''' when e.State has Selected. Columns it does not recognise are left to the grid's default
    ''' painting.
    ''' </summary>
    Public Sub PaintCell(dataGridViewX As DevComponents.DotNetBar.Controls.DataGridViewX, e As System.Windows.Forms.DataGridViewCellPaintingEventArgs)
        If e.RowIndex >= 0 Then
            Dim fcolor As Color = Color.Black
            Dim bcolor As Color = Color.White
            If (e.State And DataGridViewElementStates.Selected) = DataGridViewElementStates.Selected Then
                fcolor = e.CellStyle.SelectionForeColor
                bcolor = e.CellStyle.SelectionBackColor
            Else
                fcolor = e.CellStyle.ForeColor
                bcolor = e.CellStyle.BackColor
            End If

            ' Column names are compared lower-cased, so a DataPropertyName of "lastedited" still
            ' matches "LastEdited".
            Dim col As String = dataGridViewX.Columns().Item(e.ColumnIndex).DataPropertyName.ToLower()
            Dim processed As Boolean = True

            Select Case col.ToLower()
                Case "Name".ToLower()
                    ' Name cell: title is the display name, detail is the description, plus the
                    ' old-format suffix when applicable.
                    PaintCell(dataGridViewX, e, fcolor, bcolor, Name, FormDescription)
                Case "Permissions".ToLower()
                    PaintCell(dataGridViewX, e, fcolor, bcolor, Permissions)
                Case "Created".ToLower()
                    ' Values no later than one day after Date.MinValue count as unset and paint an
                    ' empty cell. Otherwise the local time is the title and the display name of
                    ' the person is the detail.
                    If _Workflow.Created_LocalTime > Date.MinValue.AddDays(1) Then
                        PaintCell(dataGridViewX, e, fcolor, bcolor, _Workflow.Created_LocalTime.ToString, _Workflow.CreatedBy_DisplayName)
                    Else
                        ' Empty text still runs the fill, so the cell is blanked rather than left
                        ' with stale pixels.
                        PaintCell(dataGridViewX, e, fcolor, bcolor, "")
                    End If
                Case "LastEdited".ToLower()
                    If _Workflow.LastEdited_LocalTime > Date.MinValue.AddDays(1) Then
                        PaintCell(dataGridViewX, e, fcolor, bcolor, _Workflow.LastEdited_LocalTime.ToString, _Workflow.LastEditedBy_DisplayName)
                    Else
                        PaintCell(dataGridViewX, e, fcolor, bcolor, "")
                    End If
                Case "Published".ToLower()
                    If _Workflow.Published_LocalTime > Date.MinValue.AddDays(1) Then
                        PaintCell(dataGridViewX, e, fcolor, bcolor, _Workflow.Published_LocalTime.ToString, _Workflow.PublishedBy_DisplayName)
                    Else
                        PaintCell(dataGridViewX, e, fcolor, bcolor, "")
                    End If
                Case Else
                    processed = False
            End Select

            ' The custom fill covered the whole CellBounds, so the border is painted again
            ' afterwards. Handled stops the grid from overpainting the cell with its default
            ' content.
            If processed = True Then
                e.Paint(e.ClipBounds, DataGridViewPaintParts.Border)
                e.Handled = True
            End If
        End If
    End Sub

#Region "Static Paint Members"

    ''' <summary>
    ''' Single-text cell. Text is DarkGray unless the row is selected, and fcolor is not consulted.
    ''' Selection here comes from the row's Selected flag, not from e.State.
    ''' </summary>
    Public Shared Sub PaintCell(dataGridView As DataGridViewX, e As DataGridViewCellPaintingEventArgs, fcolor As Color, bcolor As Color, text As String)
        Using backBrush As New SolidBrush(bcolor)
            e.Graphics.FillRectangle(backBrush, e.CellBounds)
        End Using

        ' The drawing box is three measured line heights tall, so wrapped text can show up to
        ' about three lines.
        Dim factor As Integer = 3
        Dim x, y, width, height As Integer
        FillCoordsForTextCell(e, x, y, width, height, text)

        Dim tc As Color
        If dataGridView.Rows(e.RowIndex).Selected Then
            tc = SELECTED_FOCUSED_TEXT_COLOR
        Else
            tc = Color.DarkGray
        End If

        Dim trimInfo As Integer = 0
        ' TrimPrompt gets the available width less the left padding and the cell height less the
        ' bottom padding, and returns the text shortened to fit before drawing.
        Dim trimmed As String = Gartania.StringHelperFunctionsFW.String.TrimPrompt(width - e.CellStyle.Padding.Left, e.CellStyle.Font, e.CellBounds.Height - e.CellStyle.Padding.Bottom, text, e.Graphics, trimInfo)
        TextRenderer.DrawText(e.Graphics, trimmed, e.CellStyle.Font, New Rectangle(x, y, width, height * factor), tc, TextFormatFlags.EndEllipsis Or TextFormatFlags.NoPrefix Or TextFormatFlags.WordBreak Or TextFormatFlags.PreserveGraphicsClipping)
    End Sub

    ''' <summary>
    ''' Draws a cell with
    ''' title 
    '''   [bitmap] details
    ''' </summary>
    ''' <param name="dataGridView"></param>
    ''' <param name="e"></param>
    ''' <param name="fcolor"></param>
    ''' <param name="bcolor"></param>
    ''' <param name="title"></param>
    ''' <param name="details"></param>
    ''' <param name="bitmap"></param>
    ''' <remarks></remarks>
    Public Shared Sub PaintCell(dataGridView As DataGridViewX, e As DataGridViewCellPaintingEventArgs, fcolor As Color, bcolor As Color, title As String, details As String, Optional bitmap As Bitmap = Nothing)
        ' Lays out a title line in fcolor and a wrapped DarkGray detail block below it. An
        ' optional bitmap sits in a column reserved at the right edge.
        Using backBrush As New SolidBrush(bcolor)
            e.Graphics.FillRectangle(backBrush, e.CellBounds)
        End Using

        ' The detail box is two title-line heights tall.
        Dim factor As Integer = 2
        Dim x, y, width, height As Integer
        ' Passing the bitmap makes FillCoordsForTextCell shrink width by bitmap.Width + 2, freeing
        ' room for the image.
        FillCoordsForTextCell(e, x, y, width, height, title, bitmap)

        Dim tc, tc2 As Color
        If dataGridView.Rows(e.RowIndex).Selected Then
            tc = SELECTED_FOCUSED_TEXT_COLOR
            tc2 = SELECTED_FOCUSED_TEXT_COLOR
        Else
            tc = fcolor
            tc2 = Color.DarkGray
        End If

        'Draw Title
        TextRenderer.DrawText(e.Graphics, title, e.CellStyle.Font, New Rectangle(x, y, width, height), tc, TextFormatFlags.EndEllipsis Or TextFormatFlags.NoPrefix Or TextFormatFlags.PreserveGraphicsClipping)

        'Draw Detail
        Dim titleHeight As Integer = height
        ' Height left for details below the title. For example, a cell height of 60, a line height
        ' of 20 and a bottom padding of 2 give 38, which is the limit TrimPrompt trims to.
        Dim areaHeight As Integer = (e.CellBounds.Height - titleHeight) - e.CellStyle.Padding.Bottom

        Dim trimInfo As Integer = 0
        Dim trimmed As String = Gartania.StringHelperFunctionsFW.String.TrimPrompt(width - e.CellStyle.Padding.Left, e.CellStyle.Font, areaHeight, details, e.Graphics, trimInfo)
        ' Details start one pixel above the end of the title box, tightening the gap between the
        ' two lines.
        TextRenderer.DrawText(e.Graphics, trimmed, e.CellStyle.Font, New Rectangle(x, y + height - 1, width, height * factor), tc2, TextFormatFlags.EndEllipsis Or TextFormatFlags.NoPrefix Or TextFormatFlags.WordBreak Or TextFormatFlags.PreserveGraphicsClipping)

        If Not bitmap Is Nothing Then
            'Draw Bitmap
            Dim top As Integer
            Dim margin As Integer = 2
            ' The image is drawn at its natural size, 2px below the top padding. For example, a
            ' 200px cell with padding 4/4 and a 16px bitmap gives width 174, so the image spans
            ' x+175 to x+191, inside the 18px reserved.
            top = e.CellBounds.Top + e.CellStyle.Padding.Top + margin
            e.Graphics.DrawImage(bitmap, New Rectangle(x + width + 1, top, bitmap.Width, bitmap.Height))
        End If
    End Sub

#Region "Not-Tested code"
    ''' <summary>
    ''' Same layout as the bitmap overload above, except details are drawn untrimmed and cut off
    ''' only by EndEllipsis and the box height.
    ''' </summary>
    Public Shared Sub PaintCell1(dataGridView As DataGridViewX, e As DataGridViewCellPaintingEventArgs, fcolor As Color, bcolor As Color, title As String, details As String, Optional bitmap As Bitmap = Nothing)
        Using backBrush As New SolidBrush(bcolor)
            e.Graphics.FillRectangle(backBrush, e.CellBounds)
        End Using

        Dim factor As Integer = 2
        Dim x, y, width, height As Integer
        FillCoordsForTextCell(e, x, y, width, height, title, bitmap)

        Dim tc, tc2 As Color
        If dataGridView.Rows(e.RowIndex).Selected Then
            tc = SELECTED_FOCUSED_TEXT_COLOR
            tc2 = SELECTED_FOCUSED_TEXT_COLOR
        Else
            tc = fcolor
            tc2 = Color.DarkGray
        End If

        'Draw Title
        TextRenderer.DrawText(e.Graphics, title, e.CellStyle.Font, New Rectangle(x, y, width, height), tc, TextFormatFlags.EndEllipsis Or TextFormatFlags.NoPrefix Or TextFormatFlags.PreserveGraphicsClipping)

        'Draw Detail
        Dim titleHeight As Integer = height
        Dim areaHeight As Integer = (e.CellBounds.Height - titleHeight) - e.CellStyle.Padding.Bottom
        TextRenderer.DrawText(e.Graphics, details, e.CellStyle.Font, New Rectangle(x, y + height - 1, width, height * factor), tc2, TextFormatFlags.EndEllipsis Or TextFormatFlags.NoPrefix Or TextFormatFlags.WordBreak Or TextFormatFlags.PreserveGraphicsClipping)

        If Not bitmap Is Nothing Then
            'Draw Bitmap
            Dim top As Integer
            Dim margin As Integer = 2
            top = e.CellBounds.Top + e.CellStyle.Padding.Top + margin
            e.Graphics.DrawImage(bitmap, New Rectangle(x + width + 1, top, bitmap.Width, bitmap.Height))
        End If
    End Sub

#End Region


    ''' <summary>
    ''' Draws a cell with
    ''' Title
    ''' Detail 1
    ''' Detail 2
    ''' </summary>
    ''' <param name="dataGridView"></param>
    ''' <param name="e"></param>
    ''' <param name="fcolor"></param>
    ''' <param name="bcolor"></param>
    ''' <param name="title"></param>
    ''' <param name="details1"></param>
    ''' <param name="details2"></param>
    ''' <remarks></remarks>
    Public Shared Sub PaintCell(dataGridView As DataGridViewX, e As DataGridViewCellPaintingEventArgs, fcolor As Color, bcolor As Color, title As String, details1 As String, details2 As String)
        ' Three stacked lines: title in fcolor, then details1 and details2, each one measured line
        ' height tall in DarkGray. Nothing is trimmed beforehand.
        Using backBrush As New SolidBrush(bcolor)
            e.Graphics.FillRectangle(backBrush, e.CellBounds)
        End Using

        Dim x, y, width, height As Integer
        FillCoordsForTextCell(e, x, y, width, height, title)

        Dim tc, tc2 As Color
        If dataGridView.Rows(e.RowIndex).Selected Then
            tc = SELECTED_FOCUSED_TEXT_COLOR
            tc2 = SELECTED_FOCUSED_TEXT_COLOR
        Else
            tc = fcolor
            tc2 = Color.DarkGray
        End If

        'Draw Title
        TextRenderer.DrawText(e.Graphics, title, e.CellStyle.Font, New Rectangle(x, y, width, height), tc, TextFormatFlags.EndEllipsis Or TextFormatFlags.NoPrefix Or TextFormatFlags.PreserveGraphicsClipping)

        'Draw Detail 1
        TextRenderer.DrawText(e.Graphics, details1, e.CellStyle.Font, New Rectangle(x, y + height - 1, width, height), tc2, TextFormatFlags.EndEllipsis Or TextFormatFlags.NoPrefix Or TextFormatFlags.WordBreak Or TextFormatFlags.PreserveGraphicsClipping)

        'Draw Detail 2
        TextRenderer.DrawText(e.Graphics, details2, e.CellStyle.Font, New Rectangle(x, y + (2 * height) - 1, width, height), tc2, TextFormatFlags.EndEllipsis Or TextFormatFlags.NoPrefix Or TextFormatFlags.WordBreak Or TextFormatFlags.PreserveGraphicsClipping)

    End Sub

    ''' <summary>
    ''' Computes the padded content box of the cell. The returned height is one line of the given
    ''' text plus top and bottom padding, and callers use it as their line pitch. For example, font
    ''' height 15 and padding 2/2 give 19.
    ''' </summary>
    Public Shared Sub FillCoordsForTextCell(e As DataGridViewCellPaintingEventArgs, ByRef x As Integer, ByRef y As Integer, ByRef width As Integer, ByRef height As Integer, text As String, Optional bitmap As Bitmap = Nothing)
        ' Only the height of this measurement is used, and the text is measured as a single
        ' unwrapped line.
        Dim titleSize As Size = TextRenderer.MeasureText(e.Graphics, text, e.CellStyle.Font)

        x = e.CellBounds.Left + e.CellStyle.Padding.Left
        y = e.CellBounds.Top + e.CellStyle.Padding.Top
        width = e.CellBounds.Width - (e.CellStyle.Padding.Left + e.CellStyle.Padding.Right)
        height = titleSize.Height + (e.CellStyle.Padding.Top + e.CellStyle.Padding.Bottom)
        ' Reserves the bitmap width plus a 2px gap at the right. The painting code places the
        ' image at x + width + 1.
        If Not bitmap Is Nothing Then width = width - (bitmap.Width + 2)
    End Sub
#End Region

#Region "old format"
    ''' <summary>
    ''' Old-format workflows get the localized old-workflow label appended to their description.
    ''' </summary>
    Private Function FormDescription() As String
        If Me.Workflow.IsNewWorkflow Then Return Me.Workflow.Description
        Return String.Concat(Me.Workflow.Description, Label.GetLabel("@WF_OldWorkflow"))
    End Function
    Private Function GetOldWorkflowImage(tableId As Fundamentals.Enums.TableId) As Bitmap
        ' The cache is created lazily on first use.
        If Me.ImageDict Is Nothing Then Me.ImageDict = New Dictionary(Of Integer, Bitmap)
        If Me.ImageDict.ContainsKey(tableId) Then
            Return Me.ImageDict(tableId)
        Else
            Dim wfImage As Bitmap
            ' The Edited resource is shrunk to 12x12 and merged onto the bottom-right corner of
            ' the 24x24 table icon. The Using blocks dispose both intermediate images once the
            ' composite exists.
            Using editedResource As Image = My.Resources.Edited
                Using editedImage As Image = GartaNia.ImageHelperFunctions.Image.ResizeImage(editedResource, New Size(12, 12))
                    wfImage = CType(Fundamentals.Model.Icon.Icon.CombineTwoImages(CommonMethods.EnumToImage24x24(tableId), editedImage, False, Fundamentals.Model.Icon.Icon.CornersOfImage.BottomRight), Bitmap)
                End Using
            End Using
            ' The composite is cached per instance and returned shared, so callers must not
            ' dispose it. Another item with the same table id builds its own copy.
            Me.ImageDict.Add(tableId, wfImage)
            Return wfImage
        End If
    End Function

#End Region

#End Region

End Class
