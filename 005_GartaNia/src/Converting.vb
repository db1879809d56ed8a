''' <summary>
''' Holds no state. Every method is a fixed lookup between designer field kinds, property fields,
''' base data types and tree node types.
''' </summary>
Public Class Converting
    ''' <summary>
    ''' Returns the property field for a designer field, or Nothing when the designer field has
    ''' none. Several designer values share one property, so the result cannot be turned back into a
    ''' single designer field.
    ''' </summary>
    Public Shared Function BuilInFieldToMsPropertyField(builtInField As GartaNia.Fundamentals.Enums.Designer.BuiltInField) As GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField
        ' Every branch of the Select below, Case Else included, assigns returnField exactly once.
        ' The single Return after End Select therefore hands back whatever the matching Case
        ' chose, and a new Case must assign it in the same way.
        Dim returnField As GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField
        ' Select Case compares builtInField with each Case from top to bottom and runs only the
        ' first match. Most Cases copy a designer value to a property of the same or a near
        ' spelling, and the comments below mark the Cases that depart from that.
        Select Case builtInField
            ' Every File_ designer field maps to a property named Project_. For example,
            ' File_Title gives Project_Title, which ConvertToBaseFieldType types as Text.
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.File_Number
                ' Project_Number is named in no list of ConvertToBaseFieldType, so a file number
                ' reaches the Case Else there and is typed Text, not Integer.
                returnField = GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.Project_Number
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.File_Title
                returnField = GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.Project_Title
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.File_Created
                ' Traced through both methods, File_Created gives Project_Created and then Date.
                ' File_CreatedBy, on the next Case, gives Project_CreatedBy and then UserPicker.
                returnField = GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.Project_Created
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.File_CreatedBy
                returnField = GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.Project_CreatedBy
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.File_LastEdited
                ' The property names for the last-edited pair put underscores between the words
                ' (Project_Last_Edited, Project_Last_Edited_By), unlike the designer names. Traced
                ' on, they give Date and UserPicker in ConvertToBaseFieldType.
                returnField = GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.Project_Last_Edited
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.File_LastEditedBy
                returnField = GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.Project_Last_Edited_By
            ' Project_DocumentCount is typed Integer in ConvertToBaseFieldType.
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.File_DocumentCount
                returnField = GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.Project_DocumentCount
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.Document_Number
                ' The document number maps to Document_Document_Number, with Document repeated. No
                ' list in ConvertToBaseFieldType names that property, so it is typed Text.
                returnField = GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.Document_Document_Number
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.Document_Title
                returnField = GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.Document_Title
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.NearestOUName
                ' NearestOUName keeps the same name on both sides and carries no File_ or
                ' Document_ prefix. Its property falls to Text in ConvertToBaseFieldType.
                returnField = GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.NearestOUName
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.Document_HasAttachment
                ' Document_HasAttachment is not listed in ConvertToBaseFieldType, so it is typed
                ' Text. The Integer list there names Document_AttachmentCount, but no designer
                ' field in this method maps to that property.
                returnField = GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.Document_HasAttachment
            ' The designer spells this CheckedOutTo and the property spells it CheckOutTo.
            ' ConvertToBaseFieldType types the property as UserPicker.
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.Document_CheckedOutTo
                returnField = GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.Document_CheckOutTo
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.Document_DocumentStore
                ' Document_Document_Store repeats Document in the property name. It is not listed
                ' in ConvertToBaseFieldType and is typed Text.
                returnField = GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.Document_Document_Store
            ' Two designer spellings map to one property, and Document_EditableDocumentType below
            ' maps to it too. The mapping is many-to-one and cannot be reversed by looking up the
            ' property.
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.Document_DocumentType, GartaNia.Fundamentals.Enums.Designer.BuiltInField.Document_Document_Type
                returnField = GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.Document_Document_Type
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.Document_Direction
                ' Document_Direction keeps its name and is in the BuiltIn list of
                ' ConvertToBaseFieldType, so a direction is typed BuiltIn rather than Text.
                returnField = GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.Document_Direction
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.Document_UsedTemplate
                ' The used template maps to Document_Used_Template, which is typed BuiltIn. The
                ' template number and the template version used, in the next two Cases, are not
                ' listed in ConvertToBaseFieldType and are typed Text.
                returnField = GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.Document_Used_Template
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.Document_Template_Number
                returnField = GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.Document_Template_Number
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.Document_Template_VersionUsed
                ' The template version used is a plain Text property. Only
                ' Document_Current_Version gets the Version base type in ConvertToBaseFieldType.
                returnField = GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.Document_Template_VersionUsed
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.Document_Created
                returnField = GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.Document_Created
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.Document_CreatedBy
                ' Document_CreatedBy maps to Document_Created_By, which is typed UserPicker.
                ' Document_CreatedBy_Description, in the MultiLineText list of
                ' ConvertToBaseFieldType, is a different property, and no designer field here maps
                ' to it.
                returnField = GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.Document_Created_By
            ' Both spellings of the last-edited designer field give the same property, which
            ' ConvertToBaseFieldType types as Date.
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.Document_LastEdited, GartaNia.Fundamentals.Enums.Designer.BuiltInField.Document_Last_Edited
                returnField = GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.Document_Last_Edited
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.Document_LastEditedBy
                ' Document_LastEditedBy maps to Document_Last_Edited_By, which
                ' ConvertToBaseFieldType types as UserPicker, matching the file-level pair above.
                returnField = GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.Document_Last_Edited_By
            ' The file journal picker maps to Project_Taxonomy, and the document one maps to
            ' Document_Journal_Items. Only Document_Journal_Items is typed BuiltIn in
            ' ConvertToBaseFieldType; Project_Taxonomy falls through to Text.
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.File_JournalPicker
                returnField = GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.Project_Taxonomy
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.Document_JournalPicker
                returnField = GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.Document_Journal_Items
            ' File_Parts maps to Project_Parties. Document_Parts, Task_Parts and Contact_Parts
            ' have no property field and return Nothing.
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.File_Parts
                ' Project_Parties is named in no list of ConvertToBaseFieldType. File_Parts
                ' therefore traces to Project_Parties and then Text.
                returnField = GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.Project_Parties
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.Document_Parts
                ' These designer fields have no property field. They give the same result as the
                ' Case Else branch.
                returnField = Nothing
            ' Document_FileSize is typed Integer in ConvertToBaseFieldType.
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.Document_FileSize
                returnField = GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.Document_FileSize
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.Document_LatestPublishedVesion_Comment
                ' The latest published version comment is a single property, not listed in
                ' ConvertToBaseFieldType. It is typed Text, not MultiLineText.
                returnField = GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.Document_LatestPublishedVesion_Comment

            ' Each Task_ designer field from here to Task_ReminderMe maps to the Task_ property of
            ' the same name, and Task_Parts below gives Nothing. The base types vary. For example,
            ' Task_Created gives Date, Task_Subject gives Text and Task_Conversation gives
            ' MultiLineText.
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.Task_Created
                returnField = GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.Task_Created
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.Task_CreatedBy
                returnField = GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.Task_CreatedBy
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.Task_Subject
                returnField = GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.Task_Subject
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.Task_Conversation
                ' Task_Conversation is one of the two properties typed MultiLineText in
                ' ConvertToBaseFieldType.
                returnField = GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.Task_Conversation
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.Task_Type
                ' Task_Type, Task_Status and Task_Priority, in this and the following Cases, are
                ' all in the BuiltIn list of ConvertToBaseFieldType.
                returnField = GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.Task_Type
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.Task_DueDate
                ' The due date and start date, and Task_FinishDate further down, all reach the
                ' Date list of ConvertToBaseFieldType.
                returnField = GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.Task_DueDate
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.Task_StartDate
                returnField = GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.Task_StartDate
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.Task_Status
                returnField = GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.Task_Status
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.Task_Priority
                returnField = GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.Task_Priority
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.Task_Fulfilled
                ' Task_Fulfilled is in the Integer list of ConvertToBaseFieldType, so it is typed
                ' as a whole number rather than as a Date or Text.
                returnField = GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.Task_Fulfilled
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.Task_AssignedTo
                ' Task_AssignedTo is typed UserPicker in ConvertToBaseFieldType, like the creator
                ' and editor properties.
                returnField = GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.Task_AssignedTo
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.Task_FinishDate
                returnField = GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.Task_FinishDate
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.Task_TotalWork
                ' Task_TotalWork and Task_ActualWork, the next Case, are the two task properties
                ' typed Double in ConvertToBaseFieldType.
                returnField = GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.Task_TotalWork
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.Task_ActualWork
                returnField = GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.Task_ActualWork
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.Task_Companies
                ' Task_Companies is not listed in ConvertToBaseFieldType and is typed Text.
                returnField = GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.Task_Companies
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.Task_Kilometers
                ' Task_Kilometers is in the Integer list of ConvertToBaseFieldType, the same base
                ' type as the counts and sizes, so it is not typed Double like the work totals.
                returnField = GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.Task_Kilometers
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.Task_PaymentInformation
                returnField = GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.Task_PaymentInformation
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.Task_ReminderList
                ' The three reminder properties and Task_PaymentInformation above are named in no
                ' list of ConvertToBaseFieldType and are all typed Text.
                returnField = GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.Task_ReminderList
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.Task_ReminderAssigned
                returnField = GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.Task_ReminderAssigned
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.Task_ReminderMe
                returnField = GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.Task_ReminderMe
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.Task_Parts
                ' Task_Parts gives Nothing, as Document_Parts and Contact_Parts do. Of the
                ' designer fields ending in Parts, only File_Parts, SearchResultView_Parts and
                ' ExplorerView_Parts map to a property.
                returnField = Nothing

            ' This shares Document_Document_Type with Document_DocumentType. The editable and
            ' plain forms therefore get the same property field and the same BuiltIn base type.
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.Document_EditableDocumentType
                returnField = GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.Document_Document_Type
            ' The mail list, daily mail and keyword fields in these three Cases have no property
            ' field. A caller gets Nothing and cannot tell them apart from an unlisted designer
            ' field by the result alone.
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.Document_MailList
                returnField = Nothing
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.Document_DailyMail
                returnField = Nothing
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.FileDocument_Keyword
                returnField = Nothing
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.Document_Published
                ' Document_Published is typed Date and Document_PublishedBy, the next Case, is
                ' typed UserPicker in ConvertToBaseFieldType.
                returnField = GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.Document_Published
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.Document_PublishedBy
                returnField = GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.Document_PublishedBy
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.Document_Status
                ' Document_Status and Project_Status, which File_Status maps to on the next Case,
                ' are both in the BuiltIn list of ConvertToBaseFieldType.
                returnField = GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.Document_Status
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.File_Status
                returnField = GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.Project_Status
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.File_FileType
                ' File_FileType maps to Project_FileType, which is typed BuiltIn, as
                ' SearchResultView_FileType is.
                returnField = GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.Project_FileType
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.File_FinishDate
                returnField = GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.Project_FinishDate
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.File_StatusChanged
                ' File_StatusChanged and File_StatusChangedBy have no property field and give
                ' Nothing, although Project_Status itself is mapped above.
                returnField = Nothing
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.File_StatusChangedBy
                returnField = Nothing
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.File_Description
                returnField = GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.Project_Description
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.Document_Description
                returnField = GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.Document_Description
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.Document_DefaultNameFormat
                ' The five document settings from here to Document_CreationPath give Nothing. No
                ' property field stands for a naming format, publishing flag, merge flag, site
                ' path or creation path.
                returnField = Nothing
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.Document_ExternalPublish
                returnField = Nothing
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.Document_DisableMerge
                returnField = Nothing
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.Document_ExternalPublishSitePath
                returnField = Nothing
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.Document_CreationPath
                returnField = Nothing
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.Document_PropertyLastEdited
                ' Document_PropertyLastEdited maps to Document_Property_Last_Edited, which is in
                ' the Date list of ConvertToBaseFieldType.
                returnField = GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.Document_Property_Last_Edited
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.CheckInComment
                ' CheckInComment carries no Document_ prefix and has no property field, so it
                ' gives Nothing.
                returnField = Nothing
            ' The contact collections for addresses, e-mail and phones map to the single primary
            ' entry only. Contact_Persons has no property field.
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.Contact_Addresses
                returnField = GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.Contact_Address_Primary
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.Contact_EmailAddresses
                returnField = GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.Contact_Email_Primary
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.Contact_Phone
                returnField = GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.Contact_Phone_Primary
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.Contact_Persons
                returnField = Nothing
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.Contact_URL
                ' Contact_URL, like most contact properties, is not listed in
                ' ConvertToBaseFieldType and is typed Text.
                returnField = GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.Contact_URL
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.Contact_Company
                ' Contact_Company maps to a Contact_ property. The Company_ properties named in
                ' the Date, UserPicker and BuiltIn lists of ConvertToBaseFieldType are different
                ' values.
                returnField = GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.Contact_Company
            ' The contact name maps to the display name property, not to a first or last name
            ' property.
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.Contact_Name
                returnField = GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.Contact_DisplayName
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.Person_FirstName
                ' Person_FirstName, Person_LastName and Person_DisplayName keep their names and
                ' are typed Text. Only the Person_ audit and contact-list properties appear in the
                ' lists of ConvertToBaseFieldType.
                returnField = GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.Person_FirstName
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.Person_LastName
                returnField = GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.Person_LastName
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.Person_DisplayName
                returnField = GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.Person_DisplayName
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.Contact_Account
                ' Contact_Account is typed Text in ConvertToBaseFieldType, unlike the UserPicker
                ' properties.
                returnField = GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.Contact_Account
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.Contact_Parts
                returnField = Nothing
            ' Contact audit fields return Nothing, although ConvertToBaseFieldType has Date and
            ' UserPicker entries for the Company_ and Person_ audit properties. Those entries are
            ' never produced by this method.
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.Contact_Created
                returnField = Nothing
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.Contact_CreatedBy
                returnField = Nothing
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.Contact_LastEdited
                returnField = Nothing
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.Contact_LastEditedBy
                returnField = Nothing
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.Form_Title
                ' The Form_ designer fields map to WfForm_ properties, a change of prefix. Traced
                ' on, WfForm_Title gives Text, the created and last-edited dates give Date, and
                ' the two By fields give UserPicker.
                returnField = GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.WfForm_Title
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.Form_Created
                returnField = GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.WfForm_Created
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.Form_CreatedBy
                returnField = GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.WfForm_CreatedBy
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.Form_LastEdited
                returnField = GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.WfForm_LastEdited
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.Form_LastEditedBy
                returnField = GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.WfForm_LastEditedBy
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.User_FirstName
                ' The User_ designer fields map to User_ properties, and no User_ property is
                ' named in any list of ConvertToBaseFieldType. Every user field that maps to a
                ' property is therefore typed Text.
                returnField = GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.User_FirstName
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.User_LastName
                returnField = GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.User_LastName
            ' User_UserName maps to User_DisplayName, not to User_Account; User_Account has its
            ' own Case below.
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.User_UserName
                returnField = GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.User_DisplayName
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.User_Initials
                returnField = GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.User_Initials
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.User_Title
                returnField = GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.User_Title

            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.User_WebPage
                ' The designer's User_WebPage maps to the property User_URL, so the two names
                ' differ.
                returnField = GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.User_URL
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.User_HomeDirectory
                ' User_HomeDirectory has no property field and gives Nothing.
                returnField = Nothing
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.User_Account
                returnField = GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.User_Account
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.User_Domain
                returnField = GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.User_Domain
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.User_Company
                returnField = GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.User_Company
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.User_Department
                returnField = GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.User_Department
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.User_Manager
                ' User_Manager gives Nothing, so a user's manager has no property field here.
                returnField = Nothing
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.User_Description
                returnField = GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.User_Description
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.User_Groups
                returnField = GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.User_GroupName
            ' Plural user fields map to a single value. Phones, addresses and e-mail give the
            ' primary entry, and User_Groups above gives User_GroupName.
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.User_Phones
                returnField = GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.User_Phone_Primary
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.User_Addresses
                returnField = GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.User_Address_Primary
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.User_EmailAddresses
                returnField = GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.User_Email_Primary
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.User_Office
                ' User_Office keeps its name and is typed Text.
                returnField = GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.User_Office
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.Contact_Position
                ' Contact_Position sits among the User_ Cases, but its place has no effect. Case
                ' order only matters for a value listed twice, and it maps to Contact_Position,
                ' which is typed Text.
                returnField = GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.Contact_Position
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.SearchResultView_Icon
                ' Each SearchResultView_ field from here to SearchResultView_Description maps to
                ' the property of the same name. Traced on, Relevance gives Double, Created and
                ' LastEdited give Date, CreatedBy and LastEditedBy give UserPicker, and the rest
                ' give Text.
                returnField = GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.SearchResultView_Icon
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.SearchResultView_Name
                returnField = GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.SearchResultView_Name
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.SearchResultView_Relevance
                ' SearchResultView_Relevance is typed Double, so a relevance such as 0.75 keeps
                ' its fraction.
                returnField = GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.SearchResultView_Relevance
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.SearchResultView_Number
                returnField = GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.SearchResultView_Number
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.SearchResultView_Title
                returnField = GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.SearchResultView_Title
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.SearchResultView_Created
                returnField = GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.SearchResultView_Created
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.SearchResultView_CreatedBy
                returnField = GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.SearchResultView_CreatedBy
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.SearchResultView_LastEdited
                returnField = GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.SearchResultView_LastEdited
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.SearchResultView_LastEditedBy
                returnField = GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.SearchResultView_LastEditedBy
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.SearchResultView_JournalPicker
                ' SearchResultView_JournalPicker keeps its own name and is typed Text, unlike
                ' Document_JournalPicker, which reaches the BuiltIn Document_Journal_Items.
                returnField = GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.SearchResultView_JournalPicker
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.SearchResultView_Parts
                returnField = GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.SearchResultView_Parts
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.SearchResultView_Status
                ' SearchResultView_Status is typed Text, while the Document_Status and
                ' Project_Status properties are typed BuiltIn.
                returnField = GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.SearchResultView_Status
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.SearchResultView_Description
                returnField = GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.SearchResultView_Description

            ' Each ExplorerView_ field in this block maps to the property of the same name, and
            ' none of those properties is listed in ConvertToBaseFieldType.
            ' ExplorerView_PublishedBy and ExplorerView_CheckedOutTo are therefore Text, while
            ' Document_PublishedBy and Document_CheckOutTo are UserPicker.
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.ExplorerView_Name
                returnField = GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.ExplorerView_Name
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.ExplorerView_Description
                returnField = GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.ExplorerView_Description
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.ExplorerView_CreatedBy
                returnField = GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.ExplorerView_CreatedBy
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.ExplorerView_LastEditedBy
                returnField = GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.ExplorerView_LastEditedBy
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.ExplorerView_Parts
                returnField = GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.ExplorerView_Parts
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.ExplorerView_PublishedBy
                returnField = GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.ExplorerView_PublishedBy
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.ExplorerView_CheckedOutTo
                ' The explorer view keeps the CheckedOutTo spelling in its property name, while
                ' the document property is spelled CheckOutTo.
                returnField = GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.ExplorerView_CheckedOutTo
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.ExplorerView_Version
                ' The explorer view's version column uses Document_Version, the same property that
                ' Document_Version maps to below. ConvertToBaseFieldType types it as Text, because
                ' only Document_Current_Version is typed Version there.
                returnField = GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.Document_Version

            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.Document_CheckOutDate
                ' Document_CheckOutDate is in the Date list of ConvertToBaseFieldType, while the
                ' document's checked-out-to user is typed UserPicker.
                returnField = GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.Document_CheckOutDate

            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.Document_DateTaken
                ' Document_DateTaken is typed Date in ConvertToBaseFieldType.
                returnField = GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.Document_DateTaken
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.SearchResultView_FileType
                ' SearchResultView_FileType is one of the SearchResultView_ properties in the
                ' BuiltIn list of ConvertToBaseFieldType, so it shares its base type with
                ' Project_FileType.
                returnField = GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.SearchResultView_FileType
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.SearchResultView_FinishDate
                ' The search view's finish date uses the file's Project_FinishDate, the same
                ' property as File_FinishDate, so ConvertToBaseFieldType types it as Date.
                returnField = GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.Project_FinishDate
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.SearchResultView_AutomaticDiscardingCode
                ' AutomaticDiscardingCode is named in the BuiltIn list of ConvertToBaseFieldType.
                ' The SearchResultView_ properties not named there fall through to Text.
                returnField = GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.AutomaticDiscardingCode
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.ExplorerView_ArchivingAction
                ' The designer's ExplorerView_ArchivingAction maps to ArchivingAction, which has
                ' no prefix. It is not listed in ConvertToBaseFieldType and is typed Text, while
                ' AutomaticDiscardingCode above is BuiltIn.
                returnField = GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.ArchivingAction
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.Document_Project_Number
                ' Document_Project_Number and Document_Project_Title, in the next Case, are
                ' properties of their own, separate from the Project_Number and Project_Title that
                ' the File_ fields map to. Both are typed Text.
                returnField = GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.Document_Project_Number
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.Document_Project_Title
                returnField = GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.Document_Project_Title
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.SearchResultView_JournalDate
                ' JournalDate carries no SearchResultView_ prefix, and it is not in the Date list
                ' of ConvertToBaseFieldType, so its base type is Text.
                returnField = GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.JournalDate
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.SearchResultView_StateIcons
                ' SearchResultView_StateIcons maps to StateIcons, which has no prefix and is typed
                ' Text.
                returnField = GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.StateIcons

            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.Document_Version
                returnField = GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.Document_Version

            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.Document_AgendaItem
                ' The three agenda item fields in these Cases have no property field and give
                ' Nothing.
                returnField = Nothing
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.Document_AgendaItemAttachments
                returnField = Nothing
            Case GartaNia.Fundamentals.Enums.Designer.BuiltInField.Document_AgendaItemHistory
                returnField = Nothing
            ' Any designer field not named above falls here and gets Nothing. This includes values
            ' added to the designer enum later, so a new designer field has no property field
            ' until a Case is added for it. If the return type is an enum, Nothing gives its
            ' default value and raises no error.
            Case Else
                returnField = Nothing
        End Select
        ' A designer field's base type takes both methods in turn. For example, Document_FileSize
        ' gives Document_FileSize here and then Integer. The Cases that set Nothing leave no
        ' property to pass on.
        Return returnField
    End Function

    ''' <summary>
    ''' Picks the base data type of a property field. Values are grouped by type, and anything not
    ''' listed is Text. For example, File_Created gives Project_Created, which is Date here, and
    ''' File_Title gives Project_Title, which is Text.
    ''' </summary>
    Public Shared Function ConvertToBaseFieldType(gartaNiaBuiltInField As GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField) As GartaNia.Fundamentals.Enums.Designer.BaseFieldType
        ' Every branch of the Select assigns baseFieldType once, so the result is one of the eight
        ' BaseFieldType members named below: Integer, Double, Date, UserPicker, MultiLineText,
        ' BuiltIn, Version and Text.
        Dim baseFieldType As GartaNia.Fundamentals.Enums.Designer.BaseFieldType
        ' Select Case takes the first Case that matches. A value named in two lists would get the
        ' type of the earlier list, so each value should appear in one list only.
        Select Case gartaNiaBuiltInField
            ' Counts, sizes, Task_Fulfilled, Task_Kilometers and WfForm_FormId are whole numbers.
            ' For example, Document_FileSize maps here and gets Integer. Document_AttachmentCount
            ' and the Parent_Project_ entries are never produced by BuilInFieldToMsPropertyField.
            Case GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.Project_DocumentCount, GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.Document_AttachmentCount, GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.Document_FileSize, GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.Parent_Project_DocumentCount, GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.Task_Fulfilled, GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.Task_Kilometers, GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.WfForm_FormId
                ' Of this list, BuilInFieldToMsPropertyField produces Project_DocumentCount,
                ' Document_FileSize, Task_Fulfilled and Task_Kilometers. WfForm_FormId is also
                ' listed here, but no designer field there maps to it.
                baseFieldType = GartaNia.Fundamentals.Enums.Designer.BaseFieldType.Integer
            ' Work totals and search relevance are typed Double, so they may hold fractions, such
            ' as 1.5 for Task_TotalWork.
            Case GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.Task_TotalWork, GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.Task_ActualWork, GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.SearchResultView_Relevance
                ' The brackets let the keyword Double name an enum member. After a dot they are
                ' optional, as the unbracketed Integer above and Date below show.
                baseFieldType = GartaNia.Fundamentals.Enums.Designer.BaseFieldType.[Double]
            ' These are the created, edited, published, check-out, taken, due, start and finish
            ' dates. Both File_FinishDate and SearchResultView_FinishDate arrive here through
            ' Project_FinishDate.
            Case GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.Project_Created, GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.Project_Last_Edited, GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.Project_FinishDate, GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.Document_Created, GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.Document_Last_Edited, GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.Document_Published, GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.Document_Property_Last_Edited, GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.Document_CheckOutDate, GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.Document_DateTaken, GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.Parent_Project_Created, GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.Parent_Project_Last_Edited, GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.Company_Created, GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.Company_LastEdited, GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.Person_Created, GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.Person_LastEdited, GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.Task_Created, GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.Task_DueDate, GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.Task_StartDate, GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.Task_FinishDate, GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.WfForm_Created, GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.WfForm_LastEdited, GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.SearchResultView_Created, GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.SearchResultView_LastEdited
                ' Parent_Project_Created and Parent_Project_Last_Edited share the Date type with
                ' the file's own dates. No designer field in BuilInFieldToMsPropertyField maps to
                ' them.
                baseFieldType = GartaNia.Fundamentals.Enums.Designer.BaseFieldType.Date
            ' These name a user: creator, last editor, publisher, checked-out-to and assignee.
            ' ExplorerView_CreatedBy and ExplorerView_LastEditedBy are not listed, so they become
            ' Text.
            Case GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.Project_Last_Edited_By, GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.Project_CreatedBy, GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.Document_Created_By, GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.Document_Last_Edited_By, GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.Document_PublishedBy, GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.Document_CheckOutTo, GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.Company_CreatedBy, GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.Company_LastEditedBy, GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.Person_CreatedBy, GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.Person_LastEditedBy, GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.Task_CreatedBy, GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.Task_AssignedTo, GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.Task_LastEditedBy, GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.WfForm_CreatedBy, GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.WfForm_LastEditedBy, GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.SearchResultView_CreatedBy, GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.SearchResultView_LastEditedBy
                ' Task_LastEditedBy is listed here, but BuilInFieldToMsPropertyField has no
                ' Task_LastEditedBy Case, so it is reached only when a caller passes the property
                ' directly.
                baseFieldType = GartaNia.Fundamentals.Enums.Designer.BaseFieldType.UserPicker
            ' Only these two are multi-line. Project_Description and Document_Description are not
            ' listed and are typed Text.
            Case GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.Document_CreatedBy_Description, GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.Task_Conversation
                ' Task_Conversation is the one value in this list that a designer field reaches
                ' through BuilInFieldToMsPropertyField. No designer field maps to
                ' Document_CreatedBy_Description.
                baseFieldType = GartaNia.Fundamentals.Enums.Designer.BaseFieldType.MultiLineText
            ' These type, status, template, journal item, direction, priority, contract and
            ' contact-list properties get BuiltIn. Current_User is also here, so it is BuiltIn
            ' rather than UserPicker.
            Case GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.Project_FileType, GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.Project_Status, GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.Project_EncryptContract, GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.Project_Locked, GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.Document_Document_Type, GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.Document_Used_Template, GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.Document_Journal_Items, GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.Document_Status, GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.Document_EncryptContract, GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.Document_Direction, GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.Company_ContactList, GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.Person_ContactList, GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.Task_Type, GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.Task_Status, GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.Task_Priority, GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.Current_User, GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.SearchResultView_FileType, GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.AutomaticDiscardingCode
                ' Project_EncryptContract, Project_Locked, Document_EncryptContract, the two
                ' contact lists and Current_User are BuiltIn here, but no designer field in
                ' BuilInFieldToMsPropertyField maps to them.
                baseFieldType = GartaNia.Fundamentals.Enums.Designer.BaseFieldType.BuiltIn
            ' Document_Current_Version is the only value typed Version. Document_Version is not
            ' listed and becomes Text.
            Case GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.Document_Current_Version
                ' No designer field in BuilInFieldToMsPropertyField maps to
                ' Document_Current_Version. A designer field traced through both methods therefore
                ' never comes out as Version.
                baseFieldType = GartaNia.Fundamentals.Enums.Designer.BaseFieldType.Version
            ' Every property value not named in the lists above is typed Text. That includes
            ' Document_Version, Project_Taxonomy, JournalDate, SearchResultView_Status and the
            ' ExplorerView_ properties, because only the listed values get another type.
            Case Else
                ' For example, User_Account traces to the User_Account property and lands here as
                ' Text, as does Contact_DisplayName for Contact_Name.
                baseFieldType = GartaNia.Fundamentals.Enums.Designer.BaseFieldType.Text
        End Select
        ' The chosen type is returned unchanged. The method does not check whether the property
        ' field came from BuilInFieldToMsPropertyField.
        Return baseFieldType
    End Function

