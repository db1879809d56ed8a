Imports GartaNia.Fundamentals.Enums
Imports System.Xml
Namespace Model
''' <summary>
''' Represents the AutomaticDiscardingCode code used for automatic discarding
''' </summary>
''' <remarks>Database table AutomaticDiscardingCode</remarks>
Public Class AutomaticDiscardingCode
  Inherits GartaNiaObject


  Public Sub New(provider As Provider)
    MyBase.New(provider)
  End Sub


  Public Shared Function Create(provider As Provider) As AutomaticDiscardingCode

    ' Adds an explicit null check before constructing; the constructor itself passes the provider
    ' straight to the base.
    If (provider Is Nothing) Then Throw New ArgumentNullException("provider")

    Return New AutomaticDiscardingCode(provider)

  End Function

#Region " Properties "


  ''' <summary>
  ''' Holds the identity 
  ''' </summary>
  Public Property AutomaticDiscardingCodeId As Integer

#Region " Name "

  Public Const CONST_NAME_MAX_LENGTH As Integer = 100
  ''' <summary>
  ''' Starts as String.Empty rather than Nothing so DisplayName and XML writing see an empty name.
  ''' </summary>
  Public Property Name As String = String.Empty

#End Region

#Region "Period"

  Public Property Period As PeriodType

  ''' <summary>
  ''' Each unit has its own sentinel count that means "unlimited". Such a code is shown as the
  ''' unlimited label rather than as a count. The three values only count when paired with their own
  ''' unit.
  ''' </summary>
  Public Const CONST_PERIODNUMBER_UNLIMITEDNUMBER_FOR_MONTHS As Integer = 1187
  Public Const CONST_PERIODNUMBER_UNLIMITEDNUMBER_FOR_YEARS As Integer = 99
  Public Const CONST_PERIODNUMBER_UNLIMITEDNUMBER_FOR_DAYS As Integer = 36158

  ''' <summary>
  ''' Default 1 makes a new code display with the singular unit label.
  ''' </summary>
  Private _PeriodNumber As Integer = 1  'Default value
  Public Property PeriodNumber As Integer
    Get
      Return _PeriodNumber
    End Get
    Set(value As Integer)
      _PeriodNumber = value
    End Set
  End Property

  Public ReadOnly Property DisplayPeriodAndNumber As String
    Get
      ' Each sentinel only counts with its own unit. For example, Years with 99 shows the
      ' unlimited label, but Months with 99 shows "99" followed by the lowercased plural month
      ' label.
      If Period = PeriodType.Months AndAlso PeriodNumber = CONST_PERIODNUMBER_UNLIMITEDNUMBER_FOR_MONTHS Then
        Return Label.GetLabel("@General_Unlimited")
      ElseIf Period = PeriodType.Years AndAlso PeriodNumber = CONST_PERIODNUMBER_UNLIMITEDNUMBER_FOR_YEARS Then
        Return Label.GetLabel("@General_Unlimited")
      ElseIf Period = PeriodType.Days AndAlso PeriodNumber = CONST_PERIODNUMBER_UNLIMITEDNUMBER_FOR_DAYS Then
        Return Label.GetLabel("@General_Unlimited")
      Else
        ' Example: PeriodNumber 3 with Period Months gives "3 " plus the lowercased plural label.
        ' PeriodNumber 1 uses the singular label instead.
        Return PeriodNumber.ToString() + " " + PeriodToString()
      End If

    End Get
  End Property

  Public ReadOnly Property DisplayDiscardTrigger As String
    Get
      Dim trigger As String
      Dim statusName As String
      trigger = DiscardTriggerTypeToString(DiscardTrigger)
      statusName = Label.GetLabel(FileStatusName, Provider)
      ' A quoted status name is appended only for CaseStatusSetTo and only when its label is
      ' non-empty. Other triggers show the trigger text alone.
      If DiscardTrigger = DiscardTriggerType.CaseStatusSetTo AndAlso Not String.IsNullOrEmpty(statusName) Then
        trigger += String.Format(" '{0}'", statusName)
      End If

      Return trigger

    End Get
  End Property

  ''' <summary>
  ''' Stored in XML as its integer value, so reordering or inserting members changes the meaning of
  ''' existing data. The default for Period is the member with value 0, Months.
  ''' </summary>
  Public Enum PeriodType
    Months
    Years
    Days
  End Enum

  ''' <summary>
  ''' Written to and read from XML as an integer, so member order is part of the stored format.
  ''' Append new members at the end.
  ''' </summary>
  Public Enum DiscardTriggerType As Integer
    CaseStatusSetTo
    CaseLocked
    CaseCreated
    DocumentCreated
    ConversationCreated
  End Enum


