' Wraps one workflow instance node as a grid row, exposing the properties that grid columns bind
' to and custom-drawing cells for some of them. Dates not later than MIN_DATE are treated as not
' set throughout. An empty Title marks the base record as deleted, which switches both its icon
' and its caption. PaintCell picks a column by its DataPropertyName, builds main and secondary
' text from the node, and hands drawing to WorkflowSearchResultItem's shared painters.
Imports GartaNia.Workflow.Common
Imports GartaNia.Fundamentals.Enums.Workflow
Imports GartaNia.Fundamentals
Imports GartaNia.Fundamentals.Model

Public Class InstanceSearchResultItem
  Public Sub New(ByVal workflowInstanceNode As GartaNia.Fundamentals.Model.Workflow.WorkflowInstanceNode)
    _WorkflowInstanceNode = workflowInstanceNode
  End Sub
  Private _WorkflowInstanceNode As Fundamentals.Model.Workflow.WorkflowInstanceNode
  Public ReadOnly Property WorkflowInstanceNode As Fundamentals.Model.Workflow.WorkflowInstanceNode
    Get
      Return _WorkflowInstanceNode
    End Get
  End Property

  Public ReadOnly Property State As Bitmap
    Get
      Return CommonMethods.EnumToImage24x24(_WorkflowInstanceNode.State)
    End Get
  End Property
  Public ReadOnly Property DisplayText As String
    Get
      ' The version is appended only once the instance has started, so name "Approve" with version
      ' 3 gives "Approve (3)", while an unstarted instance shows only the name.
      If _WorkflowInstanceNode.Started > MIN_DATE Then
        Return String.Format("{0} ({1})", _WorkflowInstanceNode.WorkflowName, _WorkflowInstanceNode.WorkflowVersion)
      Else
        Return _WorkflowInstanceNode.WorkflowName
      End If
    End Get
  End Property
  Public ReadOnly Property BaseObjectTypeImage As Bitmap
    Get
      If String.IsNullOrEmpty(_WorkflowInstanceNode.Title) Then
        Return My.Resources.Delete_24x24
      Else
        Return CommonMethods.EnumToImage24x24(WorkflowInstanceNode.TableId)
      End If
    End Get
  End Property
  Public ReadOnly Property BasedOn As String
    Get
      If String.IsNullOrEmpty(_WorkflowInstanceNode.Title) Then
        Return CommonMethods.EnumToLabel(_WorkflowInstanceNode.TableId) & " " & Label.GetLabel("@General_HasBeenDeleted")
      Else
        Return _WorkflowInstanceNode.Title
      End If
    End Get
  End Property

  ''' <summary>
  ''' Exposed as an OLE Automation date number, so the bound column holds a Double rather than text;
  ''' PaintCell draws the readable local time over it.
  ''' </summary>
  Public ReadOnly Property InitiatedTitle As Double
    Get
      Return _WorkflowInstanceNode.Initiated.ToOADate
    End Get
  End Property
  ''' <summary>
  ''' Both date titles use a fixed year-first format, and an unset date renders MIN_DATE itself
  ''' rather than an empty string.
  ''' </summary>
  Public ReadOnly Property [StartedTitle] As String
    Get
      If _WorkflowInstanceNode.Started > MIN_DATE Then
        Return _WorkflowInstanceNode.Started.ToString("yyyy-MM-dd HH:mm:ss")
      Else
        Return MIN_DATE.ToString("yyyy-MM-dd HH:mm:ss")
      End If
    End Get
  End Property
  Public ReadOnly Property CompletedTitle As String
    Get
      If _WorkflowInstanceNode.Completed > MIN_DATE Then
        Return _WorkflowInstanceNode.Completed.ToString("yyyy-MM-dd HH:mm:ss")
      Else
        Return MIN_DATE.ToString("yyyy-MM-dd HH:mm:ss")
      End If
    End Get
  End Property


  ''' <summary>
  ''' Read only by PaintCell as the second text of the BasedOn cell; Nothing when the node has no
  ''' record number.
  ''' </summary>
  Private ReadOnly Property BasedOnDescription As String
    Get
      If Not String.IsNullOrEmpty(_WorkflowInstanceNode.RecordNumber) Then
        Return Label.GetLabel("@General_NumberX", _WorkflowInstanceNode.RecordNumber)
      Else
        Return Nothing
      End If
    End Get
  End Property

  Public Sub PaintCell(dataGridViewX As DevComponents.DotNetBar.Controls.DataGridViewX, e As DataGridViewCellPaintingEventArgs)
    ' A negative RowIndex is the header row, which is left to default painting.
    If e.RowIndex >= 0 Then
      Dim foreColor As Color
      Dim backColor As Color
      If (e.State And DataGridViewElementStates.Selected) = DataGridViewElementStates.Selected Then
        foreColor = e.CellStyle.SelectionForeColor
        backColor = e.CellStyle.SelectionBackColor
      Else
        foreColor = e.CellStyle.ForeColor
        backColor = e.CellStyle.BackColor
      End If

      ' Columns are matched case-insensitively by lowercasing both the bound property name and
      ' each case literal.
      Dim dataPropertyName As String = dataGridViewX.Columns(e.ColumnIndex).DataPropertyName.ToLower()
      Dim handled As Boolean = True
      Select Case dataPropertyName.ToLower()
        Case "DisplayText".ToLower
          ' Instances with at least one event pass the flash icon as an extra argument to the
          ' shared painter.
          If WorkflowInstanceNode.EventCount > 0 Then
            WorkflowSearchResultItem.PaintCell(dataGridViewX, e, foreColor, backColor, DisplayText, WorkflowInstanceNode.WorkflowDescription, My.Resources.flash_16x16)
          Else
            WorkflowSearchResultItem.PaintCell(dataGridViewX, e, foreColor, backColor, DisplayText, WorkflowInstanceNode.WorkflowDescription)
          End If
        Case "BasedOn".ToLower
          If String.IsNullOrEmpty(_WorkflowInstanceNode.Title) Then
            foreColor = Color.Red
          End If
          WorkflowSearchResultItem.PaintCell(dataGridViewX, e, foreColor, backColor, BasedOn, BasedOnDescription)

        Case "InitiatedTitle".ToLower
          ' -3 selects the by-activity caption and -2 the on-event caption. Any other value is
          ' shown as the "By" label plus the initiator's display name, drawn through PaintCell1.
          If _WorkflowInstanceNode.InitiatedBy = -3 Then
            WorkflowSearchResultItem.PaintCell(dataGridViewX, e, foreColor, backColor, _WorkflowInstanceNode.Initiated.ToLocalTime.ToString(), Label.GetLabel("@Workflow_ByActivity"))
          ElseIf _WorkflowInstanceNode.InitiatedBy = -2 Then
            WorkflowSearchResultItem.PaintCell(dataGridViewX, e, foreColor, backColor, _WorkflowInstanceNode.Initiated.ToLocalTime.ToString(), Label.GetLabel("@General_OnEvent"))
          Else
            WorkflowSearchResultItem.PaintCell1(dataGridViewX, e, foreColor, backColor, _WorkflowInstanceNode.Initiated.ToLocalTime.ToString(), Label.GetLabel("@Search_By") & " " & _WorkflowInstanceNode.InitiatedBy_DisplayName, Nothing)
          End If
        ' Both columns draw the same combined text. For example, a start at 10:00:00 and a
        ' completion at 10:05:30 give the local start time followed by "/", then the completed
        ' time, then "(00:05:30)" from TimeSpan.ToString. With no start set, the first text is
        ' just "/".
        Case "CompletedTitle".ToLower, "StartedTitle".ToLower
          Dim startedCompletedString As String = Nothing
          Dim completed As String = Nothing
          Dim duration As String = Nothing
          If _WorkflowInstanceNode.Started > MIN_DATE Then
            startedCompletedString = _WorkflowInstanceNode.Started.ToLocalTime.ToString()
          End If
          If _WorkflowInstanceNode.Completed > MIN_DATE Then
            startedCompletedString += "/"
            completed = _WorkflowInstanceNode.Completed.ToLocalTime.ToString()
            duration = "(" & (WorkflowInstanceNode.Completed - WorkflowInstanceNode.Started).ToString & ")"
          End If
          WorkflowSearchResultItem.PaintCell(dataGridViewX, e, foreColor, backColor, startedCompletedString, completed, duration)
        Case Else
          handled = False
      End Select
      ' After custom drawing, the border is painted and Handled is set so the grid skips its
      ' default rendering. Unmatched columns leave handled False and paint normally.
      If handled Then
        e.Paint(e.ClipBounds, DataGridViewPaintParts.Border)
        e.Handled = True
      End If
    End If

  End Sub
End Class