#Region " Table Id to Node Type "

    ''' <summary>
    ''' Maps a stored record table to the node type shown in the navigation tree. Each listed table
    ''' returns at once, and any other table throws NotImplementedException.
    ''' </summary>
    Public Shared Function TableIdToNodeType(tableId As GartaNia.Fundamentals.Enums.TableId) As GartaNia.Fundamentals.Enums.NodeType
        ' Each Case returns or throws on the spot, so control never reaches End Select, and the
        ' function needs no Return after it.
        Select Case tableId
            Case GartaNia.Fundamentals.Enums.TableId.File
                ' Most tables map to the node type of the same member name. Notification, Template
                ' and ContactType, further down, are the Cases whose node type has a different
                ' name.
                Return GartaNia.Fundamentals.Enums.NodeType.File
            Case GartaNia.Fundamentals.Enums.TableId.OU
                ' Folder tables get node types of their own. FileFolder and OUFolder below are
                ' kept apart from File and OU, so a folder node can be told from its parent kind.
                Return GartaNia.Fundamentals.Enums.NodeType.OU
            Case GartaNia.Fundamentals.Enums.TableId.Document
                Return GartaNia.Fundamentals.Enums.NodeType.Document
            Case GartaNia.Fundamentals.Enums.TableId.Person
                Return GartaNia.Fundamentals.Enums.NodeType.Person
            Case GartaNia.Fundamentals.Enums.TableId.Company
                Return GartaNia.Fundamentals.Enums.NodeType.Company
            Case GartaNia.Fundamentals.Enums.TableId.FileFolder
                Return GartaNia.Fundamentals.Enums.NodeType.FileFolder
            Case GartaNia.Fundamentals.Enums.TableId.OUFolder
                Return GartaNia.Fundamentals.Enums.NodeType.OUFolder
            Case GartaNia.Fundamentals.Enums.TableId.TaskList
                Return GartaNia.Fundamentals.Enums.NodeType.TaskList
            Case GartaNia.Fundamentals.Enums.TableId.JournalItem
                Return GartaNia.Fundamentals.Enums.NodeType.JournalItem
            Case GartaNia.Fundamentals.Enums.TableId.SavedSearch
                Return GartaNia.Fundamentals.Enums.NodeType.SavedSearch
            Case GartaNia.Fundamentals.Enums.TableId.Favourite
                Return GartaNia.Fundamentals.Enums.NodeType.Favourite
            Case GartaNia.Fundamentals.Enums.TableId.FormFolder
                ' FormFolder and FormData, further down, get separate node types, so a folder of
                ' forms and the form data records stay distinct.
                Return GartaNia.Fundamentals.Enums.NodeType.FormFolder
            ' Notification records are shown as Task nodes. This mapping has no separate
            ' notification node.
            Case GartaNia.Fundamentals.Enums.TableId.Notification
                Return GartaNia.Fundamentals.Enums.NodeType.Task
            Case GartaNia.Fundamentals.Enums.TableId.Contact
                ' Contact has its own node type, separate from the Person and Company nodes above.
                Return GartaNia.Fundamentals.Enums.NodeType.Contact
            Case GartaNia.Fundamentals.Enums.TableId.FormData
                Return GartaNia.Fundamentals.Enums.NodeType.FormData
            Case GartaNia.Fundamentals.Enums.TableId.LetterMailingList
                Return GartaNia.Fundamentals.Enums.NodeType.LetterMailingList
            Case GartaNia.Fundamentals.Enums.TableId.LetterMailingListEntry
                ' The mailing list and each of its entries get separate node types, so the list
                ' and an entry in it are not the same kind of node.
                Return GartaNia.Fundamentals.Enums.NodeType.LetterMailingListEntry
            ' Templates are shown as Document nodes. The node type alone therefore cannot tell a
            ' template from a document.
            Case GartaNia.Fundamentals.Enums.TableId.Template
                Return GartaNia.Fundamentals.Enums.NodeType.Document
            Case GartaNia.Fundamentals.Enums.TableId.ContactType
                ' The ContactType table maps to ContactTypeItem, whose name differs from the
                ' table's.
                Return GartaNia.Fundamentals.Enums.NodeType.ContactTypeItem
            Case GartaNia.Fundamentals.Enums.TableId.User
                Return GartaNia.Fundamentals.Enums.NodeType.User
            Case GartaNia.Fundamentals.Enums.TableId.ExplorerView
                Return GartaNia.Fundamentals.Enums.NodeType.ExplorerView
            Case GartaNia.Fundamentals.Enums.TableId.Report
                ' Report is the last table listed, and anything after it in the Select reaches the
                ' Case Else below.
                Return GartaNia.Fundamentals.Enums.NodeType.Report
            ' Any other table throws instead of returning a default node type. Callers may only
            ' pass the tables listed above, and a new TableId member needs a Case here before it
            ' can be converted.
            Case Else
                ' ToString gives the member name, or the bare number when the value is not a
                ' defined TableId member.
                Throw New NotImplementedException(
                    String.Format(
                        "Error in method TableIdToNodeType: tableId {0} is not implemented, you cannot use this conversion",
                        tableId.ToString()))
        End Select
    End Function

#End Region

End Class
