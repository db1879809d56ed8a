' Gives each built-in field a fixed Integer code and sorts the codes into blocks bounded by
' members named FirstItem and LastItem, so a field's kind (project, document, parent project,
' company, person, task, user, contact and others) is found by comparing its value with a block's
' bounds. Per-field flags such as FieldExtractorSupported, WorkflowCondition, WorkflowTag and
' NotUsedAsMsProperty are attributes on single members and can only be read by reflection over the
' enum's fields. Several blocks repeat one numbering pattern at a fixed distance. Members 18000 to
' 18006, 20000 to 20004 and 21000 upward lie outside every bounded block, and those from 21001 on
' carry no attributes.
Namespace Fundamentals.Model.MicrosoftOfficeProperty
''' <summary>
''' No underlying type is given, so the values are Integer, and the highest, 21807, fits easily. No
''' member equals 0, so a variable of this type that was never assigned holds 0, matches no name and
''' formats as "0"; neither Undefined (21021) nor NONE (21597) is that default. Every member states
''' its value, so inserting a line anywhere leaves all other numbers unchanged. Visual Basic accepts
''' two names with one value without complaint, and ToString may then return either name. Source
''' names ignore case, so a new name must differ from every existing one by more than letter case.
''' </summary>
Public Enum GartaniaBuiltInField
    ''' <summary>
    ''' ProjectFirstItem and ProjectLastItem (1999) are members themselves, so a test such as value
    ''' &gt;= ProjectFirstItem And value &lt;= ProjectLastItem also accepts the two bounds; real
    ''' project fields run from 1001 to 1089. Inside that span 1006, 1007, 1027 and 1051 have no
    ''' name, so casting one of those integers to this type gives an unnamed value that
    ''' Enum.IsDefined rejects. Code that steps through a block must not assume every integer in it
    ''' is a member.
    ''' </summary>
    ProjectFirstItem = 1000

    ''' <summary>
    ''' The three markers on this member are custom attributes on its enum field. They leave the
    ''' value 1001 untouched and take effect only where other code reflects over the field, and
    ''' their order within a member's attribute list carries no meaning to the language.
    ''' </summary>
    <FieldExtractorSupported>
    <WorkflowCondition>
    <WorkflowTag>
    Project_Title = 1001           'filtring dans les dossiers

    <FieldExtractorSupported>
    <WorkflowCondition>
    <WorkflowTag>
    Project_Number = 1002          'filtring dans les dossiers

    <FieldExtractorSupported>
    <WorkflowCondition>
    <WorkflowTag>
    Project_Created = 1003         'filtring dans les dossiers

    ''' <summary>
    ''' Opens the created-by detail run 1004 to 1042. The same run reappears with 2000 added in the
    ''' document block (1004 becomes Document_CreatedBy_DisplayName 3004) and with 4000 added in the
    ''' parent-project block (Parent_Project_CreatedBy_DisplayName 5004), holes included: 1006 and
    ''' 1007 have no member here, nor do 3006, 3007, 5006 and 5007 there. None of 1004 to 1023
    ''' carries WorkflowTag.
    ''' </summary>
    <FieldExtractorSupported>
    <WorkflowCondition>
    Project_CreatedBy_DisplayName = 1004     'filtring dans les dossiers		"SharePointID|Person_DisplayName"

    <FieldExtractorSupported>
    <WorkflowCondition>
    Project_CreatedBy_PrimaryEmail = 1005    'filtring dans les dossiers		"SharePointID|Person_Addresses|PrimaryPhone"

    <FieldExtractorSupported>
    <WorkflowCondition>
    Project_CreatedBy_Primary_Phone = 1008   'filtring dans les dossiers		"SharePointID|Person_Addresses|PrimaryAddress|PhoneNo"

    ''' <summary>
    ''' From this member through 1013, and again for every manager member from 1024 to 1042, both
    ''' FieldExtractorSupported and NotSupportedInFieldExtractor are present. A lookup that reads
    ''' only one of the two markers therefore classifies these fields differently from a lookup that
    ''' reads only the other, so the outcome for them depends on which marker is consulted.
    ''' </summary>
    <FieldExtractorSupported>
    <WorkflowCondition>
    <NotSupportedInFieldExtractor>
    Project_CreatedBy_Primary_Address_Street = 1009  'Filtring in Folders feature only	"SharePointID|Person_Addresses|PrimaryAddress|Street"

    <FieldExtractorSupported>
    <WorkflowCondition>
    <NotSupportedInFieldExtractor>
    Project_CreatedBy_Primary_Address_Zip_code = 1010 'Filtring in Folders feature only	"SharePointID|Person_Addresses|PrimaryAddress|ZipCode"

    <FieldExtractorSupported>
    <WorkflowCondition>
    <NotSupportedInFieldExtractor>
    Project_CreatedBy_Primary_Address_City = 1011 'Filtring in Folders feature only	"SharePointID|Person_Addresses|PrimaryAddress|City"

    <FieldExtractorSupported>
    <WorkflowCondition>
    <NotSupportedInFieldExtractor>
    Project_CreatedBy_Primary_Address_Region = 1012 'Filtring in Folders feature only"SharePointID|Person_Addresses|PrimaryAddress|State"

    <FieldExtractorSupported>
    <WorkflowCondition>
    <NotSupportedInFieldExtractor>
    Project_CreatedBy_Primary_Address_Country = 1013 'Filtring in Folders feature only	"SharePointID|Person_Addresses|PrimaryAddress|Country"

    <FieldExtractorSupported>
    <WorkflowCondition>
    Project_CreatedBy_Initials = 1014  'filtring dans les dossiers					"SharePointID|Person_Initials"

    <FieldExtractorSupported>
    <WorkflowCondition>
    Project_CreatedBy_Account = 1015   'filtring dans les dossiers					"SharePointID|Person_Account"

    <FieldExtractorSupported>
    <WorkflowCondition>
    Project_CreatedBy_Domain = 1016  'Filtring in Folders feature only
    ' 5.4A.1
    <FieldExtractorSupported>
    <WorkflowCondition>
    Project_CreatedBy_First_Name = 1017  '2011
    <FieldExtractorSupported>
    <WorkflowCondition>
    Project_CreatedBy_Last_Name = 1018  '2011
    <FieldExtractorSupported>
    <WorkflowCondition>
    Project_CreatedBy_Description = 1019  '2011
    <FieldExtractorSupported>
    <WorkflowCondition>
    Project_CreatedBy_Office = 1020  '2011
    <FieldExtractorSupported>
    <WorkflowCondition>
    Project_CreatedBy_Title = 1021  '2011
    <FieldExtractorSupported>
    <WorkflowCondition>
    Project_CreatedBy_Department = 1022  '2011
    <FieldExtractorSupported>
    <WorkflowCondition>
    Project_CreatedBy_Company = 1023  '2011

    ''' <summary>
    ''' The manager run 1024 to 1042 skips 1027, so Manager_Primary_Phone (1026) is followed by
    ''' Manager_Street (1028), and the distance to the matching non-manager field is not constant:
    ''' DisplayName 1004 pairs with 1024, 20 apart, but Street 1009 pairs with 1028, 19 apart.
    ''' Within this run only 1024 and 1033 to 1042 carry WorkflowTag; 1025 to 1032 do not.
    ''' </summary>
    <FieldExtractorSupported>
    <WorkflowCondition>
    <NotSupportedInFieldExtractor>
    <WorkflowTag>
    Project_CreatedBy_Manager_Display_Name = 1024   'filtring dans les dossiers		"SharePointID|Person_Manager_DisplayName"
    <FieldExtractorSupported>
    <WorkflowCondition>
    <NotSupportedInFieldExtractor>
    Project_CreatedBy_Manager_Primary_Email = 1025  'filtring dans les dossiers		"SharePointID|Person_Manager_Addresses|PrimaryEmail"
    <FieldExtractorSupported>
    <WorkflowCondition>
    <NotSupportedInFieldExtractor>
    Project_CreatedBy_Manager_Primary_Phone = 1026  'filtring dans les dossiers		"SharePointID|Person_Manager_Addresses|PrimaryAddress|PhoneNo"

    <FieldExtractorSupported>
    <WorkflowCondition>
    <NotSupportedInFieldExtractor>
    Project_CreatedBy_Manager_Street = 1028        'filtring dans les dossiers		"SharePointID|Person_Manager_Addresses|PrimaryAddress|Street"

    <FieldExtractorSupported>
    <WorkflowCondition>
    <NotSupportedInFieldExtractor>
    Project_CreatedBy_Manager_Zip_code = 1029  'Filtring in Folders feature only	"SharePointID|Person_Manager_Addresses|PrimaryAddress|ZipCode"

    <FieldExtractorSupported>
    <WorkflowCondition>
    <NotSupportedInFieldExtractor>
    Project_CreatedBy_Manager_City = 1030  'Filtring in Folders feature only		"SharePointID|Person_Manager_Addresses|PrimaryAddress|City"

    <FieldExtractorSupported>
    <WorkflowCondition>
    <NotSupportedInFieldExtractor>
    Project_CreatedBy_Manager_Region = 1031  'Filtring in Folders feature only	"SharePointID|Person_Manager_Addresses|PrimaryAddress|State"

    <FieldExtractorSupported>
    <WorkflowCondition>
    <NotSupportedInFieldExtractor>
    Project_CreatedBy_Manager_Country = 1032  'Filtring in Folders feature only	"SharePointID|Person_Manager_Addresses|PrimaryAddress|Country"

    <FieldExtractorSupported>
    <WorkflowCondition>
    <NotSupportedInFieldExtractor>
    <WorkflowTag>
    Project_CreatedBy_Manager_Initials = 1033	'filtring dans les dossiers			"SharePointID|Person_Manager_Initials"

    <FieldExtractorSupported>
    <WorkflowCondition>
    <NotSupportedInFieldExtractor>
    <WorkflowTag>
    Project_CreatedBy_Manager_Account = 1034	'filtring dans les dossiers			"SharePointID|Person_Manager_Account"
    <FieldExtractorSupported>
    <WorkflowCondition>
    <NotSupportedInFieldExtractor>
    <WorkflowTag>
    Project_CreatedBy_Manager_Domain = 1035	'Filtring in Folders feature only

    ' 5.4A.2
    <FieldExtractorSupported>
    <WorkflowCondition>
    <NotSupportedInFieldExtractor>
    <WorkflowTag>
    Project_CreatedBy_Manager_First_Name = 1036  '2011
    <FieldExtractorSupported>
    <WorkflowCondition>
    <NotSupportedInFieldExtractor>
    <WorkflowTag>
    Project_CreatedBy_Manager_Last_Name = 1037  '2011
    <FieldExtractorSupported>
    <WorkflowCondition>
    <NotSupportedInFieldExtractor>
    <WorkflowTag>
    Project_CreatedBy_Manager_Description = 1038  '2011
    <FieldExtractorSupported>
    <WorkflowCondition>
    <NotSupportedInFieldExtractor>
    <WorkflowTag>
    Project_CreatedBy_Manager_Office = 1039  '2011
    <FieldExtractorSupported>
    <WorkflowCondition>
    <NotSupportedInFieldExtractor>
    <WorkflowTag>
    Project_CreatedBy_Manager_Title = 1040  '2011
    <FieldExtractorSupported>
    <WorkflowCondition>
    <NotSupportedInFieldExtractor>
    <WorkflowTag>
    Project_CreatedBy_Manager_Department = 1041  '2011
    <FieldExtractorSupported>
    <WorkflowCondition>
    <NotSupportedInFieldExtractor>
    <WorkflowTag>
    Project_CreatedBy_Manager_Company = 1042  '2011

    ''' <summary>
    ''' Project_Last_Edited (1043) follows the created-by run directly. Its parent-project twin
    ''' Parent_Project_Last_Edited is 5043, so the plus-4000 rule still holds here, but the document
    ''' block puts Document_Published at 3043, so the plus-2000 correspondence with documents ends
    ''' at 3042.
    ''' </summary>
    <FieldExtractorSupported>
    <WorkflowCondition>
    <WorkflowTag>
    Project_Last_Edited = 1043      'filtring dans les dossiers

    <FieldExtractorSupported>
    <WorkflowCondition>
    <WorkflowTag>
    Project_Last_Edited_By = 1044   'filtring dans les dossiers

    <FieldExtractorSupported>
    <WorkflowTag>
    Project_Path = 1045                      'Filtring in Folders feature only

    ''' <summary>
    ''' Project_Created_Time and Project_Last_Edited_Time (1047) carry only FieldExtractorSupported,
    ''' unlike the date members 1003 and 1043, which are also marked WorkflowCondition and
    ''' WorkflowTag.
    ''' </summary>
    <FieldExtractorSupported>
    Project_Created_Time = 1046

    <FieldExtractorSupported>
    Project_Last_Edited_Time = 1047

    <FieldExtractorSupported>
    <WorkflowCondition>
    <WorkflowTag>
    Project_Summary = 1048

    ''' <summary>
    ''' One of seven members marked WorkflowEditable; the others are Project_Status, Project_Locked,
    ''' Document_Document_Type, Document_Status, Task_AssignedTo and Task_Conversation. Any list of
    ''' editable workflow fields built from that marker contains exactly these seven.
    ''' </summary>
    <FieldExtractorSupported>
    <WorkflowCondition>
    <WorkflowTag>
    <WorkflowEditable>
    Project_FileType = 1049               'filtring dans les dossiers

    <FieldExtractorSupported>
    <WorkflowCondition>
    <WorkflowTag>
    Project_DocumentCount = 1050               'filtring dans les dossiers

    ''' <summary>
    ''' With 1051 left without a member, Project_Status sits at 1052, matching Parent_Project_Status
    ''' at 5052. It is the only project member carrying both WorkflowEditable and EmptyValueAllowed.
    ''' </summary>
    <FieldExtractorSupported>
    <WorkflowCondition>
    <WorkflowTag>
    <WorkflowEditable>
    <EmptyValueAllowed>
    Project_Status = 1052                 'filtring dans les dossiers has hidden postfix/prefix. [5376]
    ''' <summary>
    ''' Project_Title_Display (1053) has no twin in the parent-project block, where 5053 is
    ''' Parent_Project_CreatedBy_Address_OtherType, so the plus-4000 rule between project and
    ''' parent-project numbers stops at 1052.
    ''' </summary>
    <FieldExtractorSupported>
    <WorkflowCondition>
    <WorkflowTag>
    Project_Title_Display = 1053 '2011     'filtring dans les dossiers. Featuare for Capture Station. When filling fields with no title, it will be filled with the template name

    ' 5.3.13 Improvement: All fields in Pairt and State signature login shall be sorted alphabetically
        <NotSupportedInFieldExtractor>
        Project_CreatedBy_Address_OtherType = 1054

        ''' <summary>
        ''' The twelve OtherType members 1054 to 1065 carry only NotSupportedInFieldExtractor and
        ''' follow a fixed order: address, phone, email, each for created-by, created-by manager,
        ''' last-edited-by and last-edited-by manager. The document block repeats that order at 3045
        ''' to 3056 (1054 plus 1991) and the parent-project block at 5053 to 5064 (1054 plus 3999),
        ''' so these twins cannot be found with the offsets that hold for the created-by run.
        ''' </summary>
        <NotSupportedInFieldExtractor>
        Project_CreatedBy_Manager_Address_OtherType = 1055

        <NotSupportedInFieldExtractor>
        Project_Last_Edited_By_Address_OtherType = 1056

        <NotSupportedInFieldExtractor>
        Project_Last_Edited_By_Manager_Address_OtherType = 1057

        <NotSupportedInFieldExtractor>
        Project_CreatedBy_Phone_OtherType = 1058

        <NotSupportedInFieldExtractor>
        Project_CreatedBy_Manager_Phone_OtherType = 1059

        <NotSupportedInFieldExtractor>
        Project_Last_Edited_By_Phone_OtherType = 1060

        <NotSupportedInFieldExtractor>
        Project_Last_Edited_By_Manager_Phone_OtherType = 1061

        <NotSupportedInFieldExtractor>
        Project_CreatedBy_Email_OtherType = 1062

        <NotSupportedInFieldExtractor>
        Project_CreatedBy_Manager_Email_OtherType = 1063

        <NotSupportedInFieldExtractor>
        Project_Last_Edited_By_Email_OtherType = 1064

        <NotSupportedInFieldExtractor>
        Project_Last_Edited_By_Manager_Email_OtherType = 1065

        ''' <summary>
        ''' Project_CreatedBy (1066) names the creator as a single field, separate from the detail
        ''' fields 1004 to 1042. The four members after it, 1067 to 1070, each carry
        ''' FieldExtractorSupported and WorkflowCondition but not WorkflowTag.
        ''' </summary>
        <FieldExtractorSupported>
        <WorkflowCondition>
        <WorkflowTag>
        Project_CreatedBy = 1066

        <FieldExtractorSupported>
        <WorkflowCondition>
        Project_CreatedBy_Primary_Address = 1067

        <FieldExtractorSupported>
        <WorkflowCondition>
        Project_Last_Edited_By_Primary_Address = 1068

        <FieldExtractorSupported>
        <WorkflowCondition>
        Project_Last_Edited_By_Primary_Email = 1069

        <FieldExtractorSupported>
        <WorkflowCondition>
        Project_Last_Edited_By_Primary_Phone = 1070

        <FieldExtractorSupported>
        <WorkflowCondition>
        Project_EncryptContract = 1071     '2011

        ''' <summary>
        ''' Members 1072 to 1078 all carry NotUsedAsMsProperty; only 1073 and 1077 also carry
        ''' NotSupportedInFieldExtractor, so the other five are marked neither supported nor
        ''' unsupported for the extractor.
        ''' </summary>
        <NotUsedAsMsProperty>
        Project_Structure = 1072

        <NotUsedAsMsProperty>
        <NotSupportedInFieldExtractor>
        Project_Documents = 1073

        <NotUsedAsMsProperty>
        Project_All_Notes = 1074     'filtring group by

        <NotUsedAsMsProperty>
        Project_Document_Notes = 1075

        <NotUsedAsMsProperty>
        Project_Folder_Notes = 1076

        <NotUsedAsMsProperty>
         <NotSupportedInFieldExtractor>
        Project_Taxonomy = 1077
        <NotUsedAsMsProperty>
        Project_Tasks = 1078
        ''' <summary>
        ''' Project_Parties (1079) has no attribute, so every marker test returns false for it, the
        ''' same as for the block bounds.
        ''' </summary>
        Project_Parties = 1079
    ''' <summary>
    ''' One of only two project members marked EmptyValueAllowed, the other being Project_Status
    ''' (1052).
    ''' </summary>
    <FieldExtractorSupported>
    <WorkflowCondition>
    <EmptyValueAllowed>
    Project_Description = 1080 'filtring dans les dossiers
    ' 7.1.57
    <NotSupportedInFieldExtractor>
     Project_Last_Edited_By_Account = 1081
     ''' <summary>
     ''' Members 1082 to 1087 carry only FieldExtractorSupported.
     ''' Parent_Project_Last_Edited_By_Initials (1086) and
     ''' Parent_Project_Last_Edited_By_Manager_Initials (1087) are numbered inside the project
     ''' bounds 1000 to 1999, so a range test files them as project fields, not with the
     ''' parent-project fields at 5000 to 5999.
     ''' </summary>
     <FieldExtractorSupported>
 Project_FinishDate = 1082  ' added for field selector (new search and new report wizard)
    <FieldExtractorSupported>
Project_FinishTime = 1083  ' added for field selector (new search and new report wizard)
    <FieldExtractorSupported>
Project_Last_Edited_By_Initials = 1084  ' added for field selector (new search and new report wizard)
    <FieldExtractorSupported>
Project_Last_Edited_By_Manager_Initials = 1085  ' added for field selector (new search and new report wizard)
    <FieldExtractorSupported>
Parent_Project_Last_Edited_By_Initials = 1086  ' added for field selector (new search and new report wizard)
    <FieldExtractorSupported>
Parent_Project_Last_Edited_By_Manager_Initials = 1087  ' added for field selector (new search and new report wizard)

    <FieldExtractorSupported>
Project_CurrencyCode = 1088

    ''' <summary>
    ''' Project_Locked (1089) is the highest project value, leaving 1090 to 1998 without members
    ''' before ProjectLastItem; a new project field has to take a number in that span to pass the
    ''' project range test.
    ''' </summary>
    <FieldExtractorSupported>
    <WorkflowTag>
    <WorkflowEditable>
    Project_Locked = 1089

    ProjectLastItem = 1999

    ''' <summary>
    ''' The document bounds span 2000 to 3999, twice the width of the other blocks. Members use 2001
    ''' to 2020 and then 3004 to 3105; nothing is named from 2021 to 3003, and from 3004 the
    ''' created-by run sits exactly 2000 above its project counterpart.
    ''' </summary>
    DocumentFirstItem = 2000

    <FieldExtractorSupported>
    <WorkflowCondition>
    <WorkflowTag>
    Document_Title = 2001 'filtring dans les dossiers

    <FieldExtractorSupported>
    <WorkflowCondition>
    <WorkflowTag>
    Document_Document_Number = 2002     'filtring dans les dossiers

    <FieldExtractorSupported>
    <WorkflowCondition>
    <WorkflowTag>
    Document_Document_Store = 2003     'filtring dans les dossiers

    <FieldExtractorSupported>
    <WorkflowCondition>
    <WorkflowTag>
    <WorkflowEditable>
    Document_Document_Type = 2004      'filtring dans les dossiers

    ''' <summary>
    ''' Document_Used_Template is the only member from 2001 to 2020 marked NotUsedAsMsProperty,
    ''' which it carries alongside the three common markers.
    ''' </summary>
    <FieldExtractorSupported>
    <WorkflowCondition>
    <WorkflowTag>
    <NotUsedAsMsProperty>
    Document_Used_Template = 2005      'filtring dans les dossiers

    <FieldExtractorSupported>
    <WorkflowCondition>
    <WorkflowTag>
    Document_Created = 2006          'filtring dans les dossiers

    <FieldExtractorSupported>
    <WorkflowCondition>
    Document_Created_By = 2007      'filtring dans les dossiers

    <FieldExtractorSupported>
    <WorkflowCondition>
    <WorkflowTag>
    Document_Last_Edited = 2008      'filtring dans les dossiers

    <FieldExtractorSupported>
    <WorkflowCondition>
    Document_Last_Edited_By = 2009   'filtring dans les dossiers

    <FieldExtractorSupported>
    <WorkflowCondition>
    <WorkflowTag>
    Document_Journal_Items = 2010

    <FieldExtractorSupported>
    <WorkflowTag>
    Document_Path = 2011                  'Filtring in Folders feature only

    <FieldExtractorSupported>
    <WorkflowCondition>
    <WorkflowTag>
    Document_Current_Version = 2012   '5.3.7 Adding Current version to workflow rule

    <FieldExtractorSupported>
    Document_Created_Time = 2013

    <FieldExtractorSupported>
    Document_Last_Edited_Time = 2014

    <FieldExtractorSupported>
    <WorkflowCondition>
    <WorkflowTag>
    Document_DocumentType_Name = 2015 '"Added GartaNiaDocumentType to workflow field list"

    <FieldExtractorSupported>
    <WorkflowCondition>
    <WorkflowTag>
    Document_Summary = 2016 '"Added DocumentTagSummary to WorkflowField"

    ''' <summary>
    ''' 2017 has no member, so Document_Status follows Document_Summary (2016) at 2018 and the first
    ''' document run continues to 2020.
    ''' </summary>
    <FieldExtractorSupported>
    <WorkflowCondition>
    <WorkflowTag>
    <WorkflowEditable>
    Document_Status = 2018      'filtring dans les dossiers

    <FieldExtractorSupported>
    <WorkflowCondition>
    <WorkflowTag>
    Document_AttachmentCount = 2019      'filtring dans les dossiers

    <FieldExtractorSupported>
    <WorkflowCondition>
    Document_Last_Edited_By_Account = 2020 'filtring dans les dossiers

    ''' <summary>
    ''' Document_CreatedBy_DisplayName (3004) is Project_CreatedBy_DisplayName (1004) plus 2000, and
    ''' that offset holds member by member up to Document_CreatedBy_Manager_Company (3042), with the
    ''' same holes at 3006, 3007 and 3027. The markers do not all match: 3038 adds
    ''' EmptyValueAllowed, and 3040 to 3042 lack WorkflowTag, unlike 1038 and 1040 to 1042.
    ''' </summary>
    <FieldExtractorSupported>
    <WorkflowCondition>
    Document_CreatedBy_DisplayName = 3004

    <FieldExtractorSupported>
    <WorkflowCondition>
    Document_CreatedBy_PrimaryEmail = 3005

    <FieldExtractorSupported>
    <WorkflowCondition>
    Document_CreatedBy_Primary_Phone = 3008

    <FieldExtractorSupported>
    <WorkflowCondition>
    <NotSupportedInFieldExtractor>
    Document_CreatedBy_Primary_Address_Street = 3009  'Filtring in Folders feature only	"SharePointID|Person_Addresses|PrimaryAddress|Street"

    <FieldExtractorSupported>
    <WorkflowCondition>
    <NotSupportedInFieldExtractor>
    Document_CreatedBy_Primary_Address_Zip_code = 3010 'Filtring in Folders feature only	"SharePointID|Person_Addresses|PrimaryAddress|ZipCode"

    <FieldExtractorSupported>
    <WorkflowCondition>
    <NotSupportedInFieldExtractor>
    Document_CreatedBy_Primary_Address_City = 3011   '"SharePointID|Person_Addresses|PrimaryAddress|City"

    <FieldExtractorSupported>
    <WorkflowCondition>
    <NotSupportedInFieldExtractor>
    Document_CreatedBy_Primary_Address_Region = 3012   '"SharePointID|Person_Addresses|PrimaryAddress|Region"

    <FieldExtractorSupported>
    <WorkflowCondition>
    <NotSupportedInFieldExtractor>
    Document_CreatedBy_Primary_Address_Country = 3013  'Filtring in Folders feature only	"SharePointID|Person_Addresses|PrimaryAddress|Country"

    <FieldExtractorSupported>
    <WorkflowCondition>
    Document_CreatedBy_Initials = 3014

    <FieldExtractorSupported>
    <WorkflowCondition>
    Document_CreatedBy_Account = 3015

    <FieldExtractorSupported>
    <WorkflowCondition>
    Document_CreatedBy_Domain = 3016  'Filtring in Folders feature only	"Domain part of GartaNia User account"

    ' 5.4A.2
    <FieldExtractorSupported>
    <WorkflowCondition>
    Document_CreatedBy_First_Name = 3017 '2011
    <FieldExtractorSupported>
    <WorkflowCondition>
    Document_CreatedBy_Last_Name = 3018 '2011
    <FieldExtractorSupported>
    <WorkflowCondition>
    Document_CreatedBy_Description = 3019 '2011
    <FieldExtractorSupported>
    <WorkflowCondition>
    Document_CreatedBy_Office = 3020 '2011
    <FieldExtractorSupported>
    <WorkflowCondition>
    Document_CreatedBy_Title = 3021 '2011
    <FieldExtractorSupported>
    <WorkflowCondition>
    Document_CreatedBy_Department = 3022 '2011
    <FieldExtractorSupported>
    <WorkflowCondition>
    Document_CreatedBy_Company = 3023 '2011

    <FieldExtractorSupported>
    <WorkflowCondition>
    <NotSupportedInFieldExtractor>
    <WorkflowTag>
    Document_CreatedBy_Manager_Display_Name = 3024  'filtring dans les dossiers		"SharePointID|Person_Manager_DisplayName"

    <FieldExtractorSupported>
    <WorkflowCondition>
    <NotSupportedInFieldExtractor>
    Document_CreatedBy_Manager_Primary_Email = 3025 'filtring dans les dossiers		"SharePointID|Person_Manager_Addresses|PrimaryEmail"

    <FieldExtractorSupported>
    <WorkflowCondition>
    <NotSupportedInFieldExtractor>
    Document_CreatedBy_Manager_Primary_Phone = 3026 'filtring dans les dossiers		"SharePointID|Person_Manager_Addresses|PrimaryAddress|PhoneNo"

    <FieldExtractorSupported>
    <WorkflowCondition>
    <NotSupportedInFieldExtractor>
    Document_CreatedBy_Manager_Street = 3028  'Filtring in Folders feature only	"SharePointID|Person_Manager_Addresses|PrimaryAddress|Street"

    <FieldExtractorSupported>
    <WorkflowCondition>
    <NotSupportedInFieldExtractor>
    Document_CreatedBy_Manager_Zip_code = 3029 'Filtring in Folders feature only	"SharePointID|Person_Manager_Addresses|PrimaryAddress|ZipCode"

    <FieldExtractorSupported>
    <WorkflowCondition>
    <NotSupportedInFieldExtractor>
    Document_CreatedBy_Manager_City = 3030 '"SharePointID|Person_Manager_Addresses|PrimaryAddress|City"

    <FieldExtractorSupported>
    <WorkflowCondition>
    <NotSupportedInFieldExtractor>
    Document_CreatedBy_Manager_Region = 3031 '"SharePointID|Person_Manager_Addresses|PrimaryAddress|State"

    <FieldExtractorSupported>
    <WorkflowCondition>
    <NotSupportedInFieldExtractor>
    Document_CreatedBy_Manager_Country = 3032  'Filtring in Folders feature only	"SharePointID|Person_Manager_Addresses|PrimaryAddress|Country"

    <FieldExtractorSupported>
    <WorkflowCondition>
    <NotSupportedInFieldExtractor>
    <WorkflowTag>
    Document_CreatedBy_Manager_Initials = 3033	'filtring dans les dossiers		"SharePointID|Person_Manager_Initials"

    <FieldExtractorSupported>
    <WorkflowCondition>
    <NotSupportedInFieldExtractor>
    <WorkflowTag>
    Document_CreatedBy_Manager_Account = 3034	'filtring dans les dossiers		"SharePointID|Person_Manager_Account"

    <FieldExtractorSupported>
    <WorkflowCondition>
    <NotSupportedInFieldExtractor>
    <WorkflowTag>
    Document_CreatedBy_Manager_Domain = 3035	'Filtring in Folders feature only

    ' 5.4A.2
    <FieldExtractorSupported>
    <WorkflowCondition>
    <NotSupportedInFieldExtractor>
    <WorkflowTag>
    Document_CreatedBy_Manager_First_Name = 3036 '2011
    <FieldExtractorSupported>
    <WorkflowCondition>
    <NotSupportedInFieldExtractor>
    <WorkflowTag>
    Document_CreatedBy_Manager_Last_Name = 3037 '2011
    <FieldExtractorSupported>
    <WorkflowCondition>
    <NotSupportedInFieldExtractor>
    <WorkflowTag>
    <EmptyValueAllowed>
    Document_CreatedBy_Manager_Description = 3038 ' 11.0.3 (Upgrade from 11.0 to 11.0.3 is doing this: Update GartaNia data dictionary field description of Document_CreatedBy_Manager_Description to not null)
    <FieldExtractorSupported>
    <WorkflowCondition>
    <NotSupportedInFieldExtractor>
    <WorkflowTag>
    Document_CreatedBy_Manager_Office = 3039 '2011
    ''' <summary>
    ''' Document_CreatedBy_Manager_Title, Department (3041) and Company (3042) carry no WorkflowTag,
    ''' whereas their project twins 1040 to 1042 do, so a tag list built from the markers differs
    ''' between the two blocks at these three fields.
    ''' </summary>
    <FieldExtractorSupported>
    <WorkflowCondition>
    <NotSupportedInFieldExtractor>
    Document_CreatedBy_Manager_Title = 3040 '2011
    <FieldExtractorSupported>
    <WorkflowCondition>
    <NotSupportedInFieldExtractor>
    Document_CreatedBy_Manager_Department = 3041 '2011
    <FieldExtractorSupported>
    <WorkflowCondition>
    <NotSupportedInFieldExtractor>
    Document_CreatedBy_Manager_Company = 3042 '2011

    ''' <summary>
    ''' Document_Published takes 3043, the number that corresponds to Project_Last_Edited (1043)
    ''' under the plus-2000 offset, so that offset relation ends at 3042; Document_PublishedBy
    ''' follows at 3044.
    ''' </summary>
    <FieldExtractorSupported>
    <WorkflowCondition>
    <WorkflowTag>
    Document_Published = 3043          'filtring dans les dossiers

    <FieldExtractorSupported>
    <WorkflowCondition>
    Document_PublishedBy = 3044            'filtring dans les dossiers

    ''' <summary>
    ''' As in the project block, each of 3045 to 3056 carries only NotSupportedInFieldExtractor, in
    ''' the same address, phone, email order as 1054 to 1065.
    ''' </summary>
    <NotSupportedInFieldExtractor>
    Document_CreatedBy_Address_OtherType = 3045

    <NotSupportedInFieldExtractor>
    Document_CreatedBy_Manager_Address_OtherType = 3046

    <NotSupportedInFieldExtractor>
    Document_Last_Edited_By_Address_OtherType = 3047

    <NotSupportedInFieldExtractor>
    Document_Last_Edited_By_Manager_Address_OtherType = 3048

    <NotSupportedInFieldExtractor>
    Document_CreatedBy_Phone_OtherType = 3049

    <NotSupportedInFieldExtractor>
    Document_CreatedBy_Manager_Phone_OtherType = 3050

    <NotSupportedInFieldExtractor>
    Document_Last_Edited_By_Phone_OtherType = 3051

    <NotSupportedInFieldExtractor>
    Document_Last_Edited_By_Manager_Phone_OtherType = 3052

    <NotSupportedInFieldExtractor>
    Document_CreatedBy_Email_OtherType = 3053

    <NotSupportedInFieldExtractor>
    Document_CreatedBy_Manager_Email_OtherType = 3054

    <NotSupportedInFieldExtractor>
    Document_Last_Edited_By_Email_OtherType = 3055

    <NotSupportedInFieldExtractor>
    Document_Last_Edited_By_Manager_Email_OtherType = 3056

    ''' <summary>
    ''' Members 3057 to 3063 cover primary address, email and phone for creator, last editor and
    ''' publisher; the creator has only the address here (3057), as its email and phone already
    ''' exist at 3005 and 3008. Each carries FieldExtractorSupported and WorkflowCondition only.
    ''' </summary>
    <FieldExtractorSupported>
    <WorkflowCondition>
    Document_CreatedBy_Primary_Address = 3057

    <FieldExtractorSupported>
    <WorkflowCondition>
    Document_Last_Edited_By_Primary_Address = 3058

    <FieldExtractorSupported>
    <WorkflowCondition>
    Document_Last_Edited_By_Primary_Email = 3059

    <FieldExtractorSupported>
    <WorkflowCondition>
    Document_Last_Edited_By_Primary_Phone = 3060

    <FieldExtractorSupported>
    <WorkflowCondition>
    Document_Published_By_Primary_Address = 3061

    <FieldExtractorSupported>
    <WorkflowCondition>
    Document_Published_By_Primary_Email = 3062

    <FieldExtractorSupported>
    <WorkflowCondition>
    Document_Published_By_Primary_Phone = 3063

    <FieldExtractorSupported>
    <WorkflowCondition>
    Document_EncryptContract = 3064     '2011

    <FieldExtractorSupported>
    <WorkflowCondition>
    <WorkflowTag>
    <EmptyValueAllowed>
    Document_Description = 3065

    <FieldExtractorSupported>
    <WorkflowCondition>
    Document_Current_Major_Version = 3066

    ''' <summary>
    ''' Document_Project_Title and Document_Project_Number (3068) carry WorkflowTag together with
    ''' NotUsedAsMsProperty and NotSupportedInFieldExtractor, so they appear in a list built from
    ''' WorkflowTag but not in one built from FieldExtractorSupported.
    ''' </summary>
    <NotSupportedInFieldExtractor>
    <NotUsedAsMsProperty>
    <WorkflowTag>
    Document_Project_Title = 3067  'Added for Microsoft OWC Support

    <NotSupportedInFieldExtractor>
    <NotUsedAsMsProperty>
    <WorkflowTag>
    Document_Project_Number = 3068  'Added for Microsoft OWC Support

    <FieldExtractorSupported>
    <WorkflowTag>
    Document_Template_Title = 3069

    ''' <summary>
    ''' From 3070 to 3079 every member carries both NotSupportedInFieldExtractor and
    ''' NotUsedAsMsProperty; 3080 and 3081 carry only NotUsedAsMsProperty, and 3082 adds
    ''' FieldExtractorSupported to it.
    ''' </summary>
    <NotSupportedInFieldExtractor>
    <NotUsedAsMsProperty>
    Document_Icon_16 = 3070

    <NotSupportedInFieldExtractor>
    <NotUsedAsMsProperty>
    Document_Icon_32 = 3071

    <NotSupportedInFieldExtractor>
    <NotUsedAsMsProperty>
    Document_Thumbnail = 3072

    <NotSupportedInFieldExtractor>
    <NotUsedAsMsProperty>
    Document_Url = 3073

    <NotSupportedInFieldExtractor>
    <NotUsedAsMsProperty>
    Document_Preview_Url = 3074

    <NotSupportedInFieldExtractor>
    <NotUsedAsMsProperty>
    Document_Pdf_Url = 3075

    <NotSupportedInFieldExtractor>
    <NotUsedAsMsProperty>
    Document_Extension = 3076

    <NotSupportedInFieldExtractor>
    <NotUsedAsMsProperty>
    Document_Property_Last_Edited = 3077

    <NotSupportedInFieldExtractor>
    <NotUsedAsMsProperty>
    Document_CreatedBy_Icon = 3078

    <NotSupportedInFieldExtractor>
    <NotUsedAsMsProperty>
    Document_CreatedBy_Icon_Url = 3079

    <NotUsedAsMsProperty>
    Document_CheckOutDate = 3080

    <NotUsedAsMsProperty>
    Document_CheckOutTo = 3081

    <NotUsedAsMsProperty>
    <FieldExtractorSupported>
    Document_FileSize = 3082 'Added this field for FileSize

    ''' <summary>
    ''' Document_Parties (3083), Document_Template_Number (3089) and Document_Template_VersionUsed
    ''' (3090) are the only members from 3004 to 3105 without any attribute, so every marker test is
    ''' false for them.
    ''' </summary>
    Document_Parties = 3083 'Added for script - pickup parties
    <NotSupportedInFieldExtractor>
    <NotUsedAsMsProperty>
    Document_Teaser_Image_Square_Url = 3084

    <NotSupportedInFieldExtractor>
    <NotUsedAsMsProperty>
    Document_Content = 3085

    <NotUsedAsMsProperty>
    Document_DescriptionOrSummary = 3086

    <NotSupportedInFieldExtractor>
    <NotUsedAsMsProperty>
    Document_Teaser_Image_Url = 3087

    <NotSupportedInFieldExtractor>
    <NotUsedAsMsProperty>
    Document_Notes_Button = 3088

    Document_Template_Number = 3089
    Document_Template_VersionUsed = 3090
    <FieldExtractorSupported>
    Document_Created_Date = 3091

    <FieldExtractorSupported>
    Document_Last_Edited_Date = 3092

    <NotSupportedInFieldExtractor>
    <NotUsedAsMsProperty>
    Document_Pdf_Icon_16 = 3093

    <NotSupportedInFieldExtractor>
    <NotUsedAsMsProperty>
    Document_Pdf_Icon_32 = 3094

    <NotSupportedInFieldExtractor>
    <NotUsedAsMsProperty>
    Document_Discussion_Button = 3095

    <NotSupportedInFieldExtractor>
    <NotUsedAsMsProperty>
    Document_Direct_Url = 3096

    <NotSupportedInFieldExtractor>
    <NotUsedAsMsProperty>
    Document_Thumbnail_16 = 3097

    <NotSupportedInFieldExtractor>
    <NotUsedAsMsProperty>
    Document_Thumbnail_32 = 3098

    <NotSupportedInFieldExtractor>
    <NotUsedAsMsProperty>
    Document_Viewed = 3099

    <NotSupportedInFieldExtractor>
    <NotUsedAsMsProperty>
    Document_LatestPublishedVesion_Comment = 3100

    <FieldExtractorSupported>
    Document_Last_Edited_By_Initials = 3101  ' added for field selector (new search and new report wizard)
    <FieldExtractorSupported>
    Document_Last_Edited_By_Manager_Initials = 3102  ' added for field selector (new search and new report wizard)

    <FieldExtractorSupported>
    Document_CurrencyCode = 3103 ' 6.0.168

    ''' <summary>
    ''' Document_DateTaken combines FieldExtractorSupported and WorkflowCondition with
    ''' NotUsedAsMsProperty, the same mix Document_FileSize has minus WorkflowCondition.
    ''' </summary>
    <FieldExtractorSupported>
    <WorkflowCondition>
    <NotUsedAsMsProperty>
    Document_DateTaken = 3104

    <NotUsedAsMsProperty>
    <NotSupportedInFieldExtractor>
    Document_Direction = 3105
    ''' <summary>
    ''' DocumentLastItem closes the document range at 3999, with Document_Direction (3105) the
    ''' highest document value inside it. Document-named members numbered later, such as
    ''' Document_Version (18006) or Document_Number (21333), fall outside these bounds.
    ''' </summary>
    DocumentLastItem = 3999

    ''' <summary>
    ''' Parent_ProjectFirstItem opens 5000 to 5999, and 4000 to 4999 holds no member. From 5001 to
    ''' 5052 each member is its project counterpart plus 4000 (Parent_Project_Status 5052 against
    ''' Project_Status 1052), with the same holes at 5006, 5007, 5027 and 5051. No member in this
    ''' range carries FieldExtractorSupported or WorkflowCondition.
    ''' </summary>
    Parent_ProjectFirstItem = 5000

    <WorkflowTag>
    Parent_Project_Title = 5001     '"CachedValue" & "SharePointID|Title"
    <WorkflowTag>
    Parent_Project_Number = 5002     '"CachedValue" & "SharePointID|AnyNumber 11.0.3? (Only in book)"

    <WorkflowTag>
    Parent_Project_Created = 5003     '"CachedValue" & "SharePointID|Created"

    <WorkflowTag>
    Parent_Project_CreatedBy_DisplayName = 5004     ' "CachedValue" & "SharePointID|Person_DisplayName"

    <WorkflowTag>
    Parent_Project_CreatedBy_PrimaryEmail = 5005       '"CachedValue" & "SharePointID|Person_Addresses|EmailAddresses"

    <WorkflowTag>
    Parent_Project_CreatedBy_Primary_Phone = 5008    '"CachedValue" & "SharePointID|Person_Addresses|PrimaryAddress|PhoneNo"

    ''' <summary>
    ''' Members 5009 to 5013 carry no attribute at all, while their twins 1009 to 1013 carry three
    ''' each, so every marker test returns false for these parent-project address parts.
    ''' </summary>
    Parent_Project_CreatedBy_Primary_Address_Street = 5009   '"CachedValue" & "SharePointID|Person_Addresses|PrimaryAddress|Street"

    Parent_Project_CreatedBy_Primary_Address_Zip_code = 5010  '"CachedValue" & "SharePointID|Person_Addresses|PrimaryAddress|ZipCode"

    Parent_Project_CreatedBy_Primary_Address_City = 5011 '"CachedValue" & "SharePointID|Person_Addresses|PrimaryAddress|City"

    Parent_Project_CreatedBy_Primary_Address_Region = 5012 '"SharePointID|Person_Addresses|PrimaryAddress|Region"

    Parent_Project_CreatedBy_Primary_Address_Country = 5013   '"CachedValue" & "SharePointID|Person_Addresses|PrimaryAddress|Country"

    <WorkflowTag>
    Parent_Project_CreatedBy_Initials = 5014  '"CachedValue" & "SharePointID|Person_Initials"

    <WorkflowTag>
    Parent_Project_CreatedBy_Account = 5015   'filtring dans les dossiers					"SharePointID|Person_Account"

    <WorkflowTag>
    Parent_Project_CreatedBy_Domain = 5016

    ' 5.4A.2
    <WorkflowTag>
    Parent_Project_CreatedBy_First_Name = 5017  '2011
    <WorkflowTag>
    Parent_Project_CreatedBy_Last_Name = 5018  '2011
    <WorkflowTag>
    <EmptyValueAllowed>
    Parent_Project_CreatedBy_Description = 5019  '2011
    <WorkflowTag>
    Parent_Project_CreatedBy_Office = 5020  '2011
    <WorkflowTag>
    Parent_Project_CreatedBy_Title = 5021  '2011
    <WorkflowTag>
    Parent_Project_CreatedBy_Department = 5022  '2011
    <WorkflowTag>
    Parent_Project_CreatedBy_Company = 5023  '2011

    ''' <summary>
    ''' Every manager member from 5024 to 5042 carries NotSupportedInFieldExtractor, and WorkflowTag
    ''' appears on 5024 and 5033 to 5042, the same tag pattern as the project manager run 1024 to
    ''' 1042.
    ''' </summary>
    <NotSupportedInFieldExtractor>
    <WorkflowTag>
    Parent_Project_CreatedBy_Manager_Display_Name = 5024   '"CachedValue" & "SharePointID|Person_Manager_DisplayName"
    <NotSupportedInFieldExtractor>
    Parent_Project_CreatedBy_Manager_Primary_Email = 5025  '"CachedValue" & "SharePointID|Person_Manager_Addresses|PrimaryEmail"
    <NotSupportedInFieldExtractor>
    Parent_Project_CreatedBy_Manager_Primary_Phone = 5026  '"CachedValue" & "SharePointID|Person_Manager_Addresses|PrimaryAddress|PhoneNo"

    <NotSupportedInFieldExtractor>
    Parent_Project_CreatedBy_Manager_Street = 5028      '"CachedValue" & "SharePointID|Person_Manager_Addresses|PrimaryAddress|Street"

    <NotSupportedInFieldExtractor>
    Parent_Project_CreatedBy_Manager_Zip_code = 5029  '"CachedValue" & "SharePointID|Person_Manager_Addresses|PrimaryAddress|ZipCode"

    <NotSupportedInFieldExtractor>
    Parent_Project_CreatedBy_Manager_City = 5030  '"CachedValue" & "SharePointID|?"

    <NotSupportedInFieldExtractor>
    Parent_Project_CreatedBy_Manager_Region = 5031  '"CachedValue" & "SharePointID|?"

    <NotSupportedInFieldExtractor>
    Parent_Project_CreatedBy_Manager_Country = 5032  '"CachedValue" & "SharePointID|Person_Manager_Addresses|PrimaryAddress|Country"

    <NotSupportedInFieldExtractor>
    <WorkflowTag>
    Parent_Project_CreatedBy_Manager_Initials = 5033		 '"CachedValue" & "SharePointID|Person_Manager_Initials"

    <NotSupportedInFieldExtractor>
    <WorkflowTag>
    Parent_Project_CreatedBy_Manager_Account = 5034		 '"CachedValue" & "SharePointID|Person_Manager_Account"

    <NotSupportedInFieldExtractor>
    <WorkflowTag>
    Parent_Project_CreatedBy_Manager_Domain = 5035

    ' 5.4A.2
    <NotSupportedInFieldExtractor>
    <WorkflowTag>
    Parent_Project_CreatedBy_Manager_First_Name = 5036 '2011
    <NotSupportedInFieldExtractor>
    <WorkflowTag>
    Parent_Project_CreatedBy_Manager_Last_Name = 5037 '2011
    <NotSupportedInFieldExtractor>
    <WorkflowTag>
    <EmptyValueAllowed>
    Parent_Project_CreatedBy_Manager_Description = 5038  '2011
    <NotSupportedInFieldExtractor>
    <WorkflowTag>
    Parent_Project_CreatedBy_Manager_Office = 5039 '2011
    <NotSupportedInFieldExtractor>
    <WorkflowTag>
    Parent_Project_CreatedBy_Manager_Title = 5040 '2011
    <NotSupportedInFieldExtractor>
    <WorkflowTag>
    Parent_Project_CreatedBy_Manager_Department = 5041 '2011
    <NotSupportedInFieldExtractor>
    <WorkflowTag>
    Parent_Project_CreatedBy_Manager_Company = 5042  '2011

    <WorkflowTag>
    Parent_Project_Last_Edited = 5043   '"CachedValue" & "SharePointID|Last_x0020_edited"

    ''' <summary>
    ''' Parent_Project_Last_Edited_By (5044) has no attribute, unlike its twin 1044, which carries
    ''' three; likewise 5046 and 5047 have none, while 1046 and 1047 carry FieldExtractorSupported.
    ''' </summary>
    Parent_Project_Last_Edited_By = 5044 '"CachedValue" & "SharePointID|vti_editor"

    <WorkflowTag>
    Parent_Project_Path = 5045           '"CachedValue" & "SharePointID|vti_listname" & "\" & "SharePointID|vti_dirname"

    Parent_Project_Created_Time = 5046   '"CachedValue" & "SharePointID|Created_x0020_Time"

    Parent_Project_Last_Edited_Time = 5047

    <WorkflowTag>
    Parent_Project_Summary = 5048

    <WorkflowTag>
    Parent_Project_FileType = 5049               '"CachedValue" & "SharePointID|vti_listname"

    <WorkflowTag>
    Parent_Project_DocumentCount = 5050          '"CachedValue" & "SharePointID|DocumentCount"

    '5.2.4.6 Changed to "CachedValue" & "SharePointID|Status_x0020_Level"
    <WorkflowTag>
    Parent_Project_Status = 5052           '"CachedValue" & "SharePointID|Status_x0020_Level"

    ''' <summary>
    ''' Members 5053 to 5064 follow the OtherType order of 1054 to 1065 shifted by 3999. Only the
    ''' six manager variants, the even values 5054 to 5064, carry NotSupportedInFieldExtractor; the
    ''' odd ones carry nothing.
    ''' </summary>
    Parent_Project_CreatedBy_Address_OtherType = 5053	 '"CachedValue" & "SharePointID|Person_Addresses|OtherAddress|Street;City;Zip_code"
    <NotSupportedInFieldExtractor>
    Parent_Project_CreatedBy_Manager_Address_OtherType = 5054	   '"CachedValue" & "SharePointID|Person_Manager_Addresses|OtherAddress|Street;City;Zip_code"
    Parent_Project_Last_Edited_By_Address_OtherType = 5055 ' "CachedValue" & "SharePointID|Editor_Addresses|OtherAddress|Street;City;Zip_code"
    <NotSupportedInFieldExtractor>
    Parent_Project_Last_Edited_By_Manager_Address_OtherType = 5056 ' "CachedValue" & "SharePointID|Editor_Manager_Addresses|OtherAddress|Street;City;Zip_code"

    Parent_Project_CreatedBy_Phone_OtherType = 5057  '"CachedValue" & "SharePointID|Person_Addresses|OtherAddress|PhoneNo"
    <NotSupportedInFieldExtractor>
    Parent_Project_CreatedBy_Manager_Phone_OtherType = 5058  '"CachedValue" & "SharePointID|Person_Manager_Addresses|OtherAddress|PhoneNo"
    Parent_Project_Last_Edited_By_Phone_OtherType = 5059 '  "CachedValue" & "SharePointID|Editor_Addresses|OtherAddress|PhoneNo"
    <NotSupportedInFieldExtractor>
    Parent_Project_Last_Edited_By_Manager_Phone_OtherType = 5060 '  "CachedValue" & "SharePointID|Editor_Manager_Addresses|OtherAddress|PhoneNo"

    Parent_Project_CreatedBy_Email_OtherType = 5061 '"CachedValue" & "SharePointID|Person_Addresses|OtherAddress|Email"
    <NotSupportedInFieldExtractor>
    Parent_Project_CreatedBy_Manager_Email_OtherType = 5062 '"CachedValue" & "SharePointID|Person_Manager_Addresses|OtherAddress|Email"
    Parent_Project_Last_Edited_By_Email_OtherType = 5063 '"CachedValue" & "SharePointID|Editor_Addresses|OtherAddress|Email"
    <NotSupportedInFieldExtractor>
    Parent_Project_Last_Edited_By_Manager_Email_OtherType = 5064 '"CachedValue" & "SharePointID|Editor_Manager_Addresses|OtherAddress|Email"

    ''' <summary>
    ''' One of three parent-project members marked EmptyValueAllowed, with 5019 and 5038; its number
    ''' is not Project_Description (1080) plus 4000.
    ''' </summary>
    <EmptyValueAllowed>
    Parent_Project_Description = 5065 '"CachedValue" & "SharePointID|NVarCharValue"
    Parent_Project_Last_Edited_By_Account = 5066 '"CachedValue" & "SharePointID|Editor_Account"
    ''' <summary>
    ''' Members 5066 to 5068 carry no attribute, and Parent_ProjectLastItem at 5999 leaves 5069 to
    ''' 5998 without members.
    ''' </summary>
    Parent_Project_Parties = 5067 'added for project display template bugfix  --> Party cannot be parent project number
    Parent_Project_CurrencyCode = 5068 ' 6.0.168
    Parent_ProjectLastItem = 5999

    ''' <summary>
    ''' Company_FirstItem opens 6000 to 6999, with 6004 and 6009 left without members. The person
    ''' block repeats these numbers plus 1000 for 6001 to 6013 (Company_URL 6005, Person_URL 7005),
    ''' but inserts Person_FirstName, LastName and DisplayName at 7014 to 7016, so
    ''' Company_ContactList 6014 pairs with Person_ContactList 7017.
    ''' </summary>
    Company_FirstItem = 6000

    <FieldExtractorSupported>
    Company_Addresses = 6001 ' "OfficeLocation"
    <FieldExtractorSupported>
    Company_EmailAddresses = 6002 ' "WorkEmail"
    <FieldExtractorSupported>
    Company_Phones = 6003

    <FieldExtractorSupported>
    <WorkflowCondition>
    <WorkflowTag>
    Company_URL = 6005  'filtring dans les dossiers

    ''' <summary>
    ''' Company_Company is the only company member without FieldExtractorSupported; it carries just
    ''' NotSupportedInFieldExtractor.
    ''' </summary>
    <NotSupportedInFieldExtractor>
    Company_Company = 6006

    <FieldExtractorSupported>
    <WorkflowCondition>
    <WorkflowTag>
    Company_Name = 6007

    <FieldExtractorSupported>
    <WorkflowCondition>
    <WorkflowTag>
    Company_Account = 6008

    <FieldExtractorSupported>
    <WorkflowCondition>
    <WorkflowTag>
    Company_Created = 6010

    <FieldExtractorSupported>
    <WorkflowCondition>
    <WorkflowTag>
    Company_CreatedBy = 6011

    <FieldExtractorSupported>
    <WorkflowCondition>
    <WorkflowTag>
    Company_LastEdited = 6012

    <FieldExtractorSupported>
    <WorkflowCondition>
    <WorkflowTag>
    Company_LastEditedBy = 6013

    <FieldExtractorSupported>
    <WorkflowCondition>
    <WorkflowTag>
    Company_ContactList = 6014

    Company_LastItem = 6999

    Person_FirstItem = 7000

    ' 5.3A3.1 "CachedValue" & "SharePointID|Person_Addresses|Other"
    <FieldExtractorSupported>
    Person_Addresses = 7001 ' "OfficeLocation"
    <FieldExtractorSupported>
    Person_EmailAddresses = 7002 ' "WorkEmail"
    <FieldExtractorSupported>
    Person_Phones = 7003


    <FieldExtractorSupported>
    <WorkflowCondition>
    <WorkflowTag>
    Person_URL = 7005

    <FieldExtractorSupported>
    <WorkflowCondition>
    <WorkflowTag>
    Person_Company = 7006

    ''' <summary>
    ''' Person_Name carries both FieldExtractorSupported and NotSupportedInFieldExtractor, whereas
    ''' its company twin Company_Name (6007) carries only the first, so the two differ for any
    ''' lookup that reads the negative marker.
    ''' </summary>
    <FieldExtractorSupported>
    <WorkflowCondition>
    <WorkflowTag>
    <NotSupportedInFieldExtractor>
    Person_Name = 7007

    <FieldExtractorSupported>
    <WorkflowCondition>
    <WorkflowTag>
    Person_Account = 7008

    <FieldExtractorSupported>
    <WorkflowCondition>
    <WorkflowTag>
    Person_Created = 7010

    <FieldExtractorSupported>
    <WorkflowCondition>
    <WorkflowTag>
    Person_CreatedBy = 7011

    <FieldExtractorSupported>
    <WorkflowCondition>
    <WorkflowTag>
    Person_LastEdited = 7012

    <FieldExtractorSupported>
    <WorkflowCondition>
    <WorkflowTag>
    Person_LastEditedBy = 7013

    <FieldExtractorSupported>
    <WorkflowCondition>
    <WorkflowTag>
    Person_FirstName = 7014

    <FieldExtractorSupported>
    <WorkflowCondition>
    <WorkflowTag>
    Person_LastName = 7015

    <FieldExtractorSupported>
    <WorkflowCondition>
    <WorkflowTag>
    Person_DisplayName = 7016

    <FieldExtractorSupported>
    <WorkflowCondition>
    <WorkflowTag>
    Person_ContactList = 7017

    Person_LastItem = 7999

    ''' <summary>
    ''' Task fields occupy 8001 to 8022, with 8004 left without a member. Each of 8001 to 8017
    ''' carries FieldExtractorSupported, WorkflowCondition and WorkflowTag.
    ''' </summary>
    Task_FirstItem = 8000

    <FieldExtractorSupported>
    <WorkflowCondition>
    <WorkflowTag>
    Task_Created = 8001         ' new Date(SharePointID|Created)

    <FieldExtractorSupported>
    <WorkflowCondition>
    <WorkflowTag>
    Task_CreatedBy = 8002         ' SharePointID|Created_x0020_by

    <FieldExtractorSupported>
    <WorkflowCondition>
    <WorkflowTag>
    Task_Subject = 8003         ' SharePointID|Title

    <FieldExtractorSupported>
    <WorkflowCondition>
    <WorkflowTag>
    Task_Type = 8005          ' SharePointID|vti_listname

    <FieldExtractorSupported>
    <WorkflowCondition>
    <WorkflowTag>
    Task_DueDate = 8006           ' SharePointID|DueDate

    <FieldExtractorSupported>
    <WorkflowCondition>
    <WorkflowTag>
    Task_StartDate = 8007     ' SharePointID|StartDate

    <FieldExtractorSupported>
    <WorkflowCondition>
    <WorkflowTag>
    Task_Status = 8008                ' SharePointID|Status

    <FieldExtractorSupported>
    <WorkflowCondition>
    <WorkflowTag>
    Task_Priority = 8009              ' SharePointID|Priority

    <FieldExtractorSupported>
    <WorkflowCondition>
    <WorkflowTag>
    Task_Fulfilled = 8010             ' SharePointID|Resolution_x0020_Progress

    ''' <summary>
    ''' Task_AssignedTo and Task_Conversation (8021) are the only task members marked both
    ''' WorkflowEditable and EmptyValueAllowed.
    ''' </summary>
    <FieldExtractorSupported>
    <WorkflowCondition>
    <WorkflowTag>
    <WorkflowEditable>
    <EmptyValueAllowed>
    Task_AssignedTo = 8011        ' SharePointID|AssignedTo

    <FieldExtractorSupported>
    <WorkflowCondition>
    <WorkflowTag>
    Task_FinishDate = 8012        ' SharePointID|CompletedDate

    <FieldExtractorSupported>
    <WorkflowCondition>
    <WorkflowTag>
    Task_TotalWork = 8013         ' SharePointID|ItemCount

    <FieldExtractorSupported>
    <WorkflowCondition>
    <WorkflowTag>
    Task_ActualWork = 8014        ' SharePointID|PercentComplete

    <FieldExtractorSupported>
    <WorkflowCondition>
    <WorkflowTag>
    Task_Companies = 8015         ' SharePointID|Company

    <FieldExtractorSupported>
    <WorkflowCondition>
    <WorkflowTag>
    Task_Kilometers = 8016        ' SharePointID|Mileage

    <FieldExtractorSupported>
    <WorkflowCondition>
    <WorkflowTag>
    Task_PaymentInformation = 8017 ' SharePointID|BillingInformation

    ''' <summary>
    ''' The reminder members 8018 to 8020 carry only NotSupportedInFieldExtractor, unlike the task
    ''' fields before them.
    ''' </summary>
    <NotSupportedInFieldExtractor>
    Task_ReminderList = 8018

    <NotSupportedInFieldExtractor>
    Task_ReminderAssigned = 8019

    <NotSupportedInFieldExtractor>
    Task_ReminderMe = 8020

    <FieldExtractorSupported>
    <WorkflowCondition>
    <WorkflowTag>
    <WorkflowEditable>
    <EmptyValueAllowed>
    Task_Conversation = 8021   ' SharePointID|Body

    ''' <summary>
    ''' Task_LastEditedBy (8022) lacks the WorkflowTag that 8001 to 8017 carry, and is the highest
    ''' task value before Task_LastItem.
    ''' </summary>
    <FieldExtractorSupported>
    <WorkflowCondition>
    Task_LastEditedBy = 8022

    Task_LastItem = 8999

    ' version 3.0.1
    WfForm_FirstItem = 9000

    ''' <summary>
    ''' Each form member from 9001 to 9006 carries the same three markers, and the numbers run
    ''' without a hole under the bounds 9000 and 9999.
    ''' </summary>
    <FieldExtractorSupported>
    <WorkflowCondition>
    <WorkflowTag>
    WfForm_Title = 9001

    <FieldExtractorSupported>
    <WorkflowCondition>
    <WorkflowTag>
    WfForm_Created = 9002

    <FieldExtractorSupported>
    <WorkflowCondition>
    <WorkflowTag>
    WfForm_CreatedBy = 9003

    <FieldExtractorSupported>
    <WorkflowCondition>
    <WorkflowTag>
    WfForm_LastEdited = 9004

    <FieldExtractorSupported>
    <WorkflowCondition>
    <WorkflowTag>
    WfForm_LastEditedBy = 9005

    <FieldExtractorSupported>
    <WorkflowCondition>
    <WorkflowTag>
    WfForm_FormId = 9006

    WfForm_LastItem = 9999

    ''' <summary>
    ''' General fields use 10001 to 10005: General_User and Current_User carry no attribute,
    ''' Identity carries only NotSupportedInFieldExtractor, and the two CurrentUser fields only
    ''' FieldExtractorSupported.
    ''' </summary>
    General_FirstItem = 10000
    General_User = 10001

    <FieldExtractorSupported>
    CurrentUser_DisplayName = 10002

    <NotSupportedInFieldExtractor>
    Identity = 10003

    <FieldExtractorSupported>
    CurrentUser_Account = 10004

    Current_User = 10005
    General_LastItem = 10999

    ''' <summary>
    ''' User fields use 11001 to 11024 and 11050 to 11052; 11010, 11012, 11014 and 11025 to 11049
    ''' have no member, so User_FirstName sits at 11050. Contact fields repeat each user number plus
    ''' 1000, for example User_City 11007 and Contact_City 12007, User_FirstName 11050 and
    ''' Contact_FirstName 12050.
    ''' </summary>
    User_FirstItem = 11000

    <FieldExtractorSupported>
    <WorkflowCondition>
    <WorkflowTag>
    User_LastName = 11001            '"SharePointID|lastname"

    <FieldExtractorSupported>
    <WorkflowCondition>
    <WorkflowTag>
    User_DisplayName = 11002         '"SharePointID|DisplayName"

    <FieldExtractorSupported>
    <WorkflowCondition>
    <WorkflowTag>
    User_URL = 11003      'filtring dans les dossiers        "SharePointID|WebSite"

    <FieldExtractorSupported>
    <WorkflowCondition>
    <WorkflowTag>
    User_Street = 11004   'filtring dans les dossiers

    <FieldExtractorSupported>
    <WorkflowCondition>
    <WorkflowTag>
    User_Region = 11005        'filtring dans les dossiers

    <FieldExtractorSupported>
    <WorkflowCondition>
    <WorkflowTag>
    User_ZipCode = 11006      'filtring dans les dossiers

    <FieldExtractorSupported>
    <WorkflowCondition>
    <WorkflowTag>
    User_City = 11007      'filtring dans les dossiers

    <FieldExtractorSupported>
    <WorkflowCondition>
    <WorkflowTag>
    User_Country = 11008      'filtring dans les dossiers

    ''' <summary>
    ''' User_Address_Primary carries FieldExtractorSupported and WorkflowTag but not
    ''' WorkflowCondition, unlike the phone and email primaries at 11011 and 11013.
    ''' </summary>
    <FieldExtractorSupported>
    <WorkflowTag>
    User_Address_Primary = 11009

    <FieldExtractorSupported>
    <WorkflowCondition>
    <WorkflowTag>
    User_Phone_Primary = 11011

    <FieldExtractorSupported>
    <WorkflowCondition>
    <WorkflowTag>
    User_Email_Primary = 11013

    <FieldExtractorSupported>
    <WorkflowCondition>
    <WorkflowTag>
    User_Office = 11015     'filtring dans les dossiers

    <FieldExtractorSupported>
    <WorkflowCondition>
    <WorkflowTag>
    User_Initials = 11016   'filtring dans les dossiers

    <FieldExtractorSupported>
    <WorkflowCondition>
    <WorkflowTag>
    User_Description = 11017

    <FieldExtractorSupported>
    <WorkflowCondition>
    <WorkflowTag>
    User_Title = 11018      'filtring dans les dossiers

    <FieldExtractorSupported>
    <WorkflowCondition>
    <WorkflowTag>
    User_Department = 11019     'filtring dans les dossiers

    <FieldExtractorSupported>
    <WorkflowCondition>
    <WorkflowTag>
    User_Company = 11020

    ''' <summary>
    ''' User_Position and User_GroupName carry no attribute, while Contact_Position (12021) carries
    ''' three markers, so the plus-1000 twins differ in their flags here.
    ''' </summary>
    User_Position = 11021
    User_GroupName = 11022

    <FieldExtractorSupported>
    <WorkflowCondition>
    <WorkflowTag>
    User_Account = 11023     '"SharePointID|Account"

    <FieldExtractorSupported>
    <WorkflowCondition>
    <WorkflowTag>
    User_Domain = 11024       'filtring dans les dossiers

    <FieldExtractorSupported>
    <WorkflowCondition>
    <WorkflowTag>
    User_FirstName = 11050          '"SharePointID|firstname"

    ''' <summary>
    ''' User_Icon and User_Properties_Button (11052) carry both NotSupportedInFieldExtractor and
    ''' NotUsedAsMsProperty, the same pair the icon and URL document members from 3070 carry.
    ''' </summary>
    <NotSupportedInFieldExtractor>
    <NotUsedAsMsProperty>
    User_Icon = 11051

    <NotSupportedInFieldExtractor>
    <NotUsedAsMsProperty>
    User_Properties_Button = 11052

    User_LastItem = 11999

    ''' <summary>
    ''' Contact_FirstItem opens 12000 to 12999 and mirrors the user block plus 1000 up to 12050;
    ''' Contact_Relation, Contact_Cpr and Contact_Cvr (12051 to 12053) have no user twin, as 11051
    ''' and 11052 name the icon and button fields and 11053 has no member.
    ''' </summary>
    Contact_FirstItem = 12000

    <FieldExtractorSupported>
    <WorkflowCondition>
    <WorkflowTag>
    Contact_LastName = 12001        '"SharePointID|lastname"

    <FieldExtractorSupported>
    <WorkflowCondition>
    <WorkflowTag>
    Contact_DisplayName = 12002      '"SharePointID|DisplayName"

    <FieldExtractorSupported>
    <WorkflowCondition>
    <WorkflowTag>
    Contact_URL = 12003  'filtring dans les dossiers       "SharePointID|WebSite"

    <FieldExtractorSupported>
    <WorkflowCondition>
    <WorkflowTag>
    Contact_Street = 12004  'filtring dans les dossiers

    <FieldExtractorSupported>
    <WorkflowCondition>
    <WorkflowTag>
    Contact_Region = 12005  'filtring dans les dossiers

    <FieldExtractorSupported>
    <WorkflowCondition>
    <WorkflowTag>
    Contact_ZipCode = 12006  'filtring dans les dossiers

    <FieldExtractorSupported>
    <WorkflowCondition>
    <WorkflowTag>
    Contact_City = 12007  'filtring dans les dossiers

    <FieldExtractorSupported>
    <WorkflowCondition>
    <WorkflowTag>
    Contact_Country = 12008  'filtring dans les dossiers

    <FieldExtractorSupported>
    <WorkflowTag>
    Contact_Address_Primary = 12009

    <FieldExtractorSupported>
    <WorkflowCondition>
    <WorkflowTag>
    Contact_Phone_Primary = 12011

    <FieldExtractorSupported>
    <WorkflowCondition>
    <WorkflowTag>
    Contact_Email_Primary = 12013

    ''' <summary>
    ''' Contact_Office to Contact_Company (12015 to 12020) carry no attribute, although their user
    ''' twins 11015 to 11020 each carry three markers; Contact_GroupName (12022) likewise has none.
    ''' </summary>
    Contact_Office = 12015

    Contact_Initials = 12016

    Contact_Description = 12017

    Contact_Title = 12018

    Contact_Department = 12019

    Contact_Company = 12020

    <FieldExtractorSupported>
    <WorkflowCondition>
    <WorkflowTag>
    Contact_Position = 12021

    Contact_GroupName = 12022

    <FieldExtractorSupported>
    <WorkflowCondition>
    <WorkflowTag>
    Contact_Account = 12023    '"SharePointID|Account"

    <FieldExtractorSupported>
    <WorkflowCondition>
    <WorkflowTag>
    Contact_FirstName = 12050          '"SharePointID|firstname"

    <FieldExtractorSupported>
    <WorkflowCondition>
    <WorkflowTag>
    Contact_Relation = 12051          '"SharePointID|relation"

    <FieldExtractorSupported>
    <WorkflowCondition>
    <WorkflowTag>
    Contact_Cpr = 12052          '"SharePointID|cpr"

    <FieldExtractorSupported>
    <WorkflowCondition>
    <WorkflowTag>
    Contact_Cvr = 12053          '"SharePointID|cvr"

    Contact_LastItem = 12999

    'Field for WebPart
    WebPart_FirstItem = 13000

    ''' <summary>
    ''' WebPart fields 13001 to 13008, Web fields 14001 to 14006 and WebMenu_Item_Name 15001 carry
    ''' no attributes, so every marker test is false for them and only the range bounds tell them
    ''' apart.
    ''' </summary>
    WebPart_Title = 13001
    WebPart_Subtitle = 13002
    WebPart_Alt_Title = 13003
    WebPart_Image1 = 13004
    WebPart_Image2 = 13005
    WebPart_Image3 = 13006
    WebPart_Document_Create_Button = 13007
    WebPart_Document_Create_Button_Url = 13008

    WebPart_LastItem = 13999
    ''' <summary>
    ''' Web_FirstItem (14000) directly follows WebPart_LastItem (13999), so the two ranges touch
    ''' with no number between them.
    ''' </summary>
    Web_FirstItem = 14000
    Web_Active_WebSite_Title = 14001
    Web_Active_WebSite_Url = 14002
    Web_Active_User_DisplayName = 14003
    Web_Active_User_Account = 14004
    Web_Active_Project_Title = 14005
    Web_Active_Project_Number = 14006
    Web_LastItem = 14999

    WebMenu_FirstItem = 15000

    ''' <summary>
    ''' The only member inside the WebMenu bounds 15000 and 15999.
    ''' </summary>
    WebMenu_Item_Name = 15001          'Not a DataDictionary item

    WebMenu_LastItem = 15999

    ''' <summary>
    ''' Every SearchResultView member, both bounds included, carries NotUsedAsMsProperty and nothing
    ''' else.
    ''' </summary>
    <NotUsedAsMsProperty>
    SearchResultView_FirstItem = 16000

    <NotUsedAsMsProperty>
    SearchResultView_Icon = 16001       'Filter by Icon

    <NotUsedAsMsProperty>
    SearchResultView_Name = 16002       'Filter by Name

    <NotUsedAsMsProperty>
    SearchResultView_Relevance = 16003  'Relevance is Sharepoint term

    <NotUsedAsMsProperty>
    SearchResultView_Number = 16004     'Filter by Number

    <NotUsedAsMsProperty>
    SearchResultView_Title = 16005      'Filter by Title

    <NotUsedAsMsProperty>
    SearchResultView_Created = 16006    'Filter by DateTime

    <NotUsedAsMsProperty>
    SearchResultView_CreatedBy = 16007  'Filter by "SharePointID|Person_Account"

    <NotUsedAsMsProperty>
    SearchResultView_LastEdited = 16008 'Filter by DateTime

    <NotUsedAsMsProperty>
    SearchResultView_LastEditedBy = 16009 'Filter by "SharePointID|Person_Account"

    <NotUsedAsMsProperty>
    SearchResultView_JournalPicker = 16010 'Filter by "SharePointID|vti_journalitem"   Byte[]

    <NotUsedAsMsProperty>
    SearchResultView_Parts = 16011      'Filter by "SharePointID|Party"               List<String>

    <NotUsedAsMsProperty>
    SearchResultView_Status = 16012     'Filter by "SharePointID|Status"

    <NotUsedAsMsProperty>
    SearchResultView_Description = 16013 'Filter by "SharePointID|Description"

    <NotUsedAsMsProperty>
    SearchResultView_FileType = 16014   'Filter by "SharePointID|vti_listname" vti_listname

    <NotUsedAsMsProperty>
    SearchResultView_StateIcons = 16015 'Filter by "SharePointID|File_x0020_Type"

    <NotUsedAsMsProperty>
    SearchResultView_LastItem = 16999

    ''' <summary>
    ''' The CurrentObject range 17000 to 17999 likewise marks every member, bounds included, with
    ''' NotUsedAsMsProperty only. 17009 has no member, so the created-by fields start at 17010.
    ''' </summary>
    <NotUsedAsMsProperty>
    CurrentObject_FirstItem = 17000

    <NotUsedAsMsProperty>
    CurrentObject_Number = 17001

    <NotUsedAsMsProperty>
    CurrentObject_Title = 17002

    <NotUsedAsMsProperty>
    CurrentObject_Created = 17003

    <NotUsedAsMsProperty>
    CurrentObject_Type = 17004

    <NotUsedAsMsProperty>
    CurrentObject_Status = 17005

    <NotUsedAsMsProperty>
    CurrentObject_Path = 17006

    <NotUsedAsMsProperty>
    CurrentObject_Summary = 17007

    <NotUsedAsMsProperty>
    CurrentObject_Description = 17008

    <NotUsedAsMsProperty>
    CurrentObject_CreatedBy_DisplayName = 17010 'Filter by "SharePointID|Created_x0020_By"

    <NotUsedAsMsProperty>
    CurrentObject_CreatedBy_PrimaryEmail = 17011 'Filter by "SharePointID|Created_x0020_By_x003a__x0020_Email"

    <NotUsedAsMsProperty>
    CurrentObject_CreatedBy_Primary_Address_Street = 17012 'Filter by "SharePointID|Created_x0020_By_x003a__x0020_Street"

    <NotUsedAsMsProperty>
    CurrentObject_CreatedBy_Primary_Address_Zip_code = 17013 'Filter by "SharePointID|Created_x0020_By_x003a__x0020_Zip"

    <NotUsedAsMsProperty>
    CurrentObject_CreatedBy_Primary_Address_City = 17014 'Filter by "SharePointID|Created_x0020_By_x003a__x0020_City"

    <NotUsedAsMsProperty>
    CurrentObject_CreatedBy_Primary_Address_Region = 17015

    <NotUsedAsMsProperty>
    CurrentObject_CreatedBy_Primary_Address_Country = 17016 'Filter by "SharePointID|Created_x0020_By_x003a__x0020_Country"

    <NotUsedAsMsProperty>
    CurrentObject_CreatedBy_Initials = 17017 'Filter by "SharePointID|Created_x0020_By_x003a__x0020_Initials"

    <NotUsedAsMsProperty>
    CurrentObject_CreatedBy_Account = 17018 'Filter by "SharePointID|Created_x0020_By_x003a__x0020_Account"

    <NotUsedAsMsProperty>
    CurrentObject_CreatedBy_First_Name = 17019 '2011 'Filter by "SharePointID|Created_x0020_By_x003a__x0020_First_x0020_Name"

    <NotUsedAsMsProperty>
    CurrentObject_CreatedBy_Last_Name = 17020 '2011 'Filter by "SharePointID|Created_x0020_By_x003a__x0020_Last_x0020_Naem"

    <NotUsedAsMsProperty>
    CurrentObject_CreatedBy_Description = 17021 '2011 'Filter by "SharePointID|Created_x0020_By_x003a__x0020_Description"

    <NotUsedAsMsProperty>
    CurrentObject_CreatedBy_Office = 17022 '2011 'Filter by "SharePointID|Created_x0020_By_x003a__x0020_Office"

    <NotUsedAsMsProperty>
    CurrentObject_CreatedBy_Title = 17023 '2011 'Filter by "SharePointID|Created_x0020_By_x003a__x0020_Title"

    <NotUsedAsMsProperty>
    CurrentObject_CreatedBy_Department = 17024 '2011 'Filter by "SharePointID|Created_x0020_By_x003a__x0020_Department"

    <NotUsedAsMsProperty>
    CurrentObject_CreatedBy_Company = 17025 '2011 'Filter by "SharePointID|Created_x0020_By_x003a__x0020_Company"

    ''' <summary>
    ''' The manager run 17026 to 17043 has no hole, unlike the project run 1024 to 1042, which skips
    ''' 1027, so CurrentObject numbers cannot be derived from project numbers by one offset:
    ''' Manager_Display_Name is 17026 here and 1024 there, Manager_Street 17029 and 1028.
    ''' </summary>
    <NotUsedAsMsProperty>
    CurrentObject_CreatedBy_Manager_Display_Name = 17026
    <NotUsedAsMsProperty>
    CurrentObject_CreatedBy_Manager_Primary_Email = 17027
    <NotUsedAsMsProperty>
    CurrentObject_CreatedBy_Manager_Primary_Phone = 17028
    <NotUsedAsMsProperty>
    CurrentObject_CreatedBy_Manager_Street = 17029
    <NotUsedAsMsProperty>
    CurrentObject_CreatedBy_Manager_Zip_code = 17030
    <NotUsedAsMsProperty>
    CurrentObject_CreatedBy_Manager_City = 17031
    <NotUsedAsMsProperty>
    CurrentObject_CreatedBy_Manager_Region = 17032
    <NotUsedAsMsProperty>
    CurrentObject_CreatedBy_Manager_Country = 17033
    <NotUsedAsMsProperty>
    CurrentObject_CreatedBy_Manager_Initials = 17034
    <NotUsedAsMsProperty>
    CurrentObject_CreatedBy_Manager_Account = 17035
    <NotUsedAsMsProperty>
    CurrentObject_CreatedBy_Manager_Domain = 17036 '2011 'Filter by "SharePointID|Created_x0020_By_x003a__x0020_Domain"

    <NotUsedAsMsProperty>
    CurrentObject_CreatedBy_Manager_First_Name = 17037 '2011 'Filter by "SharePointID|Created_x0020_By_x003a__x0020_Manager_x003a__x0020_First_x0020_Name"
    <NotUsedAsMsProperty>
    CurrentObject_CreatedBy_Manager_Last_Name = 17038 '2011 'Filter by "SharePointID|Created_x0020_By_x003a__x0020_Manager_x003a__x0020_Last_x0020_Name"
    <NotUsedAsMsProperty>
    CurrentObject_CreatedBy_Manager_Description = 17039 '2011 'Filter by "SharePointID|Created_x0020_By_x003a__x0020_Manager_x003a__x0020_Description"
    <NotUsedAsMsProperty>
    CurrentObject_CreatedBy_Manager_Office = 17040 '2011'Filter by "SharePointID|Created_x0020_By_x003a__x0020_Manager_x003a__x0020_Office"
    <NotUsedAsMsProperty>
    CurrentObject_CreatedBy_Manager_Title = 17041 '2011'Filter by "SharePointID|Created_x0020_By_x003a__x0020_Manager_x003a__x0020_Title"
    <NotUsedAsMsProperty>
    CurrentObject_CreatedBy_Manager_Department = 17042 '2011'Filter by "SharePointID|Created_x0020_By_x003a__x0020_Manager_x003a__x0020_Department"
    <NotUsedAsMsProperty>
    CurrentObject_CreatedBy_Manager_Company = 17043 '2011'Filter by "SharePointID|Created_x0020_By_x003a__x0020_Manager_x003a__x0020_Company"

    <NotUsedAsMsProperty>
    CurrentObject_Last_Edited = 17044

    <NotUsedAsMsProperty>
    CurrentObject_Last_Edited_Time = 17045

    <NotUsedAsMsProperty>
    CurrentObject_Last_Edited_By = 17046

    <NotUsedAsMsProperty>
    CurrentObject_Last_Edited_By_Account = 17047 'Filter by "SharePointID|Editor_x003a__x0020_Account"

    <NotUsedAsMsProperty>
    CurrentObject_Last_Edited_By_Address_OtherType = 17048 'Filter by "SharePointID|Editor_x003a__x0020_Addresses|OtherAddress|Street;City;Zip_code"

    <NotUsedAsMsProperty>
    CurrentObject_Last_Edited_By_Email_OtherType = 17049 'Filter by "SharePointID|Editor_x003a__x0020_Addresses|OtherEmail|Email"

    <NotUsedAsMsProperty>
    CurrentObject_Last_Edited_By_Phone_OtherType = 17050 'Filter by "SharePointID|Editor_x003a__x0020_Addresses|OtherPhone|PhoneNo"

    <NotUsedAsMsProperty>
    CurrentObject_Last_Edited_By_Manager_Address_OtherType = 17051 'Filter by "SharePointID|Editor_x003a__x0020_Manager_x003a__x0020_Addresses|OtherAddress|Street;City;Zip_code"

    <NotUsedAsMsProperty>
    CurrentObject_Last_Edited_By_Manager_Email_OtherType = 17052 'Filter by "SharePointID|Editor_x003a__x0020_Manager_x003a__x0020_Addresses|OtherEmail|Email"

    <NotUsedAsMsProperty>
    CurrentObject_Last_Edited_By_Manager_Phone_OtherType = 17053 'Filter by "SharePointID|Editor_x003a__x0020_Manager_x003a__x0020_Addresses|OtherPhone|PhoneNo"

    ''' <summary>
    ''' CurrentObject_NearestOUName (17054) and NearestOUName (21000) are separate values, so a
    ''' comparison against one never matches the other.
    ''' </summary>
    <NotUsedAsMsProperty>
    CurrentObject_NearestOUName = 17054

    <NotUsedAsMsProperty>
    CurrentObject_LastItem = 17999

    ''' <summary>
    ''' Members 18000 to 18006 have no FirstItem or LastItem of their own and fall between
    ''' CurrentObject_LastItem (17999) and ExplorerView_FirstItem (19000), so no range test in this
    ''' enum contains them.
    ''' </summary>
    <FieldExtractorSupported>
    <EmptyValueAllowed>
    AutomaticDiscardingCode = 18000       'SharepointFieldValue: "CachedValue" & "SharePointID|vti_x005f_dfcode"   FieldExtractor: "vti_dfcode" String

    ''' <summary>
    ''' Obsolete with True turns any source reference to this name into a compile error, yet the
    ''' value 18001 still exists: Enum.GetValues lists it, Enum.Parse accepts its name and a cast
    ''' from 18001 yields it. LatestDocumentPublishDate (18002) behaves the same way.
    ''' </summary>
    <Obsolete("obsolete", True)>
    <FieldExtractorSupported>
    AutomaticDiscardingDate = 18001        'SharepointFieldValue: "CachedValue" & "SharePointID|vti_x005f_dfdate"   FieldExtractor:  "vti_dfdate" DateTime Cast String to DateTime

    <Obsolete("obsolete", True)>
    <FieldExtractorSupported>
    LatestDocumentPublishDate = 18002   'SharepointFieldValue: "CachedValue" & "SharePointID|vti_x005f_publishdate" FieldExtractor:  "vti_publishdate" String

    <FieldExtractorSupported>
    ArchivingAction = 18003         'SharepointFieldValue: "SharePointID|Status"  FieldExtractor:   "vti_statusname" String

    <FieldExtractorSupported>
    JournalDate = 18004   '"CachedValue" & "SharePointID|vti_x005f_journalitem" DateTime
    ' reported internally: value is saved as System.DateTime

    '/////////////////////////////////////////////////////////////////////////////////
    'New fields added for  5.2 (15.June.2012)
    '/////////////////////////////////////////////////////////////////////////////////

    <FieldExtractorSupported>
    StateIcons = 18005   ' "CachedValue" & "SharePointID|File_x0020_Type" String

    ''' <summary>
    ''' Document_Version (18006) lies outside the document range 2000 to 3999 and is a different
    ''' value from DocumentVersion (21142) and Version (21332).
    ''' </summary>
    <FieldExtractorSupported>
    Document_Version = 18006             'SharepointFieldValue: "CachedValue" & "SharePointID|Status"   FieldExtractor: "vti_versionname"  String

    '/////////////////////////////////////////////////////////////////////////////////
    'End of New fields added for  5.2 (14.June.2012)
    '/////////////////////////////////////////////////////////////////////////////////

    'ExplorerView fields are not stored from server side like other cache fields.
    'They are only available in mobile client and they will be calculated from TBY column of data table
    'Operator, filter, grouping and sorting would not be possible to ExplolrerView Feilds

    <NotUsedAsMsProperty>
    ExplorerView_FirstItem = 19000

    ''' <summary>
    ''' ExplorerView_Name to ExplorerView_CheckedOutTo (19001 to 19007) each pair
    ''' NotUsedAsMsProperty with FieldExtractorSupported, while the two bounds carry
    ''' NotUsedAsMsProperty alone.
    ''' </summary>
    <NotUsedAsMsProperty>
    <FieldExtractorSupported>
    ExplorerView_Name = 19001          'added for mobile version

    <NotUsedAsMsProperty>
    <FieldExtractorSupported>
    ExplorerView_Description = 19002    'added for mobile version

    <NotUsedAsMsProperty>
    <FieldExtractorSupported>
    ExplorerView_CreatedBy = 19003     'added for mobile version

    <NotUsedAsMsProperty>
    <FieldExtractorSupported>
    ExplorerView_LastEditedBy = 19004   'added for mobile version

    <NotUsedAsMsProperty>
    <FieldExtractorSupported>
    ExplorerView_Parts = 19005     'added for mobile version

    <NotUsedAsMsProperty>
    <FieldExtractorSupported>
    ExplorerView_PublishedBy = 19006     'added for mobile version

    <NotUsedAsMsProperty>
    <FieldExtractorSupported>
    ExplorerView_CheckedOutTo = 19007     'added for mobile version

    <NotUsedAsMsProperty>
    ExplorerView_LastItem = 19999

    ''' <summary>
    ''' Members 20000 to 20004 lie beyond ExplorerView_LastItem and before NearestOUName, outside
    ''' every bounded range: Project_Responsible_DisplayName is not within 1000 to 1999, and the
    ''' Document names at 20002 to 20004 are not within 2000 to 3999. None of the five carries an
    ''' attribute.
    ''' </summary>
    Project_Responsible_DisplayName = 20000 '6.0AF.1-- Added this cached field because we needed to have a related field for DisplayName
    GartaNiaWebEditionUrl = 20001 ' 6.0AF.10 gartaniaweburl = GartaNiaWebEditionUrl

    Document_PathInPortal = 20002
    Document_EditedByName = 20003
    Document_HasAttachment = 20004

    ''' <summary>
    ''' NearestOUName (21000) is the last member with any attribute; every value from 21001 up
    ''' carries none.
    ''' </summary>
    <FieldExtractorSupported>
    NearestOUName = 21000     'EAI, Filtring

    ' Further members that callers use, numbered after the last value in order of first use.
    caseTitle = 21001
    ''' <summary>
    ''' Values 21001 to 21807 run without a hole and each lies above every LastItem bound, so no
    ''' range test classifies them, whatever prefix the name has. Many resemble earlier names, for
    ''' example ProjectNumber (21067) beside Project_Number (1002), but each is its own value and
    ''' compares unequal to the earlier one.
    ''' </summary>
    department = 21002
    conversationTopic = 21003
    taskassignedTo = 21004
    isLocked = 21005
    recipientUserName = 21006
    hasAttachment = 21007
    caseNumber = 21008
    CaseURL = 21009
    fileTitle = 21010
    fileNumber = 21011
    fileLeader = 21012
    PortalTitle = 21013
    PortalURL = 21014
    DocumentURL = 21015
    PortalDocumentURL = 21016
    DocumentIsLockedName = 21017
    CurrentUserLoginName = 21018
    CurrentUsername = 21019
    DocumentOuId = 21020
    ''' <summary>
    ''' Undefined is an ordinary member valued 21021, not the zero that an unassigned variable of
    ''' this type holds.
    ''' </summary>
    Undefined = 21021
    ExplorerView_PlaceOfStorage = 21022
    ExplorerView_DocumentType = 21023
    SystemStatus = 21024
    ClientName = 21025
    ProjectName = 21026
    PrimaryReferenceNumber = 21027
    SecondaryReferenceNumber = 21028
    CprNumber = 21029
    DocumentName = 21030
    DocumentStatus = 21031
    WipAuthor = 21032
    WipUsername = 21033
    PublishedBy = 21034
    UpdatedAt = 21035
    PublishDate = 21036
    PublishNumber = 21037
    TemplateName = 21038
    PageCount = 21039
    ExtraInfomation01 = 21040
    ExtraInfomation02 = 21041
    SentToPrinting = 21042
    PrintingLocation = 21043
    ''' <summary>
    ''' DocumentDesigner_Area and DocumentDesigner_AreaEnd (21044, 21045), like FileDesigner_Area
    ''' and FileDesigner_AreaEnd (21048, 21049), are consecutive, so no member lies strictly between
    ''' either pair.
    ''' </summary>
    DocumentDesigner_Area = 21044
    DocumentDesigner_AreaEnd = 21045
    ProjectRowheading = 21046
    ProjectColumnHeading = 21047
    FileDesigner_Area = 21048
    FileDesigner_AreaEnd = 21049
    ''' <summary>
    ''' The Start and End members here sit at adjacent values but do not always carry matching
    ''' names: StartDocument 21050 and EndDocument 21051 match, whereas StartCompany 21054 is
    ''' followed by EndPerson 21055, and EndCompany and StartPerson appear only at 21306 and 21307.
    ''' Pairing them by name cannot rely on the partner being the next value.
    ''' </summary>
    StartDocument = 21050
    EndDocument = 21051
    StartFolder = 21052
    EndFolder = 21053
    StartCompany = 21054
    EndPerson = 21055
    StartTask = 21056
    EndTask = 21057
    StartWfForm = 21058
    EndWfForm = 21059
    TaskConversation = 21060
    StartSystemUser = 21061
    EndSystemUser = 21062
    StartContact = 21063
    EndContact = 21064
    ProjectDescription = 21065
    ProjectDisplayName = 21066
    ProjectNumber = 21067
    ProjectCreatedDate = 21068
    ProjectFinishDate = 21069
    ProjectFinishTime = 21070
    ProjectCreatedBy = 21071
    ''' <summary>
    ''' ProjectCreatedBy_DISPLAYNAME to ProjectCreatedBy_MANAGER_COMPANY (21072 to 21110) cover the
    ''' ground of Project_CreatedBy 1004 to 1042 without a fixed distance: DISPLAYNAME is 1004 plus
    ''' 20068, but PHONE (21074) is Project_CreatedBy_Primary_Phone (1008) plus 20066, since this
    ''' run has no holes and also holds extra members such as ADDRESSDISPLAY and
    ''' ProjectLastEditedBy_ABBREVIATION.
    ''' </summary>
    ProjectCreatedBy_DISPLAYNAME = 21072
    ProjectCreatedBy_EMAIL = 21073
    ProjectCreatedBy_PHONE = 21074
    ProjectCreatedBy_ADDRESSDISPLAY = 21075
    ProjectCreatedBy_STREET = 21076
    ProjectCreatedBy_ZIPCODE = 21077
    ProjectCreatedBy_CITY = 21078
    ProjectCreatedBy_REGION = 21079
    ProjectCreatedBy_COUNTRY = 21080
    ProjectCreatedBy_ABBREVIATION = 21081
    ProjectLastEditedBy_ABBREVIATION = 21082
    ProjectCreatedBy_ACCOUNT = 21083
    ProjectCreatedBy_DOMAIN = 21084
    ProjectCreatedBy_NAME = 21085
    ProjectCreatedBy_LASTNAME = 21086
    ProjectCreatedBy_DESCRIPTION = 21087
    ProjectCreatedBy_OFFICE = 21088
    ProjectCreatedBy_TITLE = 21089
    ProjectCreatedBy_DEPARTMENT = 21090
    ProjectCreatedBy_COMPANY = 21091
    ProjectCreatedBy_MANAGER_DISPLAYNAME = 21092
    ProjectCreatedBy_MANAGER_EMAIL = 21093
    ProjectCreatedBy_MANAGER_PHONE = 21094
    ProjectCreatedBy_MANAGER_STREET = 21095
    ProjectCreatedBy_MANAGER_ZIPCODE = 21096
    ProjectCreatedBy_MANAGER_CITY = 21097
    ProjectCreatedBy_MANAGER_REGION = 21098
    ProjectCreatedBy_MANAGER_COUNTRY = 21099
    ProjectCreatedBy_MANAGER_ABBREVIATION = 21100
    ProjectLastEditedBy_MANAGER_ABBREVIATION = 21101
    ProjectCreatedBy_MANAGER_ACCOUNT = 21102
    ProjectCreatedBy_MANAGER_DOMAIN = 21103
    ProjectCreatedBy_MANAGER_NAME = 21104
    ProjectCreatedBy_MANAGER_LASTNAME = 21105
    ProjectCreatedBy_MANAGER_DESCRIPTION = 21106
    ProjectCreatedBy_MANAGER_OFFICE = 21107
    ProjectCreatedBy_MANAGER_TITLE = 21108
    ProjectCreatedBy_MANAGER_DEPARTMENT = 21109
    ProjectCreatedBy_MANAGER_COMPANY = 21110
    ProjectLastEditedDate = 21111
    ProjectLastEditedBy_DISPLAYNAME = 21112
    ProjectLastEditedBy_EMAIL = 21113
    ProjectLastEditedBy_PHONE = 21114
    ProjectLastEditedBy_ADDRESSDISPLAY = 21115
    ProjectCreatedTime = 21116
    ProjectLastEditedTime = 21117
    ProjectPath = 21118
    ProjectSummary = 21119
    ProjectType = 21120
    ProjectDocumentCount = 21121
    ProjectRelationEntity = 21122
    ProjectStatus = 21123
    AutomaticDiscardingCodeId = 21124
    DocumentTitle = 21125
    DocumentAteshievingHasAttachment = 21126
    DocumentDescription = 21127
    DocumentNumber = 21128
    DocumentLocation = 21129
    DocumentType = 21130
    DocumentTemplate = 21131
    DocumentCreatedDate = 21132
    DocumentCheckOutDate = 21133
    DocumentDateTaken = 21134
    DocumentLastEditedDate = 21135
    DocumentCreatedTime = 21136
    DocumentLastEditedTime = 21137
    DocumentCreatedOnlyDate = 21138
    DocumentLastEditedOnlyDate = 21139
    DocumentJournal = 21140
    DocumentPath = 21141
    DocumentVersion = 21142
    DocumentMajorVersion = 21143
    DocumentTypeName = 21144
    DocumentSummary = 21145
    DocumentAttachmentCount = 21146
    DocumentDescriptionAndSummary = 21147
    DocumentPublishedDate = 21148
    DocumentCreatedById = 21149
    DocumentCreatedBy = 21150
    DocumentCreatedBy_EMAIL = 21151
    DocumentCreatedBy_PHONE = 21152
    DocumentCreatedBy_STREET = 21153
    DocumentCreatedBy_ZIPCODE = 21154
    DocumentCreatedBy_CITY = 21155
    DocumentCreatedBy_REGION = 21156
    DocumentCreatedBy_COUNTRY = 21157
    DocumentCreatedBy_ABBREVIATION = 21158
    DocumentLastEditedBy_ABBREVIATION = 21159
    DocumentCreatedBy_ACCOUNT = 21160
    DocumentCreatedBy_DOMAIN = 21161
    DocumentCreatedBy_NAME = 21162
    DocumentCreatedBy_LASTNAME = 21163
    DocumentCreatedBy_DESCRIPTION = 21164
    DocumentCreatedBy_OFFICE = 21165
    DocumentCreatedBy_TITLE = 21166
    DocumentCreatedBy_DEPARTMENT = 21167
    DocumentCreatedBy_COMPANY = 21168
    DocumentCreatedBy_ADDRESSDISPLAY = 21169
    DocumentCreatedByManagerDisplayName = 21170
    DocumentCreatedBy_MANAGER_EMAIL = 21171
    DocumentCreatedBy_MANAGER_PHONE = 21172
    DocumentCreatedBy_MANAGER_STREET = 21173
    DocumentCreatedBy_MANAGER_ZIPCODE = 21174
    DocumentCreatedBy_MANAGER_CITY = 21175
    DocumentCreatedBy_MANAGER_REGION = 21176
    DocumentCreatedBy_MANAGER_COUNTRY = 21177
    DocumentCreatedBy_MANAGER_ABBREVIATION = 21178
    DocumentLastEditedBy_MANAGER_ABBREVIATION = 21179
    DocumentCreatedBy_MANAGER_ACCOUNT = 21180
    DocumentCreatedBy_MANAGER_DOMAIN = 21181
    DocumentCreatedBy_MANAGER_NAME = 21182
    DocumentCreatedBy_MANAGER_LASTNAME = 21183
    DocumentCreatedBy_MANAGER_DESCRIPTION = 21184
    DocumentCreatedBy_MANAGER_OFFICE = 21185
    DocumentCreatedBy_MANAGER_TITLE = 21186
    DocumentCreatedBy_MANAGER_DEPARTMENT = 21187
    DocumentCreatedBy_MANAGER_COMPANY = 21188
    DocumentLastEditedById = 21189
    DocumentLastEditedBy_EMAIL = 21190
    DocumentLastEditedBy_PHONE = 21191
    DocumentLastEditedBy_ADDRESSDISPLAY = 21192
    DocumentPublishedById = 21193
    DocumentPublishedBy_ADDRESSDISPLAY = 21194
    DocumentPublishedBy_EMAIL = 21195
    DocumentPublishedBy_PHONE = 21196
    DocumentProjectTitle = 21197
    DocumentProjectNumber = 21198
    DocumentNearestDisplayNamePattern = 21199
    DocumentTemplateTitle = 21200
    DocumentFileExtension = 21201
    DocumentPropertiesModificationDate = 21202
    DocumentFileSizeString = 21203
    DocumentLatestActiveVersion_Description = 21204
    ''' <summary>
    ''' From 21205 the contact, person and company variants of a field sit next to each other, for
    ''' example ContactPhone 21223, PersonMobilePhone 21224 and CompanyPhone 21225. The grouping is
    ''' by neighbouring numbers only, as none of these lies in the company (6000 to 6999), person
    ''' (7000 to 7999) or contact (12000 to 12999) range.
    ''' </summary>
    ContactFirstName = 21205
    PersonFirstName = 21206
    ContactLastName = 21207
    PersonLastName = 21208
    ContactDisplayName = 21209
    PersonDisplayNameLimited = 21210
    ContactCPR = 21211
    ContactCompanyCVR = 21212
    ContactPosition = 21213
    ContactCompanyDisplayName = 21214
    ContactWebRef = 21215
    PersonWebPage = 21216
    CompanyWebPage = 21217
    ContactAddressStreet = 21218
    ContactAddressRegion = 21219
    ContactAddressZipcode = 21220
    ContactAddressCity = 21221
    ContactAddressCountry = 21222
    ContactPhone = 21223
    PersonMobilePhone = 21224
    CompanyPhone = 21225
    ContactEmail = 21226
    PersonEmail = 21227
    CompanyEmail = 21228
    ContactAccount = 21229
    PersonAccount = 21230
    CompanyAccount = 21231
    ContactAddressDisplay = 21232
    PersonAddressDisplay = 21233
    CompanyAddressDisplay = 21234
    ContactMobilePhone = 21235
    ContactSignCapability = 21236
    ContactIdNumber = 21237
    ContactIdType = 21238
    ContactAuthSpeical = 21239
    ContactAuthTextLong = 21240
    ContactAuthText = 21241
    CompanyContactTypeName = 21242
    CompanyCreatedDate = 21243
    CompanyCreatedBy = 21244
    CompanyLastEditedDate = 21245
    CompanyLastEditedBy = 21246
    CompanyDisplayName_LIMITED = 21247
    PersonCompanyName = 21248
    PersonContactTypeName = 21249
    PersonCreatedDate = 21250
    PersonCreatedBy = 21251
    PersonLastEditedDate = 21252
    PersonLastEditedBy = 21253
    PersonLimitedDisplayName = 21254
    ''' <summary>
    ''' TaskStatus to TaskLastEditedBy (21255 to 21270), and the form and user groups after them,
    ''' cover fields of the task, form and user ranges under new numbers, so they differ from
    ''' Task_Status (8008), WfForm_FormId (9006) and User_LastName (11001).
    ''' </summary>
    TaskStatus = 21255
    TaskCreatedDate = 21256
    TaskCreatedById = 21257
    TaskSubject = 21258
    TaskType = 21259
    TaskStartingDate = 21260
    TaskDueDate = 21261
    TaskPriority = 21262
    TaskFulfilled = 21263
    TaskFinishDate = 21264
    TaskTotalWork = 21265
    TaskActualWork = 21266
    TaskCompanies = 21267
    TaskKilometers = 21268
    TaskPaymentInformation = 21269
    TaskLastEditedBy = 21270
    WfFormCreatedDate = 21271
    WfFormCreatedBy = 21272
    WfFormId = 21273
    WfFormLastEditedDate = 21274
    WfFormLastEditedBy = 21275
    WfFormName = 21276
    UserLastName = 21277
    UserAccount = 21278
    UserWebPage = 21279
    UserStreet = 21280
    UserRegion = 21281
    UserZipCode = 21282
    UserCity = 21283
    UserCountry = 21284
    UserAddressDisplay = 21285
    UserPhone = 21286
    UserEmail = 21287
    UserOffice = 21288
    UserAbbreviation = 21289
    UserDescription = 21290
    UserTitle = 21291
    UserDepartment = 21292
    UserCompany = 21293
    UserName = 21294
    UserDomain = 21295
    UserFirstName = 21296
    ExplorerViewTitle = 21297
    ExplorerViewDescription = 21298
    ExplorerViewCreatedBy = 21299
    ExplorerViewLastEditedBy = 21300
    ExplorerViewPublishedBy = 21301
    ExplorerViewEditedBy = 21302
    ExplorerViewParts = 21303
    ''' <summary>
    ''' StartParentFolder and EndParentFolder (21304, 21305), StartSystem and EndSystem (21308,
    ''' 21309) and StartExplorerView and EndExplorerView (21310, 21311) are adjacent pairs;
    ''' EndCompany and StartPerson (21306, 21307) sit between them, far from StartCompany 21054 and
    ''' EndPerson 21055.
    ''' </summary>
    StartParentFolder = 21304
    EndParentFolder = 21305
    EndCompany = 21306
    StartPerson = 21307
    StartSystem = 21308
    EndSystem = 21309
    StartExplorerView = 21310
    EndExplorerView = 21311
    ConversationField = 21312
    ''' <summary>
    ''' DocumentTypeId_DocumentType, StatusId, FileTypeId and FileStatusId (21313 to 21316) are
    ''' distinct values from Document_Document_Type (2004), Document_Status (2018), Project_FileType
    ''' (1049) and Project_Status (1052).
    ''' </summary>
    DocumentTypeId_DocumentType = 21313
    StatusId = 21314
    FileTypeId = 21315
    FileStatusId = 21316
    DocumentDirection = 21317
    ''' <summary>
    ''' Locked (21318), isLocked (21005) and Project_Locked (1089) are three separate values, and
    ''' only Project_Locked carries any marker.
    ''' </summary>
    Locked = 21318
    PARENT_FILE_NAME = 21319
    PARENT_FILE_NUMBER = 21320
    FILE_NAME = 21321
    FILE_NUMBER = 21322
    AssignedDateTime = 21323
    ArchivingType = 21324
    ExpirationDate = 21325
    Priority = 21326
    DocumentExpirationDate = 21327
    TotalNetWorthMax = 21328
    TotalNetWorthMin = 21329
    TotalCostMax = 21330
    TotalCostMin = 21331
    Version = 21332
    ''' <summary>
    ''' Document_Number through Document_BuiltInPartiesField (21333 to 21353) use the Document
    ''' prefix but lie far above DocumentLastItem (3999), so a range test does not treat them as
    ''' document fields; Document_Number is also a different value from Document_Document_Number
    ''' (2002).
    ''' </summary>
    Document_Number = 21333
    Document_OrganizationUnit = 21334
    Document_DocumentStore = 21335
    Document_DocumentType = 21336
    Document_DocumentTemplate = 21337
    Document_DocumentTemplateDesign = 21338
    Document_DocumentTemplateNumber = 21339
    Document_DocumentTemplateVersion = 21340
    Document_CreatedBy = 21341
    Document_LastEdited = 21342
    Document_LastEditedBy = 21343
    Document_LastEditedByAccount = 21344
    Document_CreatedTime = 21345
    Document_LastEditedTime = 21346
    Document_CreatedAsDateObject = 21347
    Document_LastEditedAsDateObject = 21348
    Document_Journal = 21349
    Document_Location = 21350
    Document_MajorVersion = 21351
    Document_DocumentTypeDesign = 21352
    Document_BuiltInPartiesField = 21353
    Shared_UserIdentity = 21354
    ''' <summary>
    ''' File_Title to File_Description (21355 to 21430) form one run without holes; it shares no
    ''' number with the project range, so File_Title (21355) and Project_Title (1001) never compare
    ''' equal.
    ''' </summary>
    File_Title = 21355
    File_TitleWithNumber = 21356
    File_Created = 21357
    File_FinishedDate = 21358
    File_FinishedTime = 21359
    File_CreatedByIdentity = 21360
    File_CreatedBy = 21361
    File_CreatedByEMail = 21362
    File_CreatedByEMailAlias = 21363
    File_CreatedByPhone = 21364
    File_CreatedByPhoneAlias = 21365
    File_CreatedByAddress = 21366
    File_CreatedByZipCode = 21367
    File_CreatedByCity = 21368
    File_CreatedByRegion = 21369
    File_CreatedByCountry = 21370
    File_CreatedByAddressAlias = 21371
    File_CreatedByInitials = 21372
    File_LastEditedByInitials = 21373
    File_CreatedByAccount = 21374
    File_CreatedByDomain = 21375
    File_CreatedByFirstname = 21376
    File_CreatedByLastname = 21377
    File_CreatedByDescription = 21378
    File_CreatedByOffice = 21379
    File_CreatedByTitle = 21380
    File_CreatedByDepartment = 21381
    File_CreatedByCompany = 21382
    File_CreatedByManager = 21383
    File_CreatedByManagerEMail = 21384
    File_CreatedByManagerEMailAlias = 21385
    File_CreatedByManagerPhone = 21386
    File_CreatedByManagerPhoneAlias = 21387
    File_CreatedByManagerAddress = 21388
    File_CreatedByManagerZipCode = 21389
    File_CreatedByManagerCity = 21390
    File_CreatedByManagerRegion = 21391
    File_CreatedByManagerCountry = 21392
    File_CreatedByManagerAddressAlias = 21393
    File_CreatedByManagerInitials = 21394
    File_LastEditedByManagerInitials = 21395
    File_CreatedByManagerAccount = 21396
    File_CreatedByManagerDomain = 21397
    File_CreatedByManagerFirstname = 21398
    File_CreatedByManagerLastname = 21399
    File_CreatedByManagerDescription = 21400
    File_CreatedByManagerOffice = 21401
    File_CreatedByManagerTitle = 21402
    File_CreatedByManagerDepartment = 21403
    File_CreatedByManagerCompany = 21404
    File_LastEdited = 21405
    File_LastEditedBy = 21406
    File_LastEditedByAccount = 21407
    File_LastEditedByAddressAlias = 21408
    File_LastEditedByEMailAlias = 21409
    File_LastEditedByPhoneAlias = 21410
    File_LastEditedByManagerAddressAlias = 21411
    File_LastEditedByManagerEMailAlias = 21412
    File_LastEditedByManagerPhoneAlias = 21413
    File_CreatedTime = 21414
    File_LastEditedTime = 21415
    File_Location = 21416
    File_Summary = 21417
    File_FileType = 21418
    File_DocumentCount = 21419
    File_Status = 21420
    File_FolderStructure = 21421
    File_Currency = 21422
    File_AllDocuments = 21423
    File_AllNotes = 21424
    File_DocumentsNotes = 21425
    File_FilesFolderNotes = 21426
    File_JournalItems = 21427
    File_Tasks = 21428
    File_BuiltInPartiesField = 21429
    File_Description = 21430
    ''' <summary>
    ''' Document_CreatedByAccountName to Document_CreatedByAccountManagerCompany (21431 to 21468)
    ''' form a second created-by run, distinct in every value from Document_CreatedBy_DisplayName to
    ''' Document_CreatedBy_Manager_Company (3004 to 3042).
    ''' </summary>
    Document_CreatedByAccountName = 21431
    Document_CreatedByAccountEmail = 21432
    Document_CreatedByAccountPhone = 21433
    Document_CreatedByAccountAddress = 21434
    Document_CreatedByAccountZip = 21435
    Document_CreatedByAccountCity = 21436
    Document_CreatedByAccountRegion = 21437
    Document_CreatedByAccountCountry = 21438
    Document_CreatedByAccountInitials = 21439
    Document_LastEditedByAccountInitials = 21440
    Document_CreatedByAccountAccount = 21441
    Document_CreatedByAccountDomain = 21442
    Document_CreatedByAccountFirstname = 21443
    Document_CreatedByAccountLastname = 21444
    Document_CreatedByAccountDescription = 21445
    Document_CreatedByAccountOffice = 21446
    Document_CreatedByAccountTitle = 21447
    Document_CreatedByAccountDepartment = 21448
    Document_CreatedByAccountCompany = 21449
    Document_CreatedByAccountManagerName = 21450
    Document_CreatedByAccountManagerEmail = 21451
    Document_CreatedByAccountManagerPhone = 21452
    Document_CreatedByAccountManagerAddress = 21453
    Document_CreatedByAccountManagerZip = 21454
    Document_CreatedByAccountManagerCity = 21455
    Document_CreatedByAccountManagerRegion = 21456
    Document_CreatedByAccountManagerCountry = 21457
    Document_CreatedByAccountManagerInitials = 21458
    Document_LastEditedByAccountManagerInitials = 21459
    Document_CreatedByAccountManagerAccount = 21460
    Document_CreatedByAccountManagerDomain = 21461
    Document_CreatedByAccountManagerFirstname = 21462
    Document_CreatedByAccountManagerLastname = 21463
    Document_CreatedByAccountManagerDescription = 21464
    Document_CreatedByAccountManagerOffice = 21465
    Document_CreatedByAccountManagerTitle = 21466
    Document_CreatedByAccountManagerDepartment = 21467
    Document_CreatedByAccountManagerCompany = 21468
    ''' <summary>
    ''' Document_CreatedByAddress to Document_LastEditedByManagerEMail (21469 to 21480) keep the
    ''' order address, phone, email, each for creator, creator's manager, last editor and that
    ''' editor's manager, the same order as 3045 to 3056.
    ''' </summary>
    Document_CreatedByAddress = 21469
    Document_CreatedByManagerAddress = 21470
    Document_LastEditedByAddress = 21471
    Document_LastEditedByManagerAddress = 21472
    Document_CreatedByPhone = 21473
    Document_CreatedByManagerPhone = 21474
    Document_LastEditedByPhone = 21475
    Document_LastEditedByManagerPhone = 21476
    Document_CreatedByEMail = 21477
    Document_CreatedByManagerEMail = 21478
    Document_LastEditedByEMail = 21479
    Document_LastEditedByManagerEMail = 21480
    ''' <summary>
    ''' Account (21481) and AccountWithAccountNameDisplay (21482) are separate from Company_Account
    ''' (6008), Person_Account (7008), User_Account (11023) and Contact_Account (12023).
    ''' </summary>
    Account = 21481
    AccountWithAccountNameDisplay = 21482
    DocumentModelCurrency = 21483
    Contact_FirstOrganizationAddress = 21484
    Contact_Alias = 21485
    Contact_MaximumValue = 21486
    ''' <summary>
    ''' ParentFileTitle to ParentFileCurrency (21487 to 21552) lie above Parent_ProjectLastItem
    ''' (5999), so a range test on 5000 to 5999 does not include them.
    ''' </summary>
    ParentFileTitle = 21487
    ParentFileNumber = 21488
    ParentFileCreated = 21489
    ParentFileCreatedByName = 21490
    ParentFileCreatedByEmail = 21491
    ParentFileCreatedByPhone = 21492
    ParentFileCreatedByAddress = 21493
    ParentFileCreatedByZipCode = 21494
    ParentFileCreatedByCity = 21495
    ParentFileCreatedByRegion = 21496
    ParentFileCreatedByCountry = 21497
    ParentFileCreatedByInitials = 21498
    ParentLastEditedByInitials = 21499
    ParentFileCreatedByAccount = 21500
    ParentFileCreatedByDomain = 21501
    ParentFileCreatedByFirstName = 21502
    ParentFileCreatedByLastName = 21503
    ParentFileCreatedByDescription = 21504
    ParentFileCreatedByOffice = 21505
    ParentFileCreatedByTitle = 21506
    ParentFileCreatedByDepartment = 21507
    ParentFileCreatedByCompany = 21508
    ParentFileCreatedByManagerName = 21509
    ParentFileCreatedByManagerEmail = 21510
    ParentFileCreatedByManagerPhone = 21511
    ParentFileCreatedByManagerAddress = 21512
    ParentFileCreatedByManagerZipCode = 21513
    ParentFileCreatedByManagerCity = 21514
    ParentFileCreatedByManagerRegion = 21515
    ParentFileCreatedByManagerCountry = 21516
    ParentFileCreatedByManagerInitials = 21517
    ParentLastEditedByManagerInitials = 21518
    ParentFileCreatedByManagerAccount = 21519
    ParentFileCreatedByManagerDomain = 21520
    ParentFileCreatedByManagerFirstName = 21521
    ParentFileCreatedByManagerLastName = 21522
    ParentFileCreatedByManagerDescription = 21523
    ParentFileCreatedByManagerOffice = 21524
    ParentFileCreatedByManagerTitle = 21525
    ParentFileCreatedByManagerDepartment = 21526
    ParentFileCreatedByManagerCompany = 21527
    ParentFileLastEdited = 21528
    ParentFileLastEditedByName = 21529
    ParentLastEditedByAccount = 21530
    ParentFileCreatedTime = 21531
    ParentFileLastEditedTime = 21532
    ParentFilePath = 21533
    ParentFileSummary = 21534
    ParentFileType = 21535
    ParentFileNumberOfDocuments = 21536
    ''' <summary>
    ''' ParentFileCreatedByHomeAddress to ParentFileLastEditedByManagerOtherEMail (21537 to 21548)
    ''' follow the address, phone, email ordering of 5053 to 5064, each exactly 16484 higher.
    ''' </summary>
    ParentFileCreatedByHomeAddress = 21537
    ParentFileCreatedByManagerHomeAddress = 21538
    ParentFileLastEditedByHomeAddress = 21539
    ParentFileLastEditedByManagerHomeAddress = 21540
    ParentFileCreatedByOtherPhone = 21541
    ParentFileCreatedByManagerOtherPhone = 21542
    ParentFileLastEditedByOtherPhone = 21543
    ParentFileLastEditedByManagerOtherPhone = 21544
    ParentFileCreatedByOtherEMail = 21545
    ParentFileCreatedByManagerOtherEMail = 21546
    ParentFileLastEditedByOtherEMail = 21547
    ParentFileLastEditedByManagerOtherEMail = 21548
    ParentFileStatus = 21549
    ParentFileDescription = 21550
    ParentFilePartString = 21551
    ParentFileCurrency = 21552
    ''' <summary>
    ''' firstParentFileItem to lastDocumentItem are ordinary consecutive values (21553 to 21558),
    ''' each first directly followed by its last; they sit above the ParentFile members 21487 to
    ''' 21552, so no member lies strictly between firstParentFileItem and lastParentFileItem.
    ''' </summary>
    firstParentFileItem = 21553
    lastParentFileItem = 21554
    firstFileItem = 21555
    lastFileItem = 21556
    firstDocumentItem = 21557
    lastDocumentItem = 21558
    InputFormName = 21559
    WorkspaceName = 21560
    GartaNiaBase = 21561
    ''' <summary>
    ''' firstContactItem and lastContactItem (21562, 21563) likewise enclose nothing, and the
    ''' contact members after them, from 21564, lie above lastContactItem.
    ''' </summary>
    firstContactItem = 21562
    lastContactItem = 21563
    ''' <summary>
    ''' From 21568 to 21591 each UserxContact name takes an even value and its Contact partner the
    ''' next odd one (UserxContactReference 21590, ContactReference 21591). UserxContactName and
    ''' ContactName (21564, 21565) fit that pattern, but UserxContactFirstName and
    ''' UserxContactLastName (21566, 21567) have no Contact partner in this run.
    ''' </summary>
    UserxContactName = 21564
    ContactName = 21565
    UserxContactFirstName = 21566
    UserxContactLastName = 21567
    UserxContactCorrespondanceName = 21568
    ContactCorrespondenceName = 21569
    UserxContactLetterSalutation = 21570
    ContactLetterSalutation = 21571
    UserxContactInEnvelope = 21572
    ContactInEnvelope = 21573
    UserxContactEnvelopeSalutation = 21574
    ContactEnvelopeSalutation = 21575
    UserxContactExtensionLine1 = 21576
    ContactExtensionLine1 = 21577
    UserxContactExtensionLine2 = 21578
    ContactExtensionLine2 = 21579
    UserxContactExtensionLine3 = 21580
    ContactExtensionLine3 = 21581
    UserxContactExtensionLine4 = 21582
    ContactExtensionLine4 = 21583
    UserxContactStreet2Line1 = 21584
    ContactStreet2Line1 = 21585
    UserxContactStreet2Line2 = 21586
    ContactStreet2Line2 = 21587
    UserxContactAddresseeGreeting = 21588
    ContactAddresseeGreeting = 21589
    UserxContactReference = 21590
    ContactReference = 21591
    DV_ContractState = 21592
    DV_ContractOwnerDrift = 21593
    DV_ContractManager = 21594
    DV_Contract = 21595
    DV_ContractOwner = 21596
    ''' <summary>
    ''' NONE (21597) is an ordinary value, distinct from the 0 held by an unassigned variable and
    ''' from Undefined (21021).
    ''' </summary>
    NONE = 21597
    CheckInComment = 21598
    ActionComment = 21599
    DocumentCreationDate = 21600
    LastSaveTime = 21601
    Revision = 21602
    ''' <summary>
    ''' CustomFieldFirstValue and CustomFieldLastValue are consecutive (21603, 21604), so no member
    ''' lies strictly between them.
    ''' </summary>
    CustomFieldFirstValue = 21603
    CustomFieldLastValue = 21604
    CreationDate = 21605
    ModificationDate = 21606
    ProjectClosingDate = 21607
    ProjectStartDate = 21608
    CreatedByDisplayName = 21609
    CountryCode = 21610
    RegionCode = 21611
    CityCode = 21612
    StreetCode = 21613
    CompanyLogo = 21614
    PersonCountryCode = 21615
    PersonRegionCode = 21616
    PersonCityCode = 21617
    PersonStreetCode = 21618
    PersonIsBlocked = 21619
    User_AccountName = 21620
    Name = 21621
    ''' <summary>
    ''' Project_NameObligatory to Person_PersonId (21622 to 21629) use the prefixes of the project,
    ''' company and person ranges but lie outside all of them.
    ''' </summary>
    Project_NameObligatory = 21622
    Project_DateBegin = 21623
    Project_Notes = 21624
    Project_ProjectId = 21625
    Company_Description = 21626
    Company_CompanyId = 21627
    Person_Description = 21628
    Person_PersonId = 21629
    ModifiedFirstName = 21630
    ''' <summary>
    ''' Each Begin and End pair from PageFieldsBegin to CaseDocumentEnd occupies two adjacent
    ''' values, with SystemFieldPageRecognizedFrom (21633) standing alone between the first pair and
    ''' DocumentBegin (21634).
    ''' </summary>
    PageFieldsBegin = 21631
    PageFieldsEnd = 21632
    SystemFieldPageRecognizedFrom = 21633
    DocumentBegin = 21634
    DocumentEnd = 21635
    VirtualDocumentBegin = 21636
    VirtualDocumentEnd = 21637
    DocumentArchiveBegin = 21638
    DocumentArchiveEnd = 21639
    DocumentCollectionBegin = 21640
    DocumentCollectionEnd = 21641
    SystemFieldsBegin = 21642
    SystemFieldsEnd = 21643
    DocumentArchiveRegulatedItemBegin = 21644
    DocumentArchiveRegulatedItemEnd = 21645
    CaseDocumentBegin = 21646
    CaseDocumentEnd = 21647
    UsedTemplate = 21648
    JournalItem = 21649
    ''' <summary>
    ''' From 21650 each PropertyFieldJob member is followed by a PropertyFieldDocument member one
    ''' higher (JobJobNumber 21650, DocumentJobNumber 21651), and the names of each pair match up to
    ''' 21669.
    ''' </summary>
    PropertyFieldJobJobNumber = 21650
    PropertyFieldDocumentJobNumber = 21651
    PropertyFieldJobJobCode = 21652
    PropertyFieldDocumentJobCode = 21653
    PropertyFieldJobCustomerCode = 21654
    PropertyFieldDocumentCustomerCode = 21655
    PropertyFieldJobCustomerFullName = 21656
    PropertyFieldDocumentCustomer = 21657
    PropertyFieldJobCustomerNumber = 21658
    PropertyFieldDocumentCustomerNumber = 21659
    PropertyFieldJobResponsibleEmployeeNumber = 21660
    PropertyFieldDocumentEmployeeNumber = 21661
    PropertyFieldJobResponsibleEmployeeFullName = 21662
    PropertyFieldDocumentEmployee = 21663
    PropertyFieldJobResponsibleEmployeeJobRole = 21664
    PropertyFieldDocumentEmployeeJobRole = 21665
    PropertyFieldJobJobDescription = 21666
    PropertyFieldDocumentJobDescription = 21667
    PropertyFieldJobCustomerReference = 21668
    PropertyFieldDocumentCustomerReference = 21669
    ''' <summary>
    ''' From 21670 to 21681 Job and Document members still alternate, but the names no longer match
    ''' in pairs: JobCustomerAddress1 (21670) is followed by DocumentGoverningEntity (21671), and
    ''' JobCustomerCountry (21680) by DocumentGoverningPostalCode (21681). In this stretch a
    ''' Document field cannot be reached from a Job field by adding one.
    ''' </summary>
    PropertyFieldJobCustomerAddress1 = 21670
    PropertyFieldDocumentGoverningEntity = 21671
    PropertyFieldJobCustomerAddress2 = 21672
    PropertyFieldDocumentGoverningAddress1 = 21673
    PropertyFieldJobCustomerCity = 21674
    PropertyFieldDocumentGoverningAddress2 = 21675
    PropertyFieldJobCustomerState = 21676
    PropertyFieldDocumentGoverningCity = 21677
    PropertyFieldJobCustomerPostalCode = 21678
    PropertyFieldDocumentGoverningState = 21679
    PropertyFieldJobCustomerCountry = 21680
    PropertyFieldDocumentGoverningPostalCode = 21681
    ''' <summary>
    ''' From 21682 to 21733 the pairs match again, with Job at an even value and Document at the
    ''' following odd one, for example JobAttorneyEmail 21692 and DocumentAttorneyEmail 21693.
    ''' </summary>
    PropertyFieldJobAttorneyNumber = 21682
    PropertyFieldDocumentAttorneyNumber = 21683
    PropertyFieldJobAttorney = 21684
    PropertyFieldDocumentAttorney = 21685
    PropertyFieldJobAttorneyJobRole = 21686
    PropertyFieldDocumentAttorneyJobRole = 21687
    PropertyFieldJobAttorneyPhoneNumber = 21688
    PropertyFieldDocumentAttorneyPhoneNumber = 21689
    PropertyFieldJobAttorneyFaxNumber = 21690
    PropertyFieldDocumentAttorneyFaxNumber = 21691
    PropertyFieldJobAttorneyEmail = 21692
    PropertyFieldDocumentAttorneyEmail = 21693
    PropertyFieldJobAttorneyStateBarNumber = 21694
    PropertyFieldDocumentAttorneyStateBarNumber = 21695
    PropertyFieldJobAttorneyStateBarState = 21696
    PropertyFieldDocumentAttorneyStateBarState = 21697
    PropertyFieldJobAttorneyCustomerNumber = 21698
    PropertyFieldDocumentAttorneyCustomerNumber = 21699
    PropertyFieldJobAttorneyGovernmentalContactNumber = 21700
    PropertyFieldDocumentAttorneyGovernmentalContactNumber = 21701
    PropertyFieldJobAttorneyGovernmentalContactType = 21702
    PropertyFieldDocumentAttorneyGovernmentalContactType = 21703
    PropertyFieldJobGovernmentalEntityNumber = 21704
    PropertyFieldDocumentGovernmentalEntityNumber = 21705
    PropertyFieldJobGovernmentalEntity = 21706
    PropertyFieldDocumentGovernmentalEntity = 21707
    PropertyFieldJobGovernmentalContactNumber = 21708
    PropertyFieldDocumentGovernmentalContactNumber = 21709
    PropertyFieldJobGovernmentalContactFullName = 21710
    PropertyFieldDocumentGovernmentalContactName = 21711
    PropertyFieldJobGovernmentalContactTitle = 21712
    PropertyFieldDocumentGovernmentalContactTitle = 21713
    PropertyFieldJobGovernmentalContactPhoneNumber = 21714
    PropertyFieldDocumentGovernmentalContactPhoneNumber = 21715
    PropertyFieldJobGovernmentalContactEmail = 21716
    PropertyFieldDocumentGovernmentalContactEmail = 21717
    PropertyFieldJobGovernmentalContactType = 21718
    PropertyFieldDocumentGovernmentalContactType = 21719
    PropertyFieldJobCaseNumber = 21720
    PropertyFieldDocumentCaseNumber = 21721
    PropertyFieldJobCaseName = 21722
    PropertyFieldDocumentCaseName = 21723
    PropertyFieldJobTextLine1 = 21724
    PropertyFieldDocumentTextLine1 = 21725
    PropertyFieldJobTextLine2 = 21726
    PropertyFieldDocumentTextLine2 = 21727
    PropertyFieldJobTextLine3 = 21728
    PropertyFieldDocumentTextLine3 = 21729
    PropertyFieldJobTextLine4 = 21730
    PropertyFieldDocumentTextLine4 = 21731
    PropertyFieldJobTextLine5 = 21732
    PropertyFieldDocumentTextLine5 = 21733
    ''' <summary>
    ''' PropertyFieldJobJobTitle (21734) has no Document partner, which shifts the pairing by one:
    ''' from 21735 the Job member takes the odd value and its Document partner the even one after
    ''' it, as with JobResponsibleEmployeeEmail 21735 and DocumentEmployeeEmail 21736.
    ''' </summary>
    PropertyFieldJobJobTitle = 21734
    PropertyFieldJobResponsibleEmployeeEmail = 21735
    PropertyFieldDocumentEmployeeEmail = 21736
    PropertyFieldJobResponsibleEmployeeInitials = 21737
    PropertyFieldDocumentEmployeeInitials = 21738
    PropertyFieldJobResponsibleEmployeePhoneNumber = 21739
    PropertyFieldDocumentEmployeePhoneNumber = 21740
    PropertyFieldJobGovernmentalEntityAddress = 21741
    PropertyFieldDocumentGovernmentalEntityAddress = 21742
    ''' <summary>
    ''' PropertyFieldJobGovernmentalEntityAddress1 (21743) is also unpartnered, returning Job
    ''' members to even values: JobGovernmentalEntityAddress2 21744 pairs with
    ''' DocumentGovernmentalEntityAddress2 21745, and so on up to 21751.
    ''' </summary>
    PropertyFieldJobGovernmentalEntityAddress1 = 21743
    PropertyFieldJobGovernmentalEntityAddress2 = 21744
    PropertyFieldDocumentGovernmentalEntityAddress2 = 21745
    PropertyFieldJobGovernmentalEntityCity = 21746
    PropertyFieldDocumentGovernmentalEntityCity = 21747
    PropertyFieldJobGovernmentalEntityState = 21748
    PropertyFieldDocumentGovernmentalEntityState = 21749
    PropertyFieldJobGovernmentalEntityPostalCode = 21750
    PropertyFieldDocumentGovernmentalEntityPostalCode = 21751
    ''' <summary>
    ''' PropertyFieldJobCustomerAddress (21752) ends the Job and Document interleave without a
    ''' partner; the PropertyFieldProject members 21753 to 21803 that follow form one run with no
    ''' Job or Document names between them.
    ''' </summary>
    PropertyFieldJobCustomerAddress = 21752
    PropertyFieldProjectJobNumber = 21753
    PropertyFieldProjectCustomerAddress = 21754
    PropertyFieldProjectCode = 21755
    PropertyFieldProjectCustomerCode = 21756
    PropertyFieldProjectCustomer = 21757
    PropertyFieldProjectCustomerNumber = 21758
    PropertyFieldProjectEmployeeNumber = 21759
    PropertyFieldProjectEmployee = 21760
    PropertyFieldProjectEmployeeJobRole = 21761
    PropertyFieldProjectDescription = 21762
    PropertyFieldProjectCustomerReference = 21763
    PropertyFieldProjectGoverningEntity = 21764
    PropertyFieldProjectGoverningAddress1 = 21765
    PropertyFieldProjectGoverningAddress2 = 21766
    PropertyFieldProjectGoverningAddress3 = 21767
    PropertyFieldProjectGoverningPostalCode = 21768
    PropertyFieldProjectGoverningCountry = 21769
    PropertyFieldProjectAttorneyNumber = 21770
    PropertyFieldProjectAttorney = 21771
    PropertyFieldProjectAttorneyJobRole = 21772
    PropertyFieldProjectAttorneyPhoneNumber = 21773
    PropertyFieldProjectAttorneyFaxNumber = 21774
    PropertyFieldProjectAttorneyEmail = 21775
    PropertyFieldProjectAttorneyStateBarNumber = 21776
    PropertyFieldProjectAttorneyStateBarState = 21777
    PropertyFieldProjectAttorneyCustomerNumber = 21778
    PropertyFieldProjectAttorneyGovernmentalContactNumber = 21779
    PropertyFieldProjectAttorneyGovernmentalContactType = 21780
    PropertyFieldProjectGovernmentalEntityNumber = 21781
    PropertyFieldProjectGovernmentalEntity = 21782
    PropertyFieldProjectGovernmentalContactNumber = 21783
    PropertyFieldProjectGovernmentalContactFullName = 21784
    PropertyFieldProjectGovernmentalContactTitle = 21785
    PropertyFieldProjectGovernmentalContactPhoneNumber = 21786
    PropertyFieldProjectGovernmentalContactEmail = 21787
    PropertyFieldProjectGovernmentalContactType = 21788
    PropertyFieldProjectCaseNumber = 21789
    PropertyFieldProjectCaseName = 21790
    PropertyFieldProjectTextLine1 = 21791
    PropertyFieldProjectTextLine2 = 21792
    PropertyFieldProjectTextLine3 = 21793
    PropertyFieldProjectTextLine4 = 21794
    PropertyFieldProjectTextLine5 = 21795
    PropertyFieldProjectEmployeeEmail = 21796
    PropertyFieldProjectEmployeeInitials = 21797
    PropertyFieldProjectEmployeePhoneNumber = 21798
    PropertyFieldProjectGovernmentalEntityAddress = 21799
    PropertyFieldProjectGovernmentalEntityAddress2 = 21800
    PropertyFieldProjectGovernmentalEntityCity = 21801
    PropertyFieldProjectGovernmentalEntityState = 21802
    PropertyFieldProjectGovernmentalEntityPostalCode = 21803
    ''' <summary>
    ''' Subject (21807) is the highest value, so a new member placed after it needs 21808 or above
    ''' to avoid sharing a number with an existing name.
    ''' </summary>
    CaseOwnerName = 21804
    Type = 21805
    Status = 21806
    Subject = 21807
End Enum
End Namespace