#End Region

#Region "Enable"

  Public Property Enabled As Boolean = True

#End Region

#Region "IsPredefined "

  Public Property IsPredefined As Boolean = False

#End Region

#Region "Position"

  Public Property Position As Integer

#End Region

#Region "Discard Trigger"
  ''' <summary>
  ''' CaseCreated is the default and stays in place when the XML has no discardTrigger attribute.
  ''' </summary>
  Private _DiscardTrigger As DiscardTriggerType = DiscardTriggerType.CaseCreated
  Public Property DiscardTrigger As DiscardTriggerType
    Get
      Return _DiscardTrigger
    End Get
    Set(val As DiscardTriggerType)
      _DiscardTrigger = val
    End Set
  End Property

#End Region

#Region "FileStatusId "
  Private _FileStatusId As Integer

  Public Property FileStatusId As Integer
    Get
      Return _FileStatusId
    End Get
    Set(val As Integer)
      _FileStatusId = val
    End Set
  End Property
#End Region

#Region "RemoveEmptyFolderStructure"
  Private _RemoveEmptyFolderStructure As Boolean
  ''' <summary>
  ''' Tells so we should delete empty parent folders related to deleted case (just cases not documents)
  ''' When true - this field affects also called "boolean Delete Case Structure" and oposite.
  ''' </summary>
  Public Property RemoveEmptyFolderStructure As Boolean
    Get
      Return _RemoveEmptyFolderStructure
    End Get
    Set(val As Boolean)
      _RemoveEmptyFolderStructure = val
    End Set
  End Property
#End Region

#Region "FileStatusName"
  Private _FileStatusName As String

  ''' <summary>
  ''' Filestatus name for selected filestatus
  ''' </summary>
  Public Property FileStatusName As String
    Get
      Return _FileStatusName
    End Get
    Set(value As String)
      _FileStatusName = value
    End Set
  End Property

#End Region

#Region "DatePickerId"

  ''' <summary>
  ''' 0 means no preference, and ToXml omits it.
  ''' </summary>
  Private _DatePickerId As Integer = 0 'Default as number predefined with "no preference"

  ''' <summary>
  ''' Refers to time unit the dd code should start from.
  ''' </summary>
  Public Property DatePickerId As Integer
    Get
      Return _DatePickerId
    End Get
    Set(value As Integer)
      _DatePickerId = value
    End Set
  End Property

#End Region

#Region "Created"

  Private _Created As Date

  ''' <summary>
  ''' Datetime of creation (universal time).
  ''' </summary>
  Public Property Created As Date
    Get
      Return _Created
    End Get
    Set(value As Date)
      _Created = value
    End Set
  End Property

  ''' <summary>
  ''' Datetime of creation (local time).
  ''' </summary>
  Public Property Created_LocalTime As Date
    Get
      ' Converts the stored universal Created value on every read. Nothing is cached.
      Return Created.ToLocalTime
    End Get
    Set(value As Date)
      ' Only the universal value is stored. Reading back gives the local-time equivalent of
      ' whatever was assigned.
      Created = value.ToUniversalTime
    End Set
  End Property

#End Region

#Region "CreatedBy"

  Private _CreatedBy As Integer

  ''' <summary>
  ''' User id for user who created this object
  ''' </summary>
  Public Property CreatedBy As Integer
    Get
      Return _CreatedBy
    End Get
    Set(value As Integer)
      _CreatedBy = value
    End Set
  End Property

  Public Const CreatedBy_NameMaxLength As Integer = 50
  Private _CreatedBy_Name As String
  ''' <summary>
  ''' User name for the user that created this object
  ''' </summary>
  Public Property CreatedBy_Name As String
    Get
      Return _CreatedBy_Name
    End Get
    Set(value As String)
      _CreatedBy_Name = value
    End Set
  End Property

  Private _CreatedBy_DisplayName As String
  ''' <summary>
  ''' User name for the user that created this object. 
  ''' </summary>
  Public Property CreatedBy_DisplayName As String
    Get
      Return _CreatedBy_DisplayName
    End Get
    Set(value As String)
      _CreatedBy_DisplayName = value
    End Set
  End Property

#End Region

#Region "LastEdited"

  Private _LastEdited As Date


  ''' <summary>
  ''' Last update date
  ''' </summary>
  Public Property LastEdited As Date
    Get
      Return _LastEdited
    End Get
    Set(value As Date)
      _LastEdited = value
    End Set
  End Property


  Public Property LastEdited_LocalTime As Date
    Get
      Return LastEdited.ToLocalTime
    End Get
    Set(value As Date)
      LastEdited = value.ToUniversalTime
    End Set
  End Property

  Public ReadOnly Property LastEdited_DisplayValue As Date
    Get
      ' An unset LastEdited equals Nothing, the default Date. It is returned as-is instead of
      ' being converted to local time.
      If LastEdited <> Nothing Then
        Return LastEdited_LocalTime
      Else
        Return Nothing
      End If
    End Get
  End Property

