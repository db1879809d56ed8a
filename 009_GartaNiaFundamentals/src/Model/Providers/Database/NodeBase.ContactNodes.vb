' Builds the lists of tree nodes that the database-backed node provider shows for address-book
' contact types, companies, persons and countries, each method returning a new GartaNiaObjectList
' for one parent id and parent node type. Some paths load model objects through the ContactType,
' Contact and Country loaders; others call stored procedures through small SqlDataReader
' factories, wrap the reader in a typed row reader and close it in a Finally block. The parent
' node type chooses the branch: RootNode parents yield contact-type nodes, ContactType parents
' yield companies and persons, and Company parents yield persons. Company and person entries pass
' through a per-user setting that decides whether synchronized contacts are listed.
Imports System.ComponentModel
Imports Microsoft.Data.SqlClient
Imports System.Diagnostics.CodeAnalysis

Imports GartaNia.CPRIntegration
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.AccessControl
Imports GartaNia.Fundamentals.Model.AddressBook
Imports GartaNia.Fundamentals.Model.Conversions
Imports GartaNia.Fundamentals.Model.Dashboard
Imports GartaNia.Fundamentals.Model.Display
Imports GartaNia.Fundamentals.Model.GartaNiaFile
Imports GartaNia.Fundamentals.Model.GDPR
Imports GartaNia.Fundamentals.Model.Images
Imports GartaNia.Fundamentals.Model.List
Imports GartaNia.Fundamentals.Model.Nodes
Imports GartaNia.Fundamentals.Model.Notifications
Imports GartaNia.Fundamentals.Model.OCR
Imports GartaNia.Fundamentals.Model.Reports
Imports GartaNia.Fundamentals.Model.Setting
Imports GartaNia.Fundamentals.Model.SignatureProfile
Imports GartaNia.Fundamentals.Model.SystemActivity
Imports GartaNia.Fundamentals.Model.Synchronizations
Imports GartaNia.Fundamentals.Model.Templates

Namespace Model.Providers.Database
   Partial Public Class NodeBase
      Inherits Providers.Nodes.NodeBase

#Region "Functions"

#Region "Private Functions"
#Region "GetLazyLoadTreeLevel"

