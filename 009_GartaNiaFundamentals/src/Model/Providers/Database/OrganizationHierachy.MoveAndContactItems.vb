' Reads organisation hierarchy items from the database and turns them into provider objects. Each
' loader opens a typed reader over a row source and walks it with Read. For each row it builds the
' matching item (document, file, folder or organisational unit) on the shared DatabaseProvider,
' and FillProperties copies the row's columns into it. The reader is closed in a Finally block.
' The contact loader also reads the explorer view's columns once, then fills those columns for
' every item and sorts the result. The Move overrides do nothing here, and the shared
' GetSystemFieldValue overloads turn one built-in field of an item into display text.
Imports GartaNia.Fundamentals.Model.HierachyItems
Imports GartaNia.Fundamentals.Model.HierachyItems.Organization
Imports GartaNia.Fundamentals.Model.Explorers

Namespace Model.Providers.Database
  Partial Public Class OrganizationHierachy
    Inherits GartaNia.Fundamentals.Model.Providers.OrganizationHierachy

    ''' <summary>
    ''' Returns templates and template folders found by the title search under rootId, in reader
    ''' order. A Template row becomes a Document, and a TemplateFolder or TemplateTree row becomes a
    ''' TemplateFolder. Rows of any other type are left out. No matching rows give an empty list,
    ''' not Nothing.
    ''' </summary>
    Public Overrides Function LoadTemplatesByTitleAndRoot(searchFor As String, rootId As Integer) As GartaNiaObjectList(Of HierarchyItem)
      Dim result As GartaNiaObjectList(Of HierarchyItem) = New GartaNiaObjectList(Of HierarchyItem)
      Dim data As OrganizationHierachy_LoadTemplatesByTitleAndRoot

      ' data is a local and so starts as Nothing. That lets the Finally test skip Close when the
      ' row source call or the reader constructor throws before data is assigned.
      Try
        data = New OrganizationHierachy_LoadTemplatesByTitleAndRoot(OrganizationHierachy_LoadTemplatesByTitleAndRoot_DR(searchFor, rootId))

        While data.Read
          ' An undefined NodeType code leaves this variable at the enum's zero value. Such a row
          ' is kept only if a matched member has value zero; otherwise the Select below drops it
          ' without error.
          Dim currentNodeType As Enums.NodeType = Nothing
          If [Enum].IsDefined(GetType(Enums.NodeType), data.NodeType) Then
            currentNodeType = CType(data.NodeType, Enums.NodeType)
          End If

          Select Case currentNodeType
            Case Enums.NodeType.Template
              Dim doc As HierachyItems.Organization.Document = New HierachyItems.Organization.Document(DatabaseProvider)
              FillProperties(doc, data)
              result.Add(doc)

            ' Both folder-like node types produce the same TemplateFolder class, so callers cannot
            ' tell a template tree from a template folder by type alone.
            Case Enums.NodeType.TemplateFolder, Enums.NodeType.TemplateTree
              Dim folder As HierachyItems.Organization.TemplateFolder = New HierachyItems.Organization.TemplateFolder(DatabaseProvider)
              FillProperties(folder, data)
              result.Add(folder)
          End Select
        End While

      Finally
        ' Closing here runs after the last row, after an exception from FillProperties and after
        ' an early failure, so the reader is released on every path. The loaders below use the
        ' same pattern.
        If Not data Is Nothing Then data.Close()
      End Try

      Return result
    End Function

    ''' <summary>
    ''' Lists the file rows linked to the contact account. There is no type check, so every row read
    ''' becomes a File.
    ''' </summary>
    Public Overrides Function LoadFilesByContactAccount(account As String) As GartaNiaObjectList(Of HierarchyItem)
      Dim result As GartaNiaObjectList(Of HierarchyItem) = New GartaNiaObjectList(Of HierarchyItem)
      Dim data As OrganizationHierachy_LoadFilesByContactAccount

      Try
        ' account goes to the row source unchanged; there is no trimming or empty-value check
        ' here.
        data = New OrganizationHierachy_LoadFilesByContactAccount(OrganizationHierachy_LoadFilesByContactAccount_DR(account))

        While data.Read()
          Dim file As HierachyItems.Organization.File = New HierachyItems.Organization.File(DatabaseProvider)
          FillProperties(file, data)
          'Loaded as OU child...
          file.IsShortCut = False
          result.Add(file)
        End While
      Finally
        If Not data Is Nothing Then data.Close()
      End Try

      Return result
    End Function

    ''' <summary>
    ''' Loads the files and documents tied to a contact and fills their explorer view columns. The
    ''' part ids and tableId go only to the row source, and explorerViewId picks the column set. The
    ''' date, time, offset and culture arguments are passed on for formatting column values, and
    ''' cultureName is also passed to the sort.
    ''' </summary>
    Public Overrides Function LoadHierarchyItemsForContact(contactId As Integer, partIdForFile As Integer, partIdForDocument As Integer,
                                                           explorerViewId As Integer, dateFormat As String, timeFormat As String,
                                                           localOffsetHoursSummer As Integer, localOffsetHoursWinter As Integer, tableId As Integer, cultureName As String) As GartaNiaObjectList(Of HierarchyItem)
      Dim data As OrganizationHierarchy_LoadHierarchyItemsForContact
      Dim extractors As FieldExtractorCache
      Dim result As GartaNiaObjectList(Of HierarchyItem) = New GartaNiaObjectList(Of HierarchyItem)
      Dim onlyBuiltInFieldsPresent As Boolean
      Dim controlTypeById As Dictionary(Of String, Enums.Designer.BaseFieldType)
      Dim Columns As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Explorers.ExplorerColumnDescriptor)
      Dim SortColumns As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Explorers.ExplorerColumnDescriptor)
      Dim explorerViewRowCount As Integer
      Dim metafieldList As GartaNiaObjectList(Of Fundamentals.Model.MetaForms.Field)
      Dim builtInFields As GartaNiaObjectList(Of GartaNia.Fundamentals.Enums.Designer.BuiltInField)

      Try
        data = New OrganizationHierarchy_LoadHierarchyItemsForContact(OrganizationHierarchy_LoadHierarchyItemsForContact_DR(contactId, partIdForFile, partIdForDocument, tableId))

        ' These collections are created before the view lookup below, which receives them as
        ' arguments. They must exist even when that lookup is skipped, because every row's fill
        ' call reads them.
        onlyBuiltInFieldsPresent = False
        controlTypeById = New Dictionary(Of String, Enums.Designer.BaseFieldType)
        Columns = New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Explorers.ExplorerColumnDescriptor)
        SortColumns = New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Explorers.ExplorerColumnDescriptor)
        explorerViewRowCount = 0
        metafieldList = New GartaNiaObjectList(Of Fundamentals.Model.MetaForms.Field)

        ' Column data is read only when the contact user list supports a column view. Otherwise
        ' Columns, SortColumns and controlTypeById stay empty, explorerViewRowCount stays 0, and the later
        ' fill calls get no columns to populate.
        If Fundamentals.Model.Explorers.ExplorerView.SupportsColumnView(Enums.NodeType.OU_ContactUserList) Then
          ' This single lookup per call receives the column and sort collections that every row's
          ' fill call and the final sort read afterwards.
          GetExplorerViewInformation(DatabaseProvider, explorerViewId, Columns, SortColumns, controlTypeById, onlyBuiltInFieldsPresent, explorerViewRowCount, metafieldList, builtInFields, False)
        End If

        ' One extractor cache per call is shared by every row so the extractors are not rebuilt
        ' for each item.
        extractors = New FieldExtractorCache(DatabaseProvider)

        While data.Read
          ' A row is skipped when result already holds an organisational unit with this id. The
          ' test scans the whole list for every row, so the cost grows with the square of the row
          ' count.
          If result.Where(Function(x) (x.Id = data.Id) AndAlso (TypeOf x Is HierachyItems.Organization.OrganizationalUnit)).Count() <= 0 Then
            ' Rows are sorted out by table id, not by node type: tblFile rows become File items
            ' and tblDocument rows become Document items.
            Select Case data.TableId
              Case Enums.TableId.tblFile
                Dim file As HierachyItems.Organization.File = New HierachyItems.Organization.File(DatabaseProvider)
                FillProperties(file, data)
                ' The file goes in the second item slot and the other item slots are Nothing. The
                ' document branch below uses the first slot instead and passes the same remaining
                ' arguments.
                FillCustomColumnsProperties(Nothing, file, Nothing, Nothing, Columns, controlTypeById, onlyBuiltInFieldsPresent, dateFormat, timeFormat, explorerViewRowCount, localOffsetHoursSummer, localOffsetHoursWinter, cultureName, extractors, DatabaseProvider, metafieldList, builtInFields, False)
                'Loaded as OU child...
                file.IsShortCut = False
                result.Add(file)

              Case Enums.TableId.tblDocument
                Dim doc As HierachyItems.Organization.Document = New HierachyItems.Organization.Document(DatabaseProvider)
                FillProperties(doc, data)
                FillCustomColumnsProperties(doc, Nothing, Nothing, Nothing, Columns, controlTypeById, onlyBuiltInFieldsPresent, dateFormat, timeFormat, explorerViewRowCount, localOffsetHoursSummer, localOffsetHoursWinter, cultureName, extractors, DatabaseProvider, metafieldList, builtInFields, False)
                result.Add(doc)

              ' Any other table id stops the whole load with NotImplementedException and discards
              ' the items already built. The Finally block still closes the reader. The message
              ' shows the enum member name of the id.
              Case Else
                Throw New NotImplementedException(String.Format("Not implemented NodeType for {0} yet.", DirectCast(data.TableId, Enums.TableId).ToString))
            End Select
          End If
        End While

        ' Sorting runs only for a positive view id. For a view id of zero or below, the items keep
        ' the order in which the reader returned them.
        If explorerViewId > 0 Then
          result.Sort(SortColumns, False, cultureName)
        End If

      Finally
        If Not data Is Nothing Then data.Close()
      End Try

      Return result
    End Function

    ''' <summary>
    ''' Returns the top organisational unit by asking for OU rows under parent id 0. It reads with
    ''' If rather than While, so only the first row is used, and it returns Nothing when there are
    ''' no rows.
    ''' </summary>
    Public Overrides Function LoadOrganizationRoot() As HierachyItems.Organization.OrganizationalUnit
      Dim parent As HierachyItems.Organization.OrganizationalUnit = Nothing
      Dim data As OrganizationHierachy_LoadOUsByParent

      Try
        data = New OrganizationHierachy_LoadOUsByParent(OrganizationHierachy_LoadOUsByParent_DR(0, Enums.NodeType.OU_OrganizationalUnit))

        If data.Read Then
          parent = New HierachyItems.Organization.OrganizationalUnit(DatabaseProvider)
          FillProperties(parent, data)
        End If

      Finally
        If Not data Is Nothing Then data.Close()
      End Try

      Return parent
    End Function

    ''' <summary>
    ''' Lists documents of one mail list type. dateFrom and dateTo go only to the row source; their
    ''' range and order are not checked here.
    ''' </summary>
    Public Overrides Function LoadDocumentsByMailListTypeId(mailListTypeId As Integer, dateFrom As Date, dateTo As Date) As GartaNiaObjectList(Of HierarchyItem)
      Dim result As GartaNiaObjectList(Of HierarchyItem) = New GartaNiaObjectList(Of HierarchyItem)
      Dim data As OrganizationHierachy_LoadDocumentsByParent

      Try
        ' The reader type used for documents by parent also reads this row source, so these rows
        ' are mapped through the same column layout.
        data = New OrganizationHierachy_LoadDocumentsByParent(OrganizationHierachy_LoadDocumentsByMailListTypeId_DR(mailListTypeId, dateFrom, dateTo))

        While data.Read
          Dim doc As HierachyItems.Organization.Document = New HierachyItems.Organization.Document(DatabaseProvider)
          ' This loader uses the FillProperties overload that also takes an email group type and a
          ' flag, passing Undefined and False, and then sets IsShortCut to False itself.
          FillProperties(doc, data, Enums.EmailGroupType.Undefined, False)
          doc.IsShortCut = False
          result.Add(doc)
        End While

      Finally
        If Not data Is Nothing Then data.Close()
      End Try

      Return result
    End Function

    ''' <summary>
    ''' Every Move overload in this class has an empty body. A call through this provider leaves
    ''' both item and destination unchanged and raises no error.
    ''' </summary>
    Public Overrides Sub Move(item As HierachyItems.Organization.Document, destination As HierachyItems.Organization.Document)
      'This is localized in Workflow/Lib/Providers/OUMetaData.vb
    End Sub

    Public Overrides Sub Move(item As HierachyItems.Organization.Document, destination As HierachyItems.Organization.File)
      'This is localized in Workflow/Lib/Providers/OUMetaData.vb
    End Sub

    Public Overrides Sub Move(item As HierachyItems.Organization.Document, destination As HierachyItems.Organization.FileFolder)
      'This is localized in Workflow/Lib/Providers/OUMetaData.vb
    End Sub

    Public Overrides Sub Move(item As HierachyItems.Organization.File, destination As HierachyItems.Organization.File)
      'This is localized in Workflow/Lib/Providers/OUMetaData.vb
    End Sub

    Public Overrides Sub Move(item As HierachyItems.Organization.FileFolder, destination As HierachyItems.Organization.File)
      'This is localized in Workflow/Lib/Providers/OUMetaData.vb
    End Sub

    Public Overrides Sub Move(item As HierachyItems.Organization.FileFolder, destination As HierachyItems.Organization.FileFolder)
      'This is localized in Workflow/Lib/Providers/OUMetaData.vb
    End Sub

    Public Overrides Sub Move(item As HierachyItems.Organization.OrganizationalUnit, destination As HierachyItems.Organization.OrganizationalUnit)
      'This is localized in Workflow/Lib/Providers/OUMetaData.vb
    End Sub

    Public Overrides Sub Move(item As HierachyItems.Organization.OrganizationalUnitFolder, destination As HierachyItems.Organization.OrganizationalUnit)
      'This is localized in Workflow/Lib/Providers/OUMetaData.vb
    End Sub

    Public Overrides Sub Move(item As HierachyItems.Organization.OrganizationalUnitFolder, destination As HierachyItems.Organization.OrganizationalUnitFolder)
      'This is localized in Workflow/Lib/Providers/OUMetaData.vb
    End Sub

    ''' <summary>
    ''' Turns one built-in field of an organisational unit into display text. Created and LastEdited
    ''' are shifted by the hour offsets and formatted as date and time. CreatedBy, LastEditedBy and
    ''' Description return the stored values, and Name returns DisplayName. NodeClass returns a sort
    ''' class number as text.
    ''' </summary>
    Private Shared Function GetSystemFieldValue(enumValue As Enums.Designer.BuiltInField,
                                                OU As HierachyItems.Organization.OrganizationalUnit,
                                                localOffsetHoursSummer As Integer,
                                                localOffsetHoursWinter As Integer,
                                                dateFormat As String,
                                                timeFormat As String) As String
      Select Case enumValue
        Case Enums.Designer.BuiltInField.Created
          ' Both offsets go to AddLocalOffsetHours, which decides the shift. The shifted value is
          ' formatted twice, once with dateFormat and once with timeFormat, and the two parts are
          ' joined by one space. With "dd.MM.yyyy" and "HH:mm" the result has the form "dd.MM.yyyy
          ' HH:mm", filled from the same shifted moment.
          Dim _datetime As Date = Global.GartaNia.Workflow.ActivitiesV1.UITypeEditors.Common.GartaNiaDate.AddLocalOffsetHours(OU.Created, localOffsetHoursSummer, localOffsetHoursWinter)
          Return _datetime.ToString(dateFormat) & " " & _datetime.ToString(timeFormat)
        Case Enums.Designer.BuiltInField.CreatedBy
          Return OU.CreatedBy_Name
        Case Enums.Designer.BuiltInField.Description
          Return OU.Description
        Case Enums.Designer.BuiltInField.LastEdited
          Dim _datetime As Date = Global.GartaNia.Workflow.ActivitiesV1.UITypeEditors.Common.GartaNiaDate.AddLocalOffsetHours(OU.LastEdited, localOffsetHoursSummer, localOffsetHoursWinter)
          Return _datetime.ToString(dateFormat) & " " & _datetime.ToString(timeFormat)
        Case Enums.Designer.BuiltInField.LastEditedBy
          Return OU.LastEditedBy_Name
        Case Enums.Designer.BuiltInField.Name
          Return OU.DisplayName
        ' These two cases have empty bodies, and Visual Basic never falls through to the next
        ' Case. Both therefore leave the Select and return the empty string below, not the
        ' NodeClass value; Case Else does the same.
        Case Enums.Designer.BuiltInField.FormName
        Case Enums.Designer.BuiltInField.FormRevisionMaxDateVigor
        Case Enums.Designer.BuiltInField.NodeClass
          ' The number comes from CorrectedNodeTypeForSorting, not from the raw node type, and is
          ' returned as decimal text. The argument is fixed, so every organisational unit gets the
          ' same string.
          Return CInt(Enums.NodeTypeExtensions.CorrectedNodeTypeForSorting(Enums.NodeType.OU_OrganizationalUnit)).ToString
        Case Else
      End Select
      Return ""
    End Function

    ''' <summary>
    ''' Same field mapping as the organisational unit overload, for a form folder. Here NodeClass
    ''' reports the FormFolder class.
    ''' </summary>
    Private Shared Function GetSystemFieldValue(enumValue As Enums.Designer.BuiltInField,
                                                formFolder As HierachyItems.Organization.FormFolder,
                                                localOffsetHoursSummer As Integer,
                                                localOffsetHoursWinter As Integer,
                                                dateFormat As String,
                                                timeFormat As String) As String
      Select Case enumValue
        Case Enums.Designer.BuiltInField.Created
          Dim _datetime As Date = Global.GartaNia.Workflow.ActivitiesV1.UITypeEditors.Common.GartaNiaDate.AddLocalOffsetHours(formFolder.Created, localOffsetHoursSummer, localOffsetHoursWinter)
          Return _datetime.ToString(dateFormat) & " " & _datetime.ToString(timeFormat)
        Case Enums.Designer.BuiltInField.CreatedBy
          Return formFolder.CreatedBy_Name
        Case Enums.Designer.BuiltInField.Description
          Return formFolder.Description
        Case Enums.Designer.BuiltInField.LastEdited
          Dim _datetime As Date = Global.GartaNia.Workflow.ActivitiesV1.UITypeEditors.Common.GartaNiaDate.AddLocalOffsetHours(formFolder.LastEdited, localOffsetHoursSummer, localOffsetHoursWinter)
          Return _datetime.ToString(dateFormat) & " " & _datetime.ToString(timeFormat)
        Case Enums.Designer.BuiltInField.LastEditedBy
          Return formFolder.LastEditedBy_Name
        Case Enums.Designer.BuiltInField.Name
          Return formFolder.DisplayName
        Case Enums.Designer.BuiltInField.FormName
        Case Enums.Designer.BuiltInField.FormRevisionMaxDateVigor
        Case Enums.Designer.BuiltInField.NodeClass
          Return CInt(Enums.NodeTypeExtensions.CorrectedNodeTypeForSorting(Enums.NodeType.FormFolder)).ToString
        Case Else
      End Select
      Return ""
    End Function

    ''' <summary>
    ''' Same field mapping for form data. Its NodeClass case also reports the FormFolder class, so
    ''' form data and form folders get the same class string.
    ''' </summary>
    Private Shared Function GetSystemFieldValue(enumValue As Enums.Designer.BuiltInField,
                                                formData As HierachyItems.Organization.FormData,
                                                localOffsetHoursSummer As Integer,
                                                localOffsetHoursWinter As Integer,
                                                dateFormat As String,
                                                timeFormat As String) As String
      Select Case enumValue
        Case Enums.Designer.BuiltInField.Created
          Dim _datetime As Date = Global.GartaNia.Workflow.ActivitiesV1.UITypeEditors.Common.GartaNiaDate.AddLocalOffsetHours(formData.Created, localOffsetHoursSummer, localOffsetHoursWinter)
          Return _datetime.ToString(dateFormat) & " " & _datetime.ToString(timeFormat)
        Case Enums.Designer.BuiltInField.CreatedBy
          Return formData.CreatedBy_Name
        Case Enums.Designer.BuiltInField.Description
          Return formData.Description
        Case Enums.Designer.BuiltInField.LastEdited
          Dim _datetime As Date = Global.GartaNia.Workflow.ActivitiesV1.UITypeEditors.Common.GartaNiaDate.AddLocalOffsetHours(formData.LastEdited, localOffsetHoursSummer, localOffsetHoursWinter)
          Return _datetime.ToString(dateFormat) & " " & _datetime.ToString(timeFormat)
        Case Enums.Designer.BuiltInField.LastEditedBy
          Return formData.LastEditedBy_Name
        Case Enums.Designer.BuiltInField.Name
          Return formData.DisplayName
        Case Enums.Designer.BuiltInField.FormName
        Case Enums.Designer.BuiltInField.FormRevisionMaxDateVigor
        Case Enums.Designer.BuiltInField.NodeClass
          Return CInt(Enums.NodeTypeExtensions.CorrectedNodeTypeForSorting(Enums.NodeType.FormFolder)).ToString
        Case Else
      End Select
      Return ""
    End Function

    ''' <summary>
    ''' Same field mapping for an organisational unit folder, whose NodeClass reports the
    ''' OU_OrganizationalUnitFolder class. FormName and FormRevisionMaxDateVigor again return the
    ''' empty string.
    ''' </summary>
    Private Shared Function GetSystemFieldValue(enumValue As Enums.Designer.BuiltInField,
                                                OUFolder As HierachyItems.Organization.OrganizationalUnitFolder,
                                                localOffsetHoursSummer As Integer,
                                                localOffsetHoursWinter As Integer,
                                                dateFormat As String,
                                                timeFormat As String) As String
      Select Case enumValue
        Case Enums.Designer.BuiltInField.Created
          Dim _datetime As Date = Global.GartaNia.Workflow.ActivitiesV1.UITypeEditors.Common.GartaNiaDate.AddLocalOffsetHours(OUFolder.Created, localOffsetHoursSummer, localOffsetHoursWinter)
          Return _datetime.ToString(dateFormat) & " " & _datetime.ToString(timeFormat)
        Case Enums.Designer.BuiltInField.CreatedBy
          Return OUFolder.CreatedBy_Name
        Case Enums.Designer.BuiltInField.Description
          Return OUFolder.Description
        Case Enums.Designer.BuiltInField.LastEdited
          Dim _datetime As Date = Global.GartaNia.Workflow.ActivitiesV1.UITypeEditors.Common.GartaNiaDate.AddLocalOffsetHours(OUFolder.LastEdited, localOffsetHoursSummer, localOffsetHoursWinter)
          Return _datetime.ToString(dateFormat) & " " & _datetime.ToString(timeFormat)
        Case Enums.Designer.BuiltInField.LastEditedBy
          Return OUFolder.LastEditedBy_Name
        Case Enums.Designer.BuiltInField.Name
          Return OUFolder.DisplayName
        Case Enums.Designer.BuiltInField.FormName
        Case Enums.Designer.BuiltInField.FormRevisionMaxDateVigor
        Case Enums.Designer.BuiltInField.NodeClass
          Return CInt(Enums.NodeTypeExtensions.CorrectedNodeTypeForSorting(Enums.NodeType.OU_OrganizationalUnitFolder)).ToString
        Case Else
      End Select
      Return ""
    End Function

  End Class
End Namespace