#End Region

#Region "LastEditedBy"

  Private _LastEditedBy As Integer

  ''' <summary>
  ''' User id for user who last edited this file
  ''' </summary>
  Public Property LastEditedBy As Integer
    Get
      Return _LastEditedBy
    End Get
    Set(value As Integer)
      _LastEditedBy = value
    End Set
  End Property

  Public Const LastEditedBy_NameMaxLength As Integer = 50
  Private _LastEditedBy_Name As String
  ''' <summary>
  ''' User name for the user that last edited this file
  ''' </summary>
  Public Property LastEditedBy_Name As String
    Get
      Return _LastEditedBy_Name
    End Get
    Set(value As String)
      _LastEditedBy_Name = value
    End Set
  End Property

  Private _LastEditedBy_DisplayName As String
  ''' <summary>
  ''' User name for the user that last edited this file.
  ''' </summary>
  Public Property LastEditedBy_DisplayName As String
    Get
      Return _LastEditedBy_DisplayName
    End Get
    Set(value As String)
      _LastEditedBy_DisplayName = value
    End Set
  End Property

#End Region

#Region "DisplayProperties"

  ''' <summary>
  ''' Returns DisplayName from label table 
  ''' </summary>
  Public ReadOnly Property DisplayName() As String
    Get
      ' An empty Name skips the label lookup and returns String.Empty, which is what the blank
      ' list entry shows.
      If Not String.IsNullOrEmpty(_Name) Then
        Return Label.GetLabel(_Name, Provider)
      Else
        Return String.Empty
      End If

    End Get
  End Property

#End Region

  Public ReadOnly Property IsUnlimited() As Boolean
    Get
      ' AndAlso binds tighter than OrElse, so this reads as three (period, number) pairs. Keep the
      ' same pairs as DisplayPeriodAndNumber, or a code could be flagged unlimited and still
      ' display a count.
      If Me.Period = PeriodType.Months AndAlso Me.PeriodNumber = CONST_PERIODNUMBER_UNLIMITEDNUMBER_FOR_MONTHS OrElse Me.Period = PeriodType.Years AndAlso Me.PeriodNumber = CONST_PERIODNUMBER_UNLIMITEDNUMBER_FOR_YEARS OrElse Me.Period = PeriodType.Days AndAlso Me.PeriodNumber = CONST_PERIODNUMBER_UNLIMITEDNUMBER_FOR_DAYS Then
        Return True
      Else
        Return False
      End If
    End Get
  End Property

#End Region