#Region "Contact"
      ''' <summary>
      ''' Returns one leaf node per allowed contact type, optionally narrowed to the ids in
      ''' contactListString. The branch runs whenever skipRootNode is False, whatever the parent
      ''' type; only when skipRootNode is True does a non-root parent fall through to the
      ''' not-implemented exception.
      ''' </summary>
      Private Function Contact_Create(
         parentId As Integer,
         parentType As NodeType,
         contactListString As String,
         Optional skipRootNode As Boolean = False) As GartaNiaObjectList(Of Model.Nodes.NodeBase)

         Dim record As GartaNiaObjectList(Of Model.Nodes.NodeBase) = New GartaNiaObjectList(Of Model.Nodes.NodeBase)
         If parentType = NodeType.RootNode OrElse skipRootNode = False Then
            Try
               ' A Nothing or empty result returns the empty list instead of throwing, so callers
               ' get an empty tree level when the user has no allowed contact types.
               Dim allowedContactTypes As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.AddressBook.ContactType) = GartaNia.Fundamentals.Model.AddressBook.ContactType.LoadAllAllowed(DatabaseProvider)
               If allowedContactTypes Is Nothing OrElse allowedContactTypes.Count = 0 Then
                  Return record
               End If
               Dim contactIds() As String = Nothing
               ' Nothing, an empty string or "-1" leaves contactIds as Nothing, which turns the
               ' filter off. For example, "3 7" splits into "3" and "7", so only types 3 and 7 are
               ' kept. Consecutive spaces produce empty entries, which match no id.
               If String.IsNullOrEmpty(contactListString) = False AndAlso contactListString <> "-1" Then
                  contactIds = contactListString.Split(" "c)
               End If
               For Each contactTypeRecord As GartaNia.Fundamentals.Model.AddressBook.ContactType In allowedContactTypes
                  If contactIds IsNot Nothing AndAlso contactIds.Count() > 0 Then
                     ' The match is on text, against ContactTypeId.ToString(), so an entry "07"
                     ' does not select type 7.
                     If Not contactIds.Contains(contactTypeRecord.ContactTypeId.ToString()) Then
                        Continue For
                     End If
                  End If
                  Dim newItem As ContactTypeItemNode = New ContactTypeItemNode(DatabaseProvider)
                  newItem.Id = contactTypeRecord.ContactTypeId
                  newItem.Name = contactTypeRecord.Description
                  newItem.Parent = parentId
                  newItem.ParentNodeType = parentType
                  newItem.ToolTip = ""
                  newItem.ListIconId = contactTypeRecord.ListIconId
                  ' These types are leaves here, while Contact_Merge marks the same root-level
                  ' types as expandable.
                  newItem.HasChildren = False
                  record.Add(newItem)
               Next
            Catch ex As Exception
               ' A bare Throw rethrows the caught exception and keeps its original stack trace.
               Throw
            End Try
         Else
            Throw New Exception(Label.GetLabel("@General_FunctionNotYetImplemented", DatabaseProvider))
         End If

         Return record
      End Function

      ''' <summary>
      ''' True only when the resolved item is Yes. The user-level value is read first, and the
      ''' setting's default item is used when no value is stored or the stored item is NotDefined.
      ''' Each read calls Value.LoadById again, so loops that test it per record load it once per
      ''' record.
      ''' </summary>
      Public ReadOnly Property Contact_AllowEditSynchronizedSetting As Boolean
         Get
            Dim settingDropDownValueNew As GartaNia.Fundamentals.Model.Setting.Value = GartaNia.Fundamentals.Model.Setting.Value.LoadById(DatabaseProvider, SettingEnum.AllowEditSynchronizedObjectsSynchronization)
            Dim settingItem As SettingDropDownItemNew = SettingDropDownItemNew.NotDefined
            If settingDropDownValueNew IsNot Nothing Then
               ' Indexing the DropDownValueNew with TypeSetting.UserSetting picks the item stored
               ' at user level for this setting.
               settingItem = CType(settingDropDownValueNew, GartaNia.Fundamentals.Model.Setting.DropDownValueNew)(TypeSetting.UserSetting)
            End If
            If settingItem = SettingDropDownItemNew.NotDefined Then
               settingItem = GartaNia.Fundamentals.Model.Setting.DropDownValueNew.GetDefaultItemForDropDownListItem(DatabaseProvider, SettingEnum.AllowEditSynchronizedObjectsSynchronization)
            End If
            Return settingItem = SettingDropDownItemNew.Yes
         End Get
      End Property

      ''' <summary>
      ''' Serves two tree levels. A root parent gives expandable contact-type nodes. A ContactType
      ''' parent gives the companies of that type as leaves. Any other parent type returns the empty
      ''' list without throwing.
      ''' </summary>
      Private Function Contact_Merge(
                                    parentId As Integer,
                                    parentType As NodeType) As GartaNiaObjectList(Of Model.Nodes.NodeBase)

         Dim record As GartaNiaObjectList(Of Model.Nodes.NodeBase) = New GartaNiaObjectList(Of Model.Nodes.NodeBase)
         If parentType = NodeType.RootNode Then

            Try
               Dim allowedContactTypes As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.AddressBook.ContactType) = GartaNia.Fundamentals.Model.AddressBook.ContactType.LoadAllAllowed(DatabaseProvider)
               If allowedContactTypes Is Nothing OrElse allowedContactTypes.Count = 0 Then
                  Return record
               End If
               For Each contactTypeRecord As GartaNia.Fundamentals.Model.AddressBook.ContactType In allowedContactTypes
                  Dim newItem As ContactTypeItemNode = New ContactTypeItemNode(DatabaseProvider)
                  newItem.Id = contactTypeRecord.ContactTypeId
                  newItem.Name = contactTypeRecord.Description
                  newItem.Parent = parentId
                  newItem.ParentNodeType = parentType
                  newItem.ListIconId = contactTypeRecord.ListIconId
                  newItem.ToolTip = ""
                  ' HasChildren is True so the tree can expand each type, which calls back here
                  ' with parentType ContactType.
                  newItem.HasChildren = True
                  record.Add(newItem)
               Next
            Catch ex As Exception
               Throw
            End Try

         ElseIf parentType = NodeType.ContactType Then

            ' Loads standalone contacts from the Company table for the contact type in parentId.
            ' The boolean flags are passed through as given, and the result is filtered again by
            ' Type below.
            Dim records As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.AddressBook.Contact) = Global.GartaNia.Fundamentals.Model.AddressBook.Contact.LoadStandaloneContactsByContactTypeId(DatabaseProvider, TableId.Company, parentId, True, False, True, False, True)

            For Each contactRecord As GartaNia.Fundamentals.Model.AddressBook.Contact In records
               If contactRecord.Type = NodeType.Company Then
                  ' A contact with a non-empty SynchronizeIdentifier is listed only when the
                  ' setting allows editing synchronized objects. Contacts without an identifier
                  ' are always listed.
                  If Contact_AllowEditSynchronizedSetting OrElse String.IsNullOrEmpty(contactRecord.SynchronizeIdentifier) Then
                     Dim newItem As CompanyNode = CompanyNode.Create(DatabaseProvider, CType(contactRecord, GartaNia.Fundamentals.Model.AddressBook.Company))
                     newItem.Parent = parentId
                     newItem.ParentNodeType = parentType
                     newItem.ToolTip = ""
                     ' Companies are leaves in this list, while Contact_AttachPerson lets them
                     ' expand into their persons.
                     newItem.HasChildren = False
                     record.Add(newItem)
                  End If

               End If
            Next

         End If

         Return record
      End Function

      ''' <summary>
      ''' Returns the allowed contact types as leaf nodes, with no id filter. It supports only a
      ''' root parent; every other parent type throws the localized not-implemented message.
      ''' </summary>
      Private Function Contact_Move(
                                  parentId As Integer,
                                  parentType As NodeType) As GartaNiaObjectList(Of Model.Nodes.NodeBase)

         Dim record As GartaNiaObjectList(Of Model.Nodes.NodeBase) = New GartaNiaObjectList(Of Model.Nodes.NodeBase)
         If parentType = NodeType.RootNode Then

            Try
               Dim allowedContactTypes As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.AddressBook.ContactType) = GartaNia.Fundamentals.Model.AddressBook.ContactType.LoadAllAllowed(DatabaseProvider)
               If allowedContactTypes Is Nothing OrElse allowedContactTypes.Count = 0 Then
                  Return record
               End If
               For Each contactTypeRecord As GartaNia.Fundamentals.Model.AddressBook.ContactType In allowedContactTypes
                  Dim newItem As ContactTypeItemNode = New ContactTypeItemNode(DatabaseProvider)
                  newItem.Id = contactTypeRecord.ContactTypeId
                  newItem.Name = contactTypeRecord.Description
                  newItem.Parent = parentId
                  newItem.ParentNodeType = parentType
                  newItem.ToolTip = ""
                  newItem.ListIconId = contactTypeRecord.ListIconId
                  newItem.HasChildren = False
                  record.Add(newItem)
               Next
            Catch ex As Exception
               Throw
            End Try
         Else
            Throw New Exception(Label.GetLabel("@General_FunctionNotYetImplemented", DatabaseProvider))
         End If

         Return record
      End Function

#End Region

#Region "ContactTypeItemNode"
      ''' <summary>
      ''' Reads tree levels straight from stored procedures instead of model loaders. A root parent
      ''' lists the allowed contact types. A ContactType parent lists the contacts of that type,
      ''' mixing companies and persons. Any other parent type throws.
      ''' </summary>
      Private Function ContactTypeItemNode_LoadTreeLevel(parentId As Integer, parentType As NodeType) As GartaNiaObjectList(Of Model.Nodes.NodeBase)
         Dim datarecord As GartaNiaObjectList(Of Model.Nodes.NodeBase) = New GartaNiaObjectList(Of Model.Nodes.NodeBase)
         If parentType = NodeType.RootNode Then
            ' The column-view setting is resolved once per call, before the loop, and applied to
            ' every row.
            Dim showUserColumnSetting As [Boolean] = CType(Settings.AllSettings(SettingEnum.NodesListColumnViewInListStandard).Value, DropDownValueNew)(TypeSetting.UserSetting) = SettingDropDownItemNew.Yes
            Dim dr As ContactTypeItemNodeTreeLevel = Nothing
            Try
               ' The reader is created inside the Try so the Finally closes it even if a row
               ' fails. Because the reader was opened with CloseConnection, closing it also closes
               ' the SQL connection.
               dr = New ContactTypeItemNodeTreeLevel(ContactTypeItemNodeTreeLevel_DR(parentId, parentType))
               While dr.Read()
                  Dim objectData As ContactTypeItemNode = New ContactTypeItemNode(DatabaseProvider)
                  ContactTypeItemNode_FillProperties(objectData, dr)
                  objectData.Parent = parentId
                  objectData.ParentNodeType = parentType
                  objectData.ToolTip = ""
                  objectData.HasChildren = False
                  ' The user's column view replaces the type's default only when the setting is
                  ' Yes and the user value is positive. For example, ColumnView 2 with
                  ' UserColumnView 5 gives 5, while UserColumnView 0 keeps 2.
                  If showUserColumnSetting AndAlso objectData.UserColumnView > 0 Then
                     objectData.ColumnView = objectData.UserColumnView
                  End If
                  datarecord.Add(objectData)
               End While
            Finally
               If dr IsNot Nothing Then
                  dr.Close()
               End If
            End Try
            Return datarecord
         ElseIf parentType = NodeType.ContactType Then
            ' TableId.Contact selects the contact rows for the type; each row's own TableId then
            ' tells companies apart from persons.
            Dim dr As LoadByContactTypeId = New LoadByContactTypeId(LoadByContactTypeId_DR(TableId.Contact, parentId))
            Try
               While dr.Read()
                  ' Companies are expandable and persons are leaves. A row from any other table
                  ' throws in the middle of reading, and the Finally still closes the reader.
                  If dr.TableId = TableId.Company Then
                     Dim objectData As CompanyNode = New CompanyNode(Me.Provider)
                     objectData.Id = dr.ContactId
                     objectData.Name = dr.DisplayName
                     objectData.Parent = parentId
                     objectData.ParentNodeType = parentType
                     objectData.ToolTip = ""
                     objectData.HasChildren = True
                     datarecord.Add(objectData)
                  ElseIf dr.TableId = TableId.Person Then
                     Dim objectData As PersonNode = New PersonNode(Me.Provider)
                     objectData.Id = dr.ContactId
                     objectData.Name = dr.DisplayName
                     objectData.Parent = parentId
                     objectData.ParentNodeType = parentType
                     objectData.ToolTip = ""
                     objectData.HasChildren = False
                     datarecord.Add(objectData)
                  Else
                     Throw New Exception(Label.GetLabel("@General_FunctionNotYetImplemented", DatabaseProvider))
                  End If
               End While
            Finally
               If dr IsNot Nothing Then
                  dr.Close()
               End If
            End Try
            Return datarecord
         Else
            Throw New Exception(Label.GetLabel("@General_FunctionNotYetImplemented", DatabaseProvider))
         End If
      End Function

      ''' <summary>
      ''' Copies one reader row onto a contact-type item node. The description goes through
      ''' Label.GetLabel, so it is localized as a label key, whereas Contact_Create uses the model's
      ''' Description as it is.
      ''' </summary>
      Private Sub ContactTypeItemNode_FillProperties(ByVal ObjectData As ContactTypeItemNode, ByVal dr As ContactTypeItemNodeTreeLevel)
         ObjectData.Name = Label.GetLabel(dr.Description, DatabaseProvider)
         ObjectData.Id = dr.ContactTypeId
         ObjectData.ListIconId = dr.ListIconId
         ObjectData.CompanyIconId = dr.CompanyIconId
         ObjectData.PrimaryPersonIconId = dr.PrimaryPersonIconId
         ObjectData.PersonIconId = dr.PersonIconId
         ObjectData.ColumnView = dr.ColumnViewId
         ' The user's column view is stored apart from ColumnView so that
         ' ContactTypeItemNode_LoadTreeLevel can decide, based on the setting, which one to apply.
         ObjectData.UserColumnView = dr.UserColumnViewId
      End Sub

      ''' <summary>
      ''' Runs ContactType_LoadAllAllowed for the current user and returns an open reader.
      ''' CommandBehavior.CloseConnection ties the connection's lifetime to the reader, so the
      ''' caller's Close releases both. If opening or executing fails, the connection is disposed
      ''' before the exception is rethrown.
      ''' </summary>
      Private Function ContactTypeItemNodeTreeLevel_DR(ByVal parentId As Integer, ByVal parentType As NodeType) As SqlDataReader
         Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
         Dim cm As New SqlCommand("ContactType_LoadAllAllowed", cn)
         cm.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.CurrentUser.UserId
         cm.CommandType = CommandType.StoredProcedure
         Try
            cn.Open()
            Return cm.ExecuteReader(CommandBehavior.CloseConnection)
         Catch
            cn.Dispose()
            Throw
         End Try
      End Function

      Private Function LoadByContactTypeId_DR(ByVal tableId As TableId, ByVal contactTypeId As Integer) As SqlDataReader
         Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
         Dim cm As New SqlCommand("Contact_LoadByContactTypeId", cn)
         cm.Parameters.Add("@TableId", SqlDbType.Int).Value = tableId
         cm.Parameters.Add("@ContactTypeId", SqlDbType.Int).Value = contactTypeId
         cm.Parameters.Add("@RelatedTo", SqlDbType.Int).Value = 0

         cm.CommandType = CommandType.StoredProcedure
         Try
            cn.Open()
            Return cm.ExecuteReader(CommandBehavior.CloseConnection)
         Catch
            cn.Dispose()
            Throw
         End Try
      End Function

#End Region

#Region "ContactTypeNode"
      ''' <summary>
      ''' Builds contact-type nodes only when the parent is RootNode and parentId equals 33. Unlike
      ''' the item-node variant, it reads ContactType_LoadAll, sets no ToolTip or HasChildren, and
      ''' ignores the user column view.
      ''' </summary>
      Private Function ContactTypeNode_LoadTreeLevel(ByVal parentId As Integer, ByVal parentType As NodeType) As GartaNiaObjectList(Of Model.Nodes.NodeBase)
         If parentType = NodeType.RootNode AndAlso parentId = 33 Then
            Dim datarecord As GartaNiaObjectList(Of Model.Nodes.NodeBase) = New GartaNiaObjectList(Of Model.Nodes.NodeBase)
            Dim dr As ContactTypeNodeTreeLevel = Nothing
            Try
               dr = New ContactTypeNodeTreeLevel(ContactTypeNodeTreeLevel_DR(parentId, parentType))
               While dr.Read()
                  Dim objectData As ContactTypeNode = New ContactTypeNode(DatabaseProvider)
                  ContactTypeNode_FillProperties(objectData, dr)
                  objectData.Parent = parentId
                  objectData.ParentNodeType = parentType
                  datarecord.Add(objectData)
               End While
            Finally
               If dr IsNot Nothing Then
                  dr.Close()
               End If
            End Try
            Return datarecord
         End If
      End Function

      ''' <summary>
      ''' Sets the same fields as ContactTypeItemNode_FillProperties except UserColumnView, which
      ''' this row reader does not supply.
      ''' </summary>
      Private Sub ContactTypeNode_FillProperties(ByVal ObjectData As ContactTypeNode, ByVal dr As ContactTypeNodeTreeLevel)
         ObjectData.Name = Label.GetLabel(dr.Description, DatabaseProvider)
         ObjectData.Id = dr.ContactTypeId
         ObjectData.ListIconId = dr.ListIconId
         ObjectData.CompanyIconId = dr.CompanyIconId
         ObjectData.PrimaryPersonIconId = dr.PrimaryPersonIconId
         ObjectData.PersonIconId = dr.PersonIconId
         ObjectData.ColumnView = dr.ColumnViewId
      End Sub

      ''' <summary>
      ''' Runs ContactType_LoadAll for the current user. The reader owns the connection through
      ''' CloseConnection, and the connection is disposed if opening or executing fails.
      ''' </summary>
      Private Function ContactTypeNodeTreeLevel_DR(ByVal parentId As Integer, ByVal parentType As NodeType) As SqlDataReader
         Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
         Dim cm As New SqlCommand("ContactType_LoadAll", cn)
         cm.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.CurrentUser.UserId
         cm.CommandType = CommandType.StoredProcedure
         Try
            cn.Open()
            Return cm.ExecuteReader(CommandBehavior.CloseConnection)
         Catch
            cn.Dispose()
            Throw
         End Try
      End Function
