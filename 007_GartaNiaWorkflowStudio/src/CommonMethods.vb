' Maps workflow instance states and record table ids to the icons and localized captions the
' studio shows for them. Each overload is a single Select Case with no shared state. The 24x24 and
' 16x16 image overloads pick matching resources case for case, except where noted below. Label
' overloads resolve text through Label.GetLabel with the application's Provider, so their output
' depends on that provider.
Imports GartaNia.Fundamentals.Enums.Workflow
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals
Public Class CommonMethods
  ''' <summary>
  ''' Returns Nothing for All and for any state outside the listed cases. The Terminated case uses
  ''' the 16x16 error resource, the same bitmap the 16x16 overload returns.
  ''' </summary>
  Public Shared Function EnumToImage24x24(state As WorkflowInstanceState) As Bitmap
    Select Case state
      Case WorkflowInstanceState.NotStarted
        Return My.Resources.bullet_triangle_grey_plain_24x24
      Case WorkflowInstanceState.Running
        Return My.Resources.bullet_triangle_green_plain_24x24
      Case WorkflowInstanceState.Terminating
        Return My.Resources.Workflow_Stop_24x24
      Case WorkflowInstanceState.Completed
        Return My.Resources.Checkbox_24x24
      Case WorkflowInstanceState.Terminated
        Return My.Resources.ErrorProvider_16x16
      Case WorkflowInstanceState.[All]
        Return Nothing
    End Select
    ' Reached for any state value not matched above, so callers must accept a Nothing image.
    Return Nothing
  End Function
  Public Shared Function EnumToImage24x24(tableId As TableId) As Bitmap
    Select Case tableId
      Case TableId.Documents
        Return My.Resources.Document_24x24
      Case TableId.Folders
        Return My.Resources.FolderClosed_24x24
      Case TableId.Companies
        Return My.Resources.company_24x24
      Case TableId.Users
        Return My.Resources.User_24x24
      Case TableId.Forms
        Return My.Resources.Form_24x24
      Case TableId.TaskBoards
        Return My.Resources.TaskBoard_24x24
      ' All and any unlisted table fall here and get the gears icon, whereas the 16x16 overload
      ' returns Nothing for those same values.
      Case Else
        Return My.Resources.Gears_24x24
    End Select
  End Function

  Public Shared Function EnumToImage16x16(tableId As TableId) As Bitmap
    Select Case tableId
      Case TableId.Documents
        Return My.Resources.Document_16x16
      Case TableId.Folders
        Return My.Resources.FolderClosed_16x16
      Case TableId.Companies
        Return My.Resources.company_16x16
      Case TableId.Users
        Return My.Resources.User_16x16
      Case TableId.Forms
        Return My.Resources.Form_16x16
      Case TableId.TaskBoards
        Return My.Resources.TaskBoard_16x16
      ' All is listed separately but yields the same Nothing as Case Else, so a caller drawing
      ' this image must handle an empty result.
      Case TableId.All
        Return Nothing
      Case Else
        Return Nothing
    End Select
  End Function
  Public Shared Function EnumToImage16x16(state As WorkflowInstanceState) As Bitmap
    Select Case state
      Case WorkflowInstanceState.NotStarted
        Return My.Resources.bullet_triangle_grey_plain_16x16
      Case WorkflowInstanceState.Running
        Return My.Resources.bullet_triangle_green_plain_16x16
      Case WorkflowInstanceState.Terminating
        Return My.Resources.Workflow_Stop_16x16
      Case WorkflowInstanceState.Completed
        Return My.Resources.Checkbox_16x16
      Case WorkflowInstanceState.Terminated
        Return My.Resources.ErrorProvider_16x16
      Case Else
        Return Nothing
    End Select
  End Function
  ''' <summary>
  ''' Unlike the image overloads, All gets its own caption here; only values outside the listed
  ''' cases return Nothing.
  ''' </summary>
  Public Shared Function EnumToLabel(tableId As TableId) As String
    Select Case tableId
      Case TableId.Documents
        Return Label.GetLabel("@general_document", My.Application.Provider)
      Case TableId.Folders
        Return Label.GetLabel("@general_file", My.Application.Provider)
      Case TableId.Companies
        Return Label.GetLabel("@adressbook_company", My.Application.Provider)
      Case TableId.Users
        Return Label.GetLabel("@general_person", My.Application.Provider)
      Case TableId.Forms
        Return Label.GetLabel("@general_form", My.Application.Provider)
      Case TableId.TaskBoards
        Return Label.GetLabel("@Task_Task", My.Application.Provider)
      Case TableId.All
        Return Label.GetLabel("@General_All", My.Application.Provider)
      Case Else
        Return Nothing
    End Select
  End Function
  Public Shared Function EnumToLabel(state As WorkflowInstanceState) As String
    Select Case state
      Case WorkflowInstanceState.NotStarted
        Return Label.GetLabel("@General_NotStarted", My.Application.Provider)
      Case WorkflowInstanceState.Running
        Return Label.GetLabel("@General_Running", My.Application.Provider)
      Case WorkflowInstanceState.Terminating
        Return Label.GetLabel("@General_BeingAborted", My.Application.Provider)
      Case WorkflowInstanceState.Completed
        Return Label.GetLabel("@General_TaskCompleted", My.Application.Provider)
      Case WorkflowInstanceState.[All]
        Return Label.GetLabel("@General_All", My.Application.Provider)
      Case WorkflowInstanceState.Terminated
        Return Label.GetLabel("@general_terminated", My.Application.Provider)
      ' An unmatched state still goes through GetLabel with a literal sentence as the key, so this
      ' overload never returns Nothing from its own code, unlike the table-id version.
      Case Else
        Return Label.GetLabel("Enum label doesn't exist", My.Application.Provider)
    End Select
  End Function
End Class