#Region "Methods"

  ''' <summary>Refreshes object from backing store.</summary>
  Public Overrides Sub Reload()

  End Sub

  ''' <summary>
  ''' Create a clone of this AutomaticDiscardingCode object
  ''' </summary>
  Public Shadows Function Clone() As AutomaticDiscardingCode
    ' Relies on the base Clone returning an AutomaticDiscardingCode instance, otherwise DirectCast
    ' throws InvalidCastException.
    Return DirectCast(MyBase.Clone(), AutomaticDiscardingCode)
  End Function

  ''' <summary>
  ''' Loads all automaticDiscardingCodes  from database.
  ''' </summary>
  ''' <param name="provider">Current Provider instance.</param>
  Public Shared Function LoadAll(provider As Provider) As GartaNiaObjectList(Of AutomaticDiscardingCode)

    If (provider Is Nothing) Then
      Throw New ArgumentNullException("provider")
    End If

    Dim automaticDiscardingCodes As New GartaNiaObjectList(Of AutomaticDiscardingCode)
    'Note this useddefault duration
    Return provider.AutomaticDiscardingCode.LoadAll(False, 0, AutomaticDiscardingCode.CONST_PERIODNUMBER_UNLIMITEDNUMBER_FOR_YEARS)
  End Function

  ''' <summary>
  ''' Loads all automaticDiscardingCodes from database.
  ''' </summary>
  ''' <remarks>Calls inner object's corresponding LoadAll.</remarks>
  Public Shared Function LoadAll(provider As Provider, loadOnlyEnabledItems As Boolean, addEmptyItem As Boolean) As GartaNiaObjectList(Of AutomaticDiscardingCode)

    If (provider Is Nothing) Then
      Throw New ArgumentNullException("provider")
    End If

    Dim automaticDiscardingCodes As New GartaNiaObjectList(Of AutomaticDiscardingCode)
    'Note this useddefault duration
    automaticDiscardingCodes = provider.AutomaticDiscardingCode.LoadAll(loadOnlyEnabledItems, 0, 99) 'Year

    If addEmptyItem Then
      ' The blank entry goes at index 0 with AutomaticDiscardingCodeId 0, the value of
      ' EMPTYVALUE_AUTOMATICDISCARDINGCODEID.
      automaticDiscardingCodes.Insert(0, New AutomaticDiscardingCode(provider))
    End If

    Return automaticDiscardingCodes

  End Function

  ''' <summary>
  ''' Loads all automaticDiscardingCodes code from database.
  ''' </summary>
  ''' <param name="loadOnlyEnabledItems">True if should load only enabled items.</param>
  ''' <param name="additionalAutomaticDiscardingCodeId">If the list should contain one disabled rec. just load the current automaticDiscardingCode </param>
  ''' <param name="addEmptyItem">When true add an empty </param>
  ''' <remarks>Calls inner object's corresponding LoadAll.</remarks>
  Public Shared Function LoadAll(provider As Provider, loadOnlyEnabledItems As Boolean, additionalAutomaticDiscardingCodeId As Integer, addEmptyItem As Boolean, tableId As TableId) As GartaNiaObjectList(Of AutomaticDiscardingCode)

    If (provider Is Nothing) Then
      Throw New ArgumentNullException("provider")
    End If

    Dim automaticDiscardingCodes As New GartaNiaObjectList(Of AutomaticDiscardingCode)
    'Note this useddefault duration
    automaticDiscardingCodes = provider.AutomaticDiscardingCode.LoadAll(loadOnlyEnabledItems, additionalAutomaticDiscardingCodeId, tableId)


    If addEmptyItem Then
      ' The blank entry goes at index 0 with id 0 and an empty Name, so its DisplayName and
      ' ToString are empty.
      automaticDiscardingCodes.Insert(0, New AutomaticDiscardingCode(provider))
    End If

    Return automaticDiscardingCodes

  End Function

  Public Shared Function LoadUnlimitedPredefined(provider As Provider) As AutomaticDiscardingCode
    If (provider Is Nothing) Then
      Throw New ArgumentNullException("provider")
    End If
    Return provider.AutomaticDiscardingCode.LoadUnlimitedPredefined()
  End Function

  ' Seems better to have as shared method.
  ''' <summary>
  ''' Saves this object to the backing store.
  ''' </summary>
  Public Shared Function Save(provider As Provider, automaticDiscardingCode As AutomaticDiscardingCode) As Integer
    If (provider Is Nothing) Then
      Throw New ArgumentNullException("provider")
    End If
    Return provider.AutomaticDiscardingCode.Save(automaticDiscardingCode)
  End Function

  Public Shared Function Delete(provider As Provider, automaticDiscardingCodeId As Integer) As Integer
    If (provider Is Nothing) Then
      Throw New ArgumentException("provider")
    End If
    Return provider.AutomaticDiscardingCode.Delete(automaticDiscardingCodeId)
  End Function

  ''' <summary>
  ''' Check if the automatic discarding code is in use
  ''' </summary>
  ''' <param name="provider">The current provider.</param>
  ''' <param name="automaticDiscardingCodeId">The id of the code to check</param>
  ''' <returns>True if the item is in use, else false</returns>
  Public Shared Function InUse(provider As Provider, automaticDiscardingCodeId As Integer) As Boolean

    If (provider Is Nothing) Then
      Throw New ArgumentException("provider")
    End If

    Return provider.AutomaticDiscardingCode.InUse(automaticDiscardingCodeId)

  End Function

  Public Shared Function LoadDocumentDateCode(provider As Provider, documentId As Integer) As AutomaticDiscardingCode

    If (provider Is Nothing) Then
      Throw New ArgumentNullException("provider")
    End If

    Return provider.AutomaticDiscardingCode.LoadDocumentDateCode(documentId)

  End Function

  Public Shared Function LoadById(provider As Provider, automaticDiscardingCodeId As Integer) As AutomaticDiscardingCode

    If (provider Is Nothing) Then
      Throw New ArgumentException("provider")
    End If

    Return provider.AutomaticDiscardingCode.LoadById(automaticDiscardingCodeId)

  End Function


  ''' <summary>
  ''' -1 is the default meaning "not given" for GetDiscardingDate, distinct from 0, which means no
  ''' code is used.
  ''' </summary>
  Public Const DEFAULT_AUTOMATICDISCARDINGCODEID As Integer = -1

  ''' <summary>this is the empty value of the AutomaticDiscardingCode object.</summary>
  Public Const EMPTYVALUE_AUTOMATICDISCARDINGCODEID As Integer = 0

  ''' <summary>Checks if a AutomaticDiscardingCode name already is used by another AutomaticDiscardingCode record. Action throne rights.</summary>
  ''' <param name="provider">Current Provider instance.</param>
  ''' <param name="name">Name to check.</param>
  ''' <param name="automaticDiscardingCodeId">Id of current object, can be empty if object is new.</param>
  ''' <returns>True if name exists, false if not.</returns>
  Public Shared Function CheckName(provider As Provider, ByVal name As String, automaticDiscardingCodeId As Integer) As Boolean
    If (provider Is Nothing) Then
      Throw New ArgumentException("provider")
    End If

    Return provider.AutomaticDiscardingCode.CheckName(name, automaticDiscardingCodeId)
  End Function
  ''' <summary>
  ''' Convert enums for PeriodType to singles in string format
  ''' </summary>
  Public Shared Function PeriodTypeToStringSingle(ByVal period As PeriodType) As String
    ' Returns Nothing for a value outside the three members, because no Case matches.
    ' PeriodToString would then fail on ToLower.
    Select Case period
      Case PeriodType.Months
        Return Label.GetLabel("@General_MonthString")
      Case PeriodType.Years
        Return Label.GetLabel("@General_Year")
      Case PeriodType.Days
        Return Label.GetLabel("@general_day")
    End Select

  End Function

  ''' <summary>
  ''' Convert enums for PeriodType to multiple in string format
  ''' </summary>
  Public Shared Function PeriodTypeToStringMultiple(ByVal period As PeriodType) As String
    ' As with the singular form, an undefined value returns Nothing.
    Select Case period
      Case PeriodType.Months
        Return Label.GetLabel("@General_Months")
      Case PeriodType.Years
        Return Label.GetLabel("@General_YearsADC")
      Case PeriodType.Days
        Return Label.GetLabel("@general_days")
    End Select

  End Function


  ''' <summary>
  ''' Returns Nothing for an undefined trigger value. DisplayDiscardTrigger then starts from
  ''' Nothing.
  ''' </summary>
  Public Shared Function DiscardTriggerTypeToString(ByVal period As AutomaticDiscardingCode.DiscardTriggerType) As String
    Select Case period
      Case DiscardTriggerType.CaseStatusSetTo
        Return Label.GetLabel("@AutoDiscardingCode_CaseStatusSetTo")
      Case DiscardTriggerType.CaseLocked
        Return Label.GetLabel("@AutoDiscardingCode_CaseLocked")
      Case DiscardTriggerType.CaseCreated
        Return Label.GetLabel("@AutoDiscardingCode_CaseCreated")
      Case DiscardTriggerType.DocumentCreated
        Return Label.GetLabel("@AutomatedDiscardingCode_DocIsCreated")
      Case DiscardTriggerType.ConversationCreated
        Return Label.GetLabel("@AutoDiscardingCode_ConversationDate")
    End Select
  End Function

  Public Shared Function CalculateItemsForDeletingFromDiscardingRecycleBin(provider As Provider, removeAfterDays As Integer) As Integer
    If (provider Is Nothing) Then
      Throw New ArgumentException("provider")
    End If
    Return provider.AutomaticDiscardingCode.CalculateItemsForDeletingFromDiscardingRecycleBin(removeAfterDays)
  End Function