#End Region

#Region "Contact"
      ''' <summary>
      ''' Serves three tree levels. A root parent reuses Contact_Merge, so the contact types are
      ''' expandable. A ContactType parent lists the type's companies, then its standalone persons.
      ''' A Company parent lists that company's persons. Any other parent type returns the empty
      ''' list.
      ''' </summary>
      Private Function Contact_AttachPerson(
                             parentId As Integer,
                             parentType As NodeType) As GartaNiaObjectList(Of Model.Nodes.NodeBase)

         Dim returnValue As GartaNiaObjectList(Of Model.Nodes.NodeBase) = New GartaNiaObjectList(Of Model.Nodes.NodeBase)

         If parentType = NodeType.RootNode Then
            ' The new list created above is replaced by Contact_Merge's list, so any exception
            ' from Contact_Merge passes straight to the caller.
            returnValue = Contact_Merge(parentId, parentType)
         ElseIf parentType = NodeType.ContactType Then
            'alle bedrijven..
            Dim records As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.AddressBook.Contact) = Global.GartaNia.Fundamentals.Model.AddressBook.Contact.LoadStandaloneContactsByContactTypeId(DatabaseProvider, TableId.Company, parentId, True, True, False, False, True)
            For Each contactRecord As GartaNia.Fundamentals.Model.AddressBook.Contact In records
               If contactRecord.Type = NodeType.Company Then
                  If Contact_AllowEditSynchronizedSetting OrElse String.IsNullOrEmpty(contactRecord.SynchronizeIdentifier) Then
                     Dim newItem As CompanyNode = CompanyNode.Create(DatabaseProvider, CType(contactRecord, GartaNia.Fundamentals.Model.AddressBook.Company))
                     newItem.Parent = parentId
                     newItem.ParentNodeType = parentType
                     newItem.ToolTip = ""
                     ' A company can expand only when it has at least one contact person. For
                     ' example, ContactPersonsCount 0 makes it a leaf, and 2 makes it expandable
                     ' into the Company branch below.
                     newItem.HasChildren = (CType(contactRecord, GartaNia.Fundamentals.Model.AddressBook.Company).ContactPersonsCount > 0)
                     returnValue.Add(newItem)
                  End If

               End If
            Next
            'alle losse personen
            Dim persons As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.AddressBook.Contact) = Global.GartaNia.Fundamentals.Model.AddressBook.Contact.LoadStandaloneContactsByContactTypeId(DatabaseProvider, TableId.Person, parentId, True, False, False, False, True)
            ' The Type check skips any returned record that is not a person, so the cast to Person
            ' below is applied only to person records.
            For Each contactRecord As GartaNia.Fundamentals.Model.AddressBook.Contact In persons
               If contactRecord.Type = NodeType.Person Then
                  ' Uses the same synchronization rule as for companies, so a synchronized person
                  ' is hidden unless the setting permits editing synchronized objects.
                  If Contact_AllowEditSynchronizedSetting OrElse String.IsNullOrEmpty(contactRecord.SynchronizeIdentifier) Then
                     Dim newItem As PersonNode = PersonNode.Create(DatabaseProvider, CType(contactRecord, GartaNia.Fundamentals.Model.AddressBook.Person))
                     newItem.Parent = parentId
                     newItem.ParentNodeType = parentType
                     newItem.ToolTip = ""
                     newItem.HasChildren = False
                     returnValue.Add(newItem)
                  End If
               End If
            Next
         ElseIf parentType = NodeType.Company Then
            ' Loads the persons attached to the company whose id arrives as parentId, after the
            ' tree expands a company node.
            Dim records As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.AddressBook.Contact) = Global.GartaNia.Fundamentals.Model.AddressBook.Contact.LoadPersonsByCompanyId(DatabaseProvider, parentId)
            For Each contactRecord As GartaNia.Fundamentals.Model.AddressBook.Contact In records
               If contactRecord.Type = NodeType.Person Then
                  If Contact_AllowEditSynchronizedSetting OrElse String.IsNullOrEmpty(contactRecord.SynchronizeIdentifier) Then
                     Dim newItem As PersonNode = PersonNode.Create(DatabaseProvider, CType(contactRecord, GartaNia.Fundamentals.Model.AddressBook.Person))
                     newItem.Parent = parentId
                     newItem.ParentNodeType = parentType
                     newItem.ToolTip = ""
                     newItem.HasChildren = False
                     returnValue.Add(newItem)
                  End If
               End If
            Next
         End If

         Return returnValue
      End Function

