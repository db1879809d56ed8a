' Represents a task notification: a Notification with task scheduling fields, status and priority,
' assignment, work figures and display images, plus a sort key through ISortOrder. The task type
' and the assigned user are loaded through the Provider given at construction on their first read,
' then cached in their fields. The shared Create functions build instances.
' CreateCustomDataAndParts then reads the task type's form design, writes a customdata XML string
' of default field values, and turns picker defaults into parts in PartList.
' GetImageForTaskNotification picks a list icon from the notification's type, status, assignee,
' creator and privacy flag.
Imports GartaNia.Fundamentals.Designer
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Enums.Designer
Imports GartaNia.Fundamentals.Interfaces.Designer
Imports GartaNia.Fundamentals.Model.Designer
Imports GartaNia.Fundamentals.Model.MetaForms
Imports GartaNia.Fundamentals.Model.Part
Imports System.Drawing
Imports System.IO

Namespace Model.Notification

  ''' <summary>
  ''' Task notification class
  ''' </summary>
  Public Class TaskNotification
    Inherits GartaNia.Fundamentals.Model.Notification.Notification
    Implements ISortOrder

#Region "Private and Friend Member Variables"


    ''' <summary>
    ''' Task type id of task
    ''' </summary>
    Private _TaskTypeId As Integer

    ''' <summary>
    ''' Task type name of task
    ''' </summary>
    Private _TaskTypeName As String

    ''' <summary>
    ''' Task type of task
    ''' </summary>
    Private _TaskType As TaskType

    ''' <summary>
    ''' Due date of task
    ''' </summary>
    Private _DueDate As Date

    ''' <summary>
    ''' Start date of task
    ''' </summary>
    Private _StartDate As Date

    ''' <summary>
    ''' Status id of task
    ''' </summary>
    Private _Status As StatusType

    Private _StatusInteger As Integer

    ''' <summary>
    ''' Backing store for StatusToGrid, a display string set by callers; nothing here derives it
    ''' from _Status, so it does not follow Status changes.
    ''' </summary>
    Private _StatusToGrid As String

    ''' <summary>
    ''' Priority of task
    ''' </summary>
    Private _Priority As PriorityType

    Private _PriorityInteger As Integer

    ''' <summary>
    ''' Percentage fulfilled
    ''' </summary>
    Private _Fulfilled As Integer

    ''' <summary>
    ''' Assigned to user id
    ''' </summary>
    Private _AssignedToId As Integer = 0

    ''' <summary>
    ''' Assigned to user
    ''' </summary>
    Private _AssignedTo As Users.UserInformation

    ''' <summary>
    ''' Date.MinValue means unset, and the FinishDate getter then substitutes the current time;
    ''' FinishDate_LocalTime treats the stored value as UTC.
    ''' </summary>
    Private _FinishDate As Date

    Private _FinishDate_LocalTime As DateTime

    ''' <summary>
    ''' Total work for this task
    ''' </summary>
    Private _TotalWork As Double

    ''' <summary>
    ''' Actual work for this task
    ''' </summary>
    Private _ActualWork As Double

    ''' <summary>
    ''' Companies for this task
    ''' </summary>
    Private _Companies As String

    ''' <summary>
    ''' Kilometers present for this task
    ''' </summary>
    Private _Kilometers As Integer


    Private _PaymentInformation As String

    ''' <summary>
    ''' Does the notification have notes at the moment, is used in Vision
    ''' </summary>
    Private _HasNotes As Boolean = False

    ''' <summary>
    ''' Status image (Note)
    ''' </summary>
    Private _NotesStatus As Bitmap = Nothing

    ''' <summary>
    ''' Status image
    ''' </summary>
    Private _StatusImage As Bitmap = Nothing

    ''' <summary>
    ''' Flag signifying disabled task, read only
    ''' </summary>
    Private _Disabled As Boolean

    ''' <summary>
    ''' Flag signifying whether this task is private
    ''' </summary>
    Private _IsPrivate As Boolean

    ''' <summary>
    ''' Image for if the task is private
    ''' </summary>
    Private _IsPrivateImage As Bitmap = Nothing

    Private _DocumentFlowTypeId As Integer

    ''' <summary>
    ''' Plain storage set by callers; unlike TaskType and AssignedTo it is never loaded on demand,
    ''' so it stays Nothing until assigned.
    ''' </summary>
    Private _DocumentFlow As DocumentFlow

#End Region

#Region "Constructor"

    ''' <summary>
    ''' Constructor of TaskNotification class
    ''' </summary>
    Friend Sub New(provider As Provider)
      ' The base constructor keeps the provider, which the lazy TaskType and AssignedTo getters
      ' and SendEmailReminder later use.
      MyBase.New(provider)
      ' Defaults the type so GetImageForTaskNotification takes its task icon branch.
      Me.Type = GartaNia.Fundamentals.Model.Notification.Notification.NotificationType.TaskNotification
    End Sub


    ''' <summary>
    ''' Constructor of TaskNotification class
    ''' </summary>
    Friend Sub New(provider As Provider, type As Notification.NotificationType)
      ' Lets callers choose another type, such as DocumentFlowNotification, which
      ' GetImageForTaskNotification answers with document flow icons.
      MyBase.New(provider)
      Me.Type = type
    End Sub

#End Region

#Region "Public Properties"

    ''' <summary>
    ''' Type of folder where the notification resides
    ''' </summary>
    Public ReadOnly Property NotificationFolderType(userId As Integer) As NotificationFolder.FolderTypes
      Get
        ' Uses the raw AssignedToId, so no user load is triggered. Example: assignee 5 and creator
        ' 7 give AssignedToMe for user 5, AssignedToOthersByMe for user 7 and Unknown for anyone
        ' else. An unassigned task (id 0) created by 7 counts as AssignedToMe for 7. A userId of 0
        ' on an unassigned task matches this first branch.
        If AssignedToId = userId Then
          Return NotificationFolder.FolderTypes.AssignedToMe
        ElseIf CreatedById = userId Then
          If AssignedToId = 0 Then
            Return NotificationFolder.FolderTypes.AssignedToMe
          Else
            Return NotificationFolder.FolderTypes.AssignedToOthersByMe
          End If
        Else
          Return NotificationFolder.FolderTypes.Unknown
        End If
      End Get
    End Property

    ''' <summary>
    ''' TaskType id for this notification
    ''' </summary>
    Public Property TaskTypeId() As Integer
      Get
        Return _TaskTypeId
      End Get
      Set(ByVal Value As Integer)
        _TaskTypeId = Value
      End Set
    End Property

    ''' <summary>
    ''' TaskType name for this notification
    ''' </summary>
    Public Property TaskTypeName() As String
      Get
        Return _TaskTypeName
      End Get
      Set(ByVal Value As String)
        _TaskTypeName = Value
      End Set
    End Property

    ''' <summary>
    ''' Task type for this notification
    ''' </summary>
    Public Property TaskType() As TaskType
      Get
        ' Loads once from _TaskTypeId and caches the result. Changing TaskTypeId later does not
        ' refresh an already cached object, and setting TaskType does not update _TaskTypeId.
        If _TaskType Is Nothing Then
          _TaskType = GartaNia.Fundamentals.Model.Notification.TaskType.LoadById(Provider, _TaskTypeId)
        End If
        Return _TaskType
      End Get
      Set(ByVal Value As TaskType)
        _TaskType = Value
      End Set
    End Property


    ''' <summary>
    ''' Due date for this Document
    ''' </summary>
    Public Property DueDate() As Date
      Get
        ' An unset due date reads as today rather than MinValue, so readers cannot tell unset from
        ' today. A stored time such as 15:30 is dropped, leaving midnight of that day.
        If _DueDate <= Date.MinValue Then
          Return Now.Date
        Else
          Return _DueDate.Date
        End If
      End Get
      Set(ByVal Value As Date)
        _DueDate = Value
      End Set
    End Property


    ''' <summary>
    ''' Start date for this Document
    ''' </summary>
    Public Property StartDate() As Date
      Get
        ' Same rule as DueDate: unset reads as today, and the time of day is stripped.
        If _StartDate <= Date.MinValue Then
          Return Now.Date
        Else
          Return _StartDate.Date
        End If
      End Get
      Set(ByVal Value As Date)
        _StartDate = Value
      End Set
    End Property


    ''' <summary>
    ''' Status id of this notification
    ''' </summary>
    Public Property Status() As StatusType
      Get
        Return _Status
      End Get
      Set(ByVal Value As StatusType)
        _Status = Value
      End Set
    End Property

    Public ReadOnly Property SortOrder() As Integer Implements ISortOrder.SortOrder
      Get
        ' Open statuses map to 0 and closed or unrecognised ones to 1, so an ascending sort lists
        ' open tasks first; ties within a group are not broken here.
        Dim taskOrder As Integer = 0

        Select Case Status
          Case StatusType.NotStarted, StatusType.InProgress, StatusType.WaitingOnSomeOneElse
            taskOrder = 0
          Case StatusType.Completed, StatusType.Deferred
            taskOrder = 1
          Case Else
            ' Undefined
            taskOrder = 1
        End Select

        Return taskOrder
      End Get
    End Property

    Public Property StatusInteger() As Integer
      Get
        ' The getter reads through Status, but the setter writes _Status directly. CType does not
        ' validate, so an integer outside StatusType is stored as is, and SortOrder then ranks it
        ' as 1.
        Return CInt(Status)
      End Get
      Set(ByVal Value As Integer)
        _Status = CType(Value, StatusType)
      End Set
    End Property

    Public ReadOnly Property StatusToString() As String
      Get
        ' Converts the current status to its label through EnumValueToLabel, so unlike
        ' StatusToGrid it always follows Status.
        Return EnumValueToLabel.EnumValueToString(_Status)
      End Get
    End Property

    Public Property StatusToGrid() As String
      Get
        Return _StatusToGrid
      End Get
      Set(value As String)
        _StatusToGrid = value
      End Set
    End Property


    Public ReadOnly Property AssignedTo_DisplayName() As String
      Get
        ' Reading AssignedTo may load the user through the provider on first access; an empty
        ' string is returned only when that yields Nothing.
        If AssignedTo IsNot Nothing Then
          Return AssignedTo.DisplayName
        Else
          Return ""
        End If
      End Get
    End Property

    ''' <summary>
    ''' Priority id of this notification
    ''' </summary>
    Public Property Priority() As PriorityType
      Get
        Return _Priority
      End Get
      Set(ByVal Value As PriorityType)
        _Priority = Value
      End Set
    End Property


    Public Property PriorityInteger() As Integer
      Get
        ' Same conversion rules as StatusInteger: any integer is accepted without checking that it
        ' names a PriorityType member.
        Return CInt(_Priority)
      End Get
      Set(ByVal Value As Integer)
        _Priority = CType(Value, PriorityType)
      End Set
    End Property


    Public ReadOnly Property PriorityToString() As String
      Get
        Return EnumValueToLabel.EnumValueToString(_Priority)
      End Get
    End Property

    ''' <summary>
    ''' Fullfilled percent for this notification
    ''' </summary>
    Public Property Fulfilled() As Integer
      Get
        Return _Fulfilled
      End Get
      Set(ByVal Value As Integer)
        _Fulfilled = Value
      End Set
    End Property

    ''' <summary>
    ''' Assigned user id for this notification
    ''' </summary>
    Public Property AssignedToId() As Integer
      Get
        Return _AssignedToId
      End Get
      Set(ByVal Value As Integer)
        _AssignedToId = Value
      End Set
    End Property

    ''' <summary>
    ''' Assigned user information object for Document
    ''' </summary>
    Public Property AssignedTo() As Users.UserInformation
      Get
        ' Loads once from _AssignedToId and caches the result. Changing AssignedToId afterwards
        ' leaves the cached user in place, so the two can disagree until AssignedTo is set again.
        If _AssignedTo Is Nothing Then
          _AssignedTo = Users.UserInformation.LoadById(Provider, Me._AssignedToId)
        End If
        Return _AssignedTo
      End Get
      Set(ByVal Value As Users.UserInformation)
        _AssignedTo = Value
      End Set
    End Property

    ''' <summary>
    ''' FinishDate for this Notification
    ''' </summary>
    Public Property FinishDate() As Date
      Get
        ' Unlike DueDate and StartDate, an unset finish date returns Now including the time of
        ' day, so repeated reads return different values.
        If _FinishDate <= Date.MinValue Then
          Return Now
        Else
          Return _FinishDate
        End If
      End Get
      Set(ByVal Value As Date)
        _FinishDate = Value
      End Set
    End Property

    Public Property FinishDate_LocalTime() As Date
      Get
        ' Converts the stored value to local time, and the setter converts back to UTC before
        ' storing. Values of Kind Unspecified are treated as UTC by ToLocalTime and as local by
        ' ToUniversalTime. When unset, the getter returns Now, which is already local and so is
        ' returned unchanged.
        Return Me.FinishDate.ToLocalTime()
      End Get
      Set(value As DateTime)
        Me.FinishDate = value.ToUniversalTime()
      End Set
    End Property

    ''' <summary>
    ''' Total work for this notification
    ''' </summary>
    Public Property TotalWork() As Double
      Get
        Return _TotalWork
      End Get
      Set(ByVal Value As Double)
        _TotalWork = Value
      End Set
    End Property

    ''' <summary>
    ''' Actual work for this notification
    ''' </summary>
    Public Property ActualWork() As Double
      Get
        Return _ActualWork
      End Get
      Set(ByVal Value As Double)
        _ActualWork = Value
      End Set
    End Property

    ''' <summary>
    ''' Companies for this Document
    ''' </summary>
    Public Property Companies() As String
      Get
        Return _Companies
      End Get
      Set(ByVal Value As String)
        _Companies = Value
      End Set
    End Property

    ''' <summary>
    ''' Kilometers for this Document
    ''' </summary>
    Public Property Kilometers() As Integer
      Get
        Return _Kilometers
      End Get
      Set(ByVal Value As Integer)
        _Kilometers = Value
      End Set
    End Property

    ''' <summary>
    ''' Payment information for this notification
    ''' </summary>
    Public Property PaymentInformation() As String
      Get
        Return _PaymentInformation
      End Get
      Set(ByVal Value As String)
        _PaymentInformation = Value
      End Set
    End Property

    Public Property HasNotes() As Boolean
      Get
        Return _HasNotes
      End Get
      Set(ByVal Value As Boolean)
        _HasNotes = Value
      End Set
    End Property

    Public Property NotesStatus() As Bitmap
      Get
        Return _NotesStatus
      End Get
      Set(ByVal Value As Bitmap)
        _NotesStatus = Value
      End Set
    End Property

    Public Property StatusImage() As Bitmap
      Get
        Return _StatusImage
      End Get
      Set(ByVal Value As Bitmap)
        _StatusImage = Value
      End Set
    End Property

    ''' <summary>
    ''' Disabled flag for this notification
    ''' </summary>
    Public Property Disabled() As Boolean
      Get
        Return _Disabled
      End Get
      Set(ByVal Value As Boolean)
        _Disabled = Value
      End Set
    End Property

    Public Property IsPrivate() As Boolean
      Get
        Return _IsPrivate
      End Get
      Set(ByVal Value As Boolean)
        _IsPrivate = Value
      End Set
    End Property

    Public Property IsPrivateImage() As Bitmap
      Get
        Return _IsPrivateImage
      End Get
      Set(ByVal Value As Bitmap)
        _IsPrivateImage = Value
      End Set
    End Property

    Public Property DocumentFlowTypeId() As Integer
      Get
        Return _DocumentFlowTypeId
      End Get
      Set(value As Integer)
        _DocumentFlowTypeId = value
      End Set
    End Property

    Public Property DocumentFlow() As DocumentFlow
      Get
        Return _DocumentFlow
      End Get
      Set(value As DocumentFlow)
        _DocumentFlow = value
      End Set
    End Property

#End Region

#Region "Public Create Functions"

    ''' <summary>
    ''' Function creating a new notification object
    ''' </summary>
    ''' <returns>a new notification object if function succeeds, otherwise null (Nothing in Visual Basic)</returns>
    Public Shared Function Create(provider As Provider) As TaskNotification

      ' A null provider throws instead of returning Nothing, since every lazy load and reminder
      ' call depends on it.
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If

      Return New TaskNotification(provider)
    End Function

    ''' <summary>
    ''' Function creating a new notification object
    ''' </summary>
    ''' <returns>a new notification object if function succeeds, otherwise null (Nothing in Visual Basic)</returns>
    Public Shared Function Create(provider As Provider, listId As Integer, typeId As Integer, subject As String, text As String,
                                  startDate As Date, dueDate As Date, assignedTo As Integer) As TaskNotification

      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If

      ' The new object has no custom data or parts yet; callers run CreateCustomDataAndParts
      ' separately once TaskTypeId is set.
      Dim notification As New TaskNotification(provider)

      notification.TaskListId = listId
      notification.Type = GartaNia.Fundamentals.Model.Notification.Notification.NotificationType.TaskNotification
      notification.TaskTypeId = typeId
      notification.Subject = subject
      notification.Text = text
      ' Dates pass through the setters unchanged; a MinValue argument stays stored as unset and
      ' later reads back as today.
      notification.StartDate = startDate
      notification.DueDate = dueDate
      notification.AssignedToId = assignedTo
      ' Form, event number and workflow instance ids are explicitly zeroed.
      notification.FormId = 0
      notification.EventNumber = 0
      notification.WorkflowInstanceId = 0

      Return notification
    End Function


#End Region

#Region "Public Functions"

    ''' <summary>
    '''  This function sends email reminder to assigned user of this notification
    ''' </summary>
    Public Function SendEmailReminder(reminderType As ReminderEmailType, webServer As String) As Boolean
      ' Delegates to the provider's notification service, passing this task's id, creator and
      ' assignee; the Boolean result is whatever that service returns.
      Return Provider.Notification.SendEmailReminder(reminderType, NotificationId, CreatedById, AssignedToId, webServer)
    End Function

    ''' <summary>
    ''' Creates a copy of current object
    ''' </summary>
    ''' <returns>Copy of current object</returns>
    Public Shadows Function Clone() As TaskNotification
      ' Shadows only hides the base Clone, so a call through a Notification reference still runs
      ' the base method. DirectCast throws InvalidCastException if the base copy is not a
      ' TaskNotification.
      Return DirectCast(MyBase.Clone(), TaskNotification)
    End Function

    ''' <summary>
    ''' Creates custom data and parts
    ''' </summary>
    Public Shared Sub CreateCustomDataAndParts(provider As Provider, ByRef taskNotification As TaskNotification, extraCustomData As String)
      ' Requires a resolvable task type, because its DesignId selects both the form layout read
      ' here and the field definitions loaded below.
      Dim form As Form = Form.LoadById(provider, taskNotification.TaskType.DesignId)
      Dim tabControl As TabControl = TabControl.FromXmlString(provider, form.Xaml)
      Dim writer As New StringWriter()
      ' An empty NewLine makes any WriteLine calls on this writer, including calls inside the
      ' helpers, add no line breaks.
      writer.NewLine = ""
      writer.Write("<customdata>")
      ' The row entry is written first, before any field values; extraCustomData is passed along
      ' so the helper can take the caller's data into account.
      GartaNiaObject.AddEmptyValue(writer, "row", extraCustomData)

      If Not String.IsNullOrEmpty(extraCustomData) Then
        ' Strips the wrapper tags and an empty row element so that only the caller's inner
        ' elements are spliced into this customdata element. For example, "<customdata><row
        ' /><a>1</a></customdata>" becomes "<a>1</a>". Only these exact literal strings are
        ' removed, so a "<row/>" without the space would remain.
        writer.Write(extraCustomData.Replace("<customdata>", "").Replace("<row />", "").Replace("</customdata>", ""))
      End If

      ' Picker handling below looks fields up by the control's BaseFieldAlias in its original
      ' case, while customdata element names are lowercased.
      Dim fields As GartaNiaDictionary(Of String, Field) = Field.LoadByFormIdToDictionary(provider, taskNotification.TaskType.DesignId)

      ' Visits every control of every tab in design order, so the element order in the output
      ' follows the form layout.
      For Each tabItem As TabItem In tabControl.Items
        For Each xamlControl As XamlControl In tabItem.Controls

          ' Labels hold no value, so they produce neither a customdata entry nor parts.
          If xamlControl.FieldType = BaseFieldType.Label Then
            Continue For
          End If

          ' Each value control writes its default, converted to a string, under its lowercased
          ' alias; a Nothing default converts to an empty string.
          If xamlControl.FieldType = BaseFieldType.Double Then
            GartaNiaObject.AddControlValue(writer, DirectCast(xamlControl, [Double]).BaseFieldAlias.ToLower(), System.Convert.ToString(DirectCast(xamlControl, [Double]).DefaultValue), extraCustomData)
          ElseIf xamlControl.FieldType = BaseFieldType.Integer Then
            GartaNiaObject.AddControlValue(writer, DirectCast(xamlControl, [Integer]).BaseFieldAlias.ToLower(), System.Convert.ToString(DirectCast(xamlControl, [Integer]).DefaultValue), extraCustomData)
          ElseIf xamlControl.FieldType = BaseFieldType.MultiLineText Then
            GartaNiaObject.AddControlValue(writer, DirectCast(xamlControl, MultiLineText).BaseFieldAlias.ToLower(), System.Convert.ToString(DirectCast(xamlControl, MultiLineText).DefaultValue), extraCustomData)
          ElseIf xamlControl.FieldType = BaseFieldType.Textbox Then
            GartaNiaObject.AddControlValue(writer, DirectCast(xamlControl, Textbox).BaseFieldAlias.ToLower(), System.Convert.ToString(DirectCast(xamlControl, Textbox).DefaultValue), extraCustomData)
          ElseIf xamlControl.FieldType = BaseFieldType.Checkbox Then
            ' A default of 1 is written as "-1", the Visual Basic integer for True, and 0 is
            ' written as "0"; any other default writes no element for this checkbox.
            If DirectCast(xamlControl, CheckBox).DefaultValue = 1 Then
              GartaNiaObject.AddControlValue(writer, DirectCast(xamlControl, CheckBox).BaseFieldAlias.ToLower(), "-1", extraCustomData)
            ElseIf DirectCast(xamlControl, CheckBox).DefaultValue = 0 Then
              GartaNiaObject.AddControlValue(writer, DirectCast(xamlControl, CheckBox).BaseFieldAlias.ToLower(), "0", extraCustomData)
            End If
          ElseIf xamlControl.FieldType = BaseFieldType.RadioButtonList Then
            GartaNiaObject.AddControlValue(writer, DirectCast(xamlControl, RadioButtonList).BaseFieldAlias.ToLower(), System.Convert.ToString(DirectCast(xamlControl, RadioButtonList).DefaultValue), extraCustomData)
          ElseIf xamlControl.FieldType = BaseFieldType.ItemSelector Then
            Dim defaultValues As String = String.Empty
            ' Joins the default ids with single spaces. For example, defaults 3, 8 and 12 give "3
            ' 8 12", and no defaults give an empty string.
            For Each value As Integer In DirectCast(xamlControl, ItemSelector).DefaultValue
              defaultValues += value.ToString() + " "
            Next
            defaultValues = defaultValues.TrimEnd(New Char() {" "c})
            GartaNiaObject.AddControlValue(writer, DirectCast(xamlControl, ItemSelector).BaseFieldAlias.ToLower(), defaultValues, extraCustomData)
          ElseIf xamlControl.FieldType = BaseFieldType.Link Then
            ' Links write both their default value type and their path, through AddLinkValue
            ' instead of AddControlValue.
            GartaNiaObject.AddLinkValue(writer, DirectCast(xamlControl, Link).BaseFieldAlias.ToLower(), DirectCast(xamlControl, Link).DefaultValueType, DirectCast(xamlControl, Link).DefaultValueLinkPath, extraCustomData)
          ElseIf xamlControl.FieldType = BaseFieldType.DateTimePicker Then
            Dim dateValue As Date = DateTimePicker.GetDateTime(DirectCast(xamlControl, DateTimePicker).DefaultValueType, DirectCast(xamlControl, DateTimePicker).DefaultValue, Date.FromOADate(3))
            ' The date is stored as an OLE Automation date number, so noon on 1 January 1900 is
            ' written as "2.5". System.Convert.ToString formats it with the current culture.
            GartaNiaObject.AddControlValue(writer, DirectCast(xamlControl, DateTimePicker).BaseFieldAlias.ToLower(), System.Convert.ToString(dateValue.ToOADate()), extraCustomData)
          ElseIf xamlControl.FieldType = BaseFieldType.ComboBox Then
            GartaNiaObject.AddControlValue(writer, DirectCast(xamlControl, ComboBox).BaseFieldAlias.ToLower(), System.Convert.ToString(DirectCast(xamlControl, ComboBox).DefaultValue), extraCustomData)
          End If

          ' Picker controls get an empty element in customdata; their defaults become parts in the
          ' block below rather than text values.
          If xamlControl.FieldType = BaseFieldType.User Then
            GartaNiaObject.AddEmptyValue(writer, DirectCast(xamlControl, UserPicker).BaseFieldAlias.ToLower(), extraCustomData)
          ElseIf xamlControl.FieldType = BaseFieldType.Part Then
            GartaNiaObject.AddEmptyValue(writer, DirectCast(xamlControl, PartPicker).BaseFieldAlias.ToLower(), extraCustomData)
          ElseIf xamlControl.FieldType = BaseFieldType.Group Then
            GartaNiaObject.AddEmptyValue(writer, DirectCast(xamlControl, GroupPicker).BaseFieldAlias.ToLower(), extraCustomData)
          End If

          If xamlControl.FieldType = BaseFieldType.User Then
            ' Entries equal to NotSet are skipped. CurrentUser and CurrentUsersManager are
            ' resolved from provider.CurrentUser when this runs, and any other id is used
            ' literally with its stored name.
            For Each control As Model.Designer.XamlControl.PickerDefaultValue In DirectCast(xamlControl, UserPicker).DefaultValue
              If control.Id <> Model.Designer.XamlControl.PickerDefaultValue.ValueType.NotSet Then
                Dim part As UserPart = UserPart.Create(provider)

                Select Case control.Id
                  Case Model.Designer.XamlControl.PickerDefaultValue.ValueType.CurrentUser
                    part.PartRecordId = provider.CurrentUser.UserId
                    part.DisplayName = provider.CurrentUser.UserName
                  Case Model.Designer.XamlControl.PickerDefaultValue.ValueType.CurrentUsersManager
                    part.PartRecordId = provider.CurrentUser.ManagerId
                    part.DisplayName = provider.CurrentUser.ManagerName
                  Case 0
                    ' Moves on to the next default value of this picker, so an id of 0 creates no
                    ' part.
                    Continue For
                  Case Else
                    part.PartRecordId = control.Id
                    part.DisplayName = control.Name
                End Select
                part.PartTableId = TableId.Users
                part.TableId = TableId.DocumentRows
                ' Binds the control to its field definition by alias, then copies that field's id,
                ' name and label into the part so it is tied to this form field.
                DirectCast(xamlControl, UserPicker).Field = fields(DirectCast(xamlControl, UserPicker).BaseFieldAlias)
                part.FormFieldId = DirectCast(xamlControl, UserPicker).Field.FieldId
                part.FieldName = DirectCast(xamlControl, UserPicker).Field.Name
                part.FieldLabel = DirectCast(xamlControl, UserPicker).Field.Label

                ' A part whose record id resolved to 0, for example when ManagerId is 0, is not
                ' added.
                If Not part.PartRecordId = 0 Then
                  GartaNiaObject.AddPartToParts(part, taskNotification.PartList)
                End If
              End If
            Next
          ElseIf xamlControl.FieldType = BaseFieldType.Part Then
            For Each control As Model.Designer.XamlControl.PickerDefaultValue In DirectCast(xamlControl, PartPicker).DefaultValue
              If control.Id <> Model.Designer.XamlControl.PickerDefaultValue.ValueType.NotSet Then
                ' Only People and Companies entries become parts; defaults pointing at any other
                ' table are silently ignored.
                If control.TableId = TableId.People Then
                  Dim part As PersonPart = PersonPart.Create(provider)
                  part.PartRecordId = control.Id
                  part.PartTableId = TableId.People
                  part.DisplayName = control.Name
                  part.TableId = TableId.DocumentRows
                  DirectCast(xamlControl, PartPicker).Field = fields(DirectCast(xamlControl, PartPicker).BaseFieldAlias)
                  part.FormFieldId = DirectCast(xamlControl, PartPicker).Field.FieldId
                  part.FieldName = DirectCast(xamlControl, PartPicker).Field.Name
                  part.FieldLabel = DirectCast(xamlControl, PartPicker).Field.Label
                  part.IconId(True) = control.IconId
                  GartaNiaObject.AddPartToParts(part, taskNotification.PartList)
                ElseIf control.TableId = TableId.Companies Then
                  Dim part As CompanyPart = CompanyPart.Create(provider)
                  part.PartRecordId = control.Id
                  part.PartTableId = TableId.Companies
                  part.DisplayName = control.Name
                  part.TableId = TableId.DocumentRows
                  DirectCast(xamlControl, PartPicker).Field = fields(DirectCast(xamlControl, PartPicker).BaseFieldAlias)
                  part.FormFieldId = DirectCast(xamlControl, PartPicker).Field.FieldId
                  part.FieldName = DirectCast(xamlControl, PartPicker).Field.Name
                  part.FieldLabel = DirectCast(xamlControl, PartPicker).Field.Label
                  part.IconId(True) = control.IconId
                  GartaNiaObject.AddPartToParts(part, taskNotification.PartList)
                End If
              End If
            Next
          ElseIf xamlControl.FieldType = BaseFieldType.Group Then
            ' Group defaults also carry IsLocalGroup into the part's Local flag.
            For Each groupPickerValue As Model.Designer.XamlControl.PickerDefaultValue In DirectCast(xamlControl, GroupPicker).DefaultValue
              If groupPickerValue.Id <> Model.Designer.XamlControl.PickerDefaultValue.ValueType.NotSet Then
                Dim part As GroupPart = GroupPart.Create(provider)
                part.PartRecordId = groupPickerValue.Id
                part.PartTableId = TableId.GroupTable
                part.DisplayName = groupPickerValue.Name
                part.TableId = TableId.DocumentRows
                DirectCast(xamlControl, GroupPicker).Field = fields(DirectCast(xamlControl, GroupPicker).BaseFieldAlias)
                part.FormFieldId = DirectCast(xamlControl, GroupPicker).Field.FieldId
                part.FieldName = DirectCast(xamlControl, GroupPicker).Field.Name
                part.FieldLabel = DirectCast(xamlControl, GroupPicker).Field.Label
                part.Local = groupPickerValue.IsLocalGroup
                GartaNiaObject.AddPartToParts(part, taskNotification.PartList)
              End If
            Next
          End If

        Next
      Next
      ' Closes the element only after every tab has been processed, so the result is a single
      ' customdata element.
      writer.Write("</customdata>")

      Dim taskCustomData As ICustomData = taskNotification
      ' Set through the ICustomData reference; this overwrites any custom data the notification
      ' already had. The ByRef object itself is not replaced, only changed.
      taskCustomData.CustomData = writer.ToString()
    End Sub

    ''' <summary>
    ''' Creates custom data and parts
    ''' </summary>
    Public Shared Sub CreateCustomDataAndParts(provider As Provider, ByRef taskNotification As TaskNotification)
      ' An empty string fails the IsNullOrEmpty check, so nothing extra is spliced in.
      CreateCustomDataAndParts(provider, taskNotification, String.Empty)
    End Sub

    Public Shared Function GetImageForTaskNotification(provider As Provider, taskNotification As TaskNotification, addLockIcon As Boolean) As Images
      ' Missing arguments return image value 0 instead of throwing.
      If taskNotification Is Nothing OrElse provider Is Nothing Then
        Return CType(0, Enums.Images)
      End If
      ' Types other than TaskNotification and DocumentFlowNotification fall through both branches
      ' and also return 0.
      Dim image As Images = CType(0, Images)
      If taskNotification.Type = NotificationType.TaskNotification Then
        ' Completed wins over assignment, so a finished task shows the checked icon whoever it is
        ' assigned to. The lock variant is used only when the task is private and the caller asks
        ' for lock icons.
        If taskNotification.Status = StatusType.Completed Then
          If taskNotification.IsPrivate And addLockIcon Then
            image = Images.LockAndCheckedTask16x16
          Else
            image = Images.CheckedTask16x16
          End If
        Else
          If taskNotification.AssignedTo IsNot Nothing Then
            ' Mirrors NotificationFolderType but uses the loaded user's UserId, not AssignedToId.
            ' Example: current user 4 sees a task assigned to 4, or an unassigned task created by
            ' 4, as assigned to me, and the early return skips the checks below.
            If taskNotification.AssignedTo.UserId = provider.UserId OrElse (taskNotification.AssignedTo.UserId = 0 AndAlso taskNotification.CreatedById = provider.UserId) Then
              If taskNotification.IsPrivate And addLockIcon Then
                image = Images.LockAndAssignedToMeTask16x16
              Else
                image = Images.AssignedToMeTask16x16
              End If
              Return image
            End If
          End If

          ' Example: a task assigned to user 9, seen by user 4, gets the other-assigned icon. A
          ' missing user or a UserId of 0 or below gets the not-assigned icon.
          If taskNotification.AssignedTo IsNot Nothing AndAlso taskNotification.AssignedTo.UserId > 0 Then
            If taskNotification.IsPrivate And addLockIcon Then
              image = Images.LockAndOtherAssignedTask16x16
            Else
              image = Images.OtherAssignedTask16x16
            End If
          Else
            If taskNotification.IsPrivate And addLockIcon Then
              image = Images.LockAndNotAssignedTask16x16
            Else
              image = Images.NotAssignedTask16x16
            End If
          End If
        End If
      ElseIf taskNotification.Type = NotificationType.DocumentFlowNotification Then
        ' Same decision order as the task branch, but the assigned-to-me and other-assigned cases
        ' use document flow icons; the completed and unassigned cases reuse the plain task icons.
        If taskNotification.Status = StatusType.Completed Then
          If taskNotification.IsPrivate And addLockIcon Then
            image = Images.LockAndCheckedTask16x16
          Else
            image = Images.CheckedTask16x16
          End If
        Else
          If taskNotification.AssignedTo IsNot Nothing Then
            If taskNotification.AssignedTo.UserId = provider.UserId OrElse (taskNotification.AssignedTo.UserId = 0 AndAlso taskNotification.CreatedById = provider.UserId) Then
              If taskNotification.IsPrivate And addLockIcon Then
                image = Images.LockAndAssignedToMeDocumentFlowTask16x16
              Else
                image = Images.AssignedToMeDocumentFlowTask16x16
              End If
              Return image
            End If
          End If

          If taskNotification.AssignedTo IsNot Nothing AndAlso taskNotification.AssignedTo.UserId > 0 Then
            If taskNotification.IsPrivate And addLockIcon Then
              image = Images.LockAndOtherAssignedDocumentFlowTaskIcon16x16
            Else
              image = Images.OtherAssignedDocumentFlowTaskIcon16x16
            End If
          Else
            If taskNotification.IsPrivate And addLockIcon Then
              image = Images.LockAndNotAssignedTask16x16
            Else
              image = Images.NotAssignedTask16x16
            End If
          End If
        End If
      End If
      ' Reached by every path except the two early assigned-to-me returns.
      Return image
    End Function

#End Region

  End Class

End Namespace