#Region "GetDiscardingDate and private methods"

  ''' <summary>
  ''' Calculates the discarding date for cases, documents and conversations.
  ''' </summary>
  ''' <param name="provider">The current provider.</param>
  ''' <param name="tableId">Table id for a case, a document or a conversation that the wanted discarding date is calculated for. Cannot be empty.</param>
  ''' <param name="recordId">Primary key value for the table identified by the tableId. Cannot be empty.</param>
  ''' <param name="useParentStructure">True if the parent object's discarding code and date shall be used. False if this records discarding code and date shall be used.</param>
  ''' <param name="optionalAutomaticDiscardingCodeId">This may or may not be stored in the table given by tableId/recordId. If given, this is the AutomaticDiscardingCodeId used in the calculations.
  ''' Cannot be negative. If zero no code is used. </param>
  ''' <param name="optionalDate">This may or may not be stored in the table given by tableId/recordId. It will be used as start date for the calculations. 
  ''' It cannot be Date.MinValue.</param>
  ''' <param name="optionalParentTableId">In the optionalAutomaticDiscardingCodeId is zero, then the parent table's code shall be used in the calculations (the parent tableId). 
  ''' (The optionalParentTableId shall be greater than zero and may be used with Cases and Documents only.)
  ''' Cannot be TableId.Empty.</param>
  ''' <param name="optionalParentRecordId">In the optionalAutomaticDiscardingCodeId is zero, then the parent table's code shall be used in the calculations (the parent record id).
  ''' (The optionalParentRecordId shall be greater than zero and may be used with Cases and Documents only.)
  ''' Cannot be empty.</param>
  ''' <param name="optionalFileStatusId">This is an optional fileStatusId used when the DiscardTrigger of the code is CaseStatusSetTo. The date returned is when the case 
  ''' got this status. If da status never was applied to the case, then the calculated discard date will be DateTime.MinValue.
  ''' If given, this will override the current status (stored in the Case table). If the Case table has another code, then the code is null 
  ''' and/or the trigger is something else, then this parameter is ignored. This parameter will not affect any calculation unless the CaseStatusSetTo-part
  ''' is used (not used for conversations and documents).</param>
  ''' <param name="optionalDocumentDate">If the DiscardTrigger of the code is CaseStatusSetTo, and the date is searched for a specific document, the a documentDate given here
  ''' will be used to verify that the case had that status when the document (the version?) was uploaded. (Not used for conversations.)</param>
  ''' <remarks>The parent table's code and datepoint might also be used when calculating the case's discard date for documents. The parent record must also be used for 
  ''' calculations for conversations, since conversations can be "connected" to several cases.</remarks>
  ''' <exception cref="System.ArgumentException">If the provider is empty.</exception>
  Public Shared Function GetDiscardingDate(provider As Provider, tableId As TableId, recordId As Integer, useParentStructure As Boolean,
                                           Optional optionalAutomaticDiscardingCodeId As Integer = AutomaticDiscardingCode.DEFAULT_AUTOMATICDISCARDINGCODEID, Optional optionalDate As Date = Nothing,
                                           Optional optionalParentTableId As TableId = CType(99, TableId), Optional optionalParentRecordId As Integer = 0,
                                           Optional optionalFileStatusId As Integer = -1, Optional optionalDocumentDate As Date = Nothing) As Date
    ' A null provider raises ArgumentException rather than ArgumentNullException, as in Delete,
    ' InUse, LoadById, CheckName and the recycle bin count.
    If (provider Is Nothing) Then
      Throw New ArgumentException("provider")
    End If

    ' All argument values, including the -1 and 99 defaults, are passed unchanged to the provider,
    ' which does the whole calculation.
    Return provider.AutomaticDiscardingCode.GetDiscardingDate(tableId, recordId, useParentStructure, optionalAutomaticDiscardingCodeId, optionalDate, optionalParentTableId, optionalParentRecordId, optionalFileStatusId, optionalDocumentDate)
  End Function


#End Region

  ''' <summary>
  ''' Convert enums for PeriodType to singles or multiple strings depending on which value PeriodNumber has
  ''' </summary>
  Private Function PeriodToString() As String

    ' Only exactly 1 takes the singular form; 0 and negative numbers fall to the plural label.
    If Me.PeriodNumber = 1 Then
      Return PeriodTypeToStringSingle(Me.Period).ToLower()
    Else
      Return PeriodTypeToStringMultiple(Me.Period).ToLower()
    End If

  End Function