#End Region

#Region "Country"
      ''' <summary>
      ''' Returns a flat list of all countries from the provider's Country.LoadAll(False), one leaf
      ''' node per country. It takes no parent arguments.
      ''' </summary>
      Private Function Country_LoadTreeLevel() As GartaNiaObjectList(Of Model.Nodes.NodeBase)
         Dim record As GartaNiaObjectList(Of Model.Nodes.NodeBase) = New GartaNiaObjectList(Of Model.Nodes.NodeBase)
         Dim tabs As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.AddressBook.Country) = DatabaseProvider.Country.LoadAll(False)
         For Each record1 As GartaNia.Fundamentals.Model.AddressBook.Country In tabs
            Dim newItem As CountryNode = New CountryNode(DatabaseProvider)
            newItem.Id = record1.CountryId
            newItem.Name = record1.Name
            ' The parent is fixed at 80 under RootNode whatever the caller expanded, so every
            ' country node reports the same parent.
            newItem.Parent = 80
            newItem.ParentNodeType = NodeType.RootNode
            newItem.ToolTip = ""
            newItem.HasChildren = False
            record.Add(newItem)
         Next
         Return record
      End Function

#End Region

#End Region

#End Region

#Region "Public Functions"

#End Region

#End Region

   End Class
End Namespace