#Region "XML"

  ''' <summary>
  ''' Serializes this instance to the provided parent element.
  ''' </summary>
  ''' <param name="parentElement">Parent element to append this element to.</param>
  ''' <returns>Appended element.</returns>
  Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement
    Dim element As XmlElement = MyBase.ToXml(parentElement)

    SetAttribute(element, "automaticDiscardingCodeId", Me.AutomaticDiscardingCodeId)
    SetAttribute(element, "name", Me.Name)
    SetAttribute(element, "period", CInt(Me.Period))
    SetAttribute(element, "periodNumber", Me.PeriodNumber)
    SetAttribute(element, "enabled", Me.Enabled)
    SetAttribute(element, "isPredefined", Me.IsPredefined)
    SetAttribute(element, "position", Me.Position)
    SetAttribute(element, "discardTrigger", CInt(Me.DiscardTrigger))

    ' Optional values are written only when positive or non-empty. FromXml then leaves the
    ' property defaults (0, False, Nothing) in place, so the round trip gives the same values.
    If Me.FileStatusId > 0 Then
      SetAttribute(element, "fileStatusId", Me.FileStatusId)
    End If
    If Me.RemoveEmptyFolderStructure Then
      SetAttribute(element, "removeEmptyFolderStructure", Me.RemoveEmptyFolderStructure)
    End If
    If Not String.IsNullOrEmpty(Me.FileStatusName) Then
      SetAttribute(element, "fileStatusName", Me.FileStatusName)
    End If
    If Me.DatePickerId > 0 Then
      SetAttribute(element, "datePickerId", Me.DatePickerId)
    End If

    ' Created and LastEdited are always written, even when unset, which leaves them at the default
    ' Date.
    SetAttribute(element, "created", Me.Created)
    If Me.CreatedBy > 0 Then
      SetAttribute(element, "createdBy", Me.CreatedBy)
    End If
    If Not String.IsNullOrEmpty(Me.CreatedBy_Name) Then
      SetAttribute(element, "createdBy_Name", Me.CreatedBy_Name)
    End If
    If Not String.IsNullOrEmpty(Me.CreatedBy_DisplayName) Then
      SetAttribute(element, "createdBy_DisplayName", Me.CreatedBy_DisplayName)
    End If

    SetAttribute(element, "lastEdited", Me.LastEdited)
    If Me.LastEditedBy > 0 Then
      SetAttribute(element, "lastEditedBy", Me.LastEditedBy)
    End If
    If Not String.IsNullOrEmpty(Me.LastEditedBy_Name) Then
      SetAttribute(element, "lastEditedBy_Name", Me.LastEditedBy_Name)
    End If
    If Not String.IsNullOrEmpty(Me.LastEditedBy_DisplayName) Then
      SetAttribute(element, "lastEditedBy_DisplayName", Me.LastEditedBy_DisplayName)
    End If

    Return element
  End Function
  ''' <summary>
  ''' Deserializes an XML element into a AutomaticDiscardingCode instance.
  ''' </summary>
  ''' <param name="provider">Current Provider instance.</param>
  ''' <param name="currentElement">XML element to read data from</param>
  ''' <returns>AutomaticDiscardingCode instance</returns>
  Public Shared Overloads Function FromXml(provider As Provider, currentElement As XmlElement) As AutomaticDiscardingCode
    ' The element name must be exactly the class name "AutomaticDiscardingCode", otherwise
    ' ArgumentException.
    If currentElement.Name <> GetType(AutomaticDiscardingCode).Name Then
      Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(AutomaticDiscardingCode).Name, currentElement.Name))
    End If

    Dim target As New AutomaticDiscardingCode(provider)
    With target
      ' These core attributes are read unconditionally. The attributes below are only applied when
      ' present, so their property defaults survive otherwise.
      .AutomaticDiscardingCodeId = GartaNia.Fundamentals.SerializableObject.GetInteger(currentElement, "automaticDiscardingCodeId")
      .Name = GartaNia.Fundamentals.SerializableObject.GetString(currentElement, "name")
      .Period = CType(GartaNia.Fundamentals.SerializableObject.GetInteger(currentElement, "period"), PeriodType)
      .PeriodNumber = GartaNia.Fundamentals.SerializableObject.GetInteger(currentElement, "periodNumber")
      .Enabled = GartaNia.Fundamentals.SerializableObject.GetBoolean(currentElement, "enabled")
      .IsPredefined = GartaNia.Fundamentals.SerializableObject.GetBoolean(currentElement, "isPredefined")
      .Position = GartaNia.Fundamentals.SerializableObject.GetInteger(currentElement, "position")
      If currentElement.HasAttribute("discardTrigger") Then
        .DiscardTrigger = CType(GartaNia.Fundamentals.SerializableObject.GetInteger(currentElement, "discardTrigger"), DiscardTriggerType)
      End If
      If currentElement.HasAttribute("fileStatusId") Then
        .FileStatusId = GartaNia.Fundamentals.SerializableObject.GetInteger(currentElement, "fileStatusId")
      End If
      If currentElement.HasAttribute("removeEmptyFolderStructure") Then
        .RemoveEmptyFolderStructure = GartaNia.Fundamentals.SerializableObject.GetBoolean(currentElement, "removeEmptyFolderStructure")
      End If
      If currentElement.HasAttribute("fileStatusName") Then
        .FileStatusName = GartaNia.Fundamentals.SerializableObject.GetString(currentElement, "fileStatusName")
      End If
      If currentElement.HasAttribute("datePickerId") Then
        .DatePickerId = GartaNia.Fundamentals.SerializableObject.GetInteger(currentElement, "datePickerId")
      End If

      If currentElement.HasAttribute("created") Then
        .Created = GartaNia.Fundamentals.SerializableObject.GetDate(currentElement, "created")
      End If
      If currentElement.HasAttribute("createdBy") Then
        .CreatedBy = GartaNia.Fundamentals.SerializableObject.GetInteger(currentElement, "createdBy")
      End If
      If currentElement.HasAttribute("createdBy_Name") Then
        .CreatedBy_Name = GartaNia.Fundamentals.SerializableObject.GetString(currentElement, "createdBy_Name")
      End If
      If currentElement.HasAttribute("createdBy_DisplayName") Then
        .CreatedBy_DisplayName = GartaNia.Fundamentals.SerializableObject.GetString(currentElement, "createdBy_DisplayName")
      End If

      If currentElement.HasAttribute("lastEdited") Then
        .LastEdited = GartaNia.Fundamentals.SerializableObject.GetDate(currentElement, "lastEdited")
      End If
      If currentElement.HasAttribute("lastEditedBy") Then
        .LastEditedBy = GartaNia.Fundamentals.SerializableObject.GetInteger(currentElement, "lastEditedBy")
      End If
      If currentElement.HasAttribute("lastEditedBy_Name") Then
        .LastEditedBy_Name = GartaNia.Fundamentals.SerializableObject.GetString(currentElement, "lastEditedBy_Name")
      End If
      If currentElement.HasAttribute("lastEditedBy_DisplayName") Then
        .LastEditedBy_DisplayName = GartaNia.Fundamentals.SerializableObject.GetString(currentElement, "lastEditedBy_DisplayName")
      End If
    End With
    Return target
  End Function

  ''' <summary>
  ''' Deserializes an XML element into a AutomaticDiscardingCode instance.
  ''' </summary>
  ''' <param name="parentElement">XML element to read data from</param>
  ''' <param name="nodeName">Name of the node that contains AutomaticDiscardingCode children</param>
  ''' <returns>AutomaticDiscardingCode instance</returns>
  ''' <remarks>If the nodeName cannot be found in parent element then a new instance of AutomaticDiscardingCode is returned</remarks>
  Public Shared Overloads Function FromXml(provider As Provider, parentElement As XmlElement, nodeName As String) As AutomaticDiscardingCode
    ' GetElementsByTagName searches all descendants, so the first match anywhere below
    ' parentElement is used. A missing node gives a fresh default instance rather than an
    ' exception.
    Dim childElements As XmlNodeList = parentElement.GetElementsByTagName(nodeName)
    If childElements.Count = 0 OrElse childElements(0).Name <> nodeName Then
      Return New AutomaticDiscardingCode(provider)
    End If
    ' The first child of the matched node must be the object element itself. CType throws
    ' InvalidCastException if it is a text or whitespace node.
    Dim firstNodeElement As XmlElement = CType(childElements(0).FirstChild, XmlElement)
    Return FromXml(provider, firstNodeElement)
  End Function

  ''' <summary>
  ''' Deserializes an XML string into a AutomaticDiscardingCode instance.
  ''' </summary>
  ''' <param name="provider">Current Provider instance.</param>
  ''' <param name="xmlString">XML string object to read data from</param>
  ''' <returns>AutomaticDiscardingCode instance</returns>
  Public Shared Overloads Function FromXmlString(provider As Provider, xmlString As String) As AutomaticDiscardingCode
    Dim doc As New XmlDocument()
    ' With no resolver, external entities or DTDs referenced by the string are not fetched while
    ' parsing.
    doc.XmlResolver = Nothing
    doc.LoadXml(xmlString)
    ' Expects a root named "object" whose first child element is the serialized code. TryCast
    ' yields Nothing when there is no such child.
    Dim element As XmlElement = TryCast(doc.SelectSingleNode("/object/*"), XmlElement)
    Return FromXml(provider, element)
  End Function

#End Region

#End Region

  Public Overrides Function ToString() As String
    ' Lists and combo boxes show the label-translated name, or empty for the blank entry.
    Return DisplayName
  End Function

End Class
End Namespace
