Namespace Fundamentals.Model.MicrosoftOfficeProperty
''' <summary>
''' Field codes grouped in blocks of a thousand, each block bracketed by a FirstItem and a LastItem
''' member. Every member has an explicit number, so moving lines around changes nothing, but
''' renumbering a member changes the integer it converts to. No two members share a number here; a
''' duplicate would make turning a number back into a name ambiguous. Only Project_FileType,
''' Project_Status, Project_Locked, Document_Document_Type, Document_Status, Task_AssignedTo and
''' Task_Conversation carry WorkflowEditable.
''' </summary>
Public Enum GartaniaBuiltInField
    ''' <summary>
    ''' Lower bracket of the Project block and not a field itself. Project fields use 1001 to 1089,
    ''' and new ones need a free number below 1999 to stay inside the bracket.
    ''' </summary>
    ProjectFirstItem = 1000

    ''' <summary>
    ''' An attribute binds only to the member directly below it, so each member lists its own
    ''' markers in full. No marker is inherited from the member above.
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

    <FieldExtractorSupported>
    <WorkflowCondition>
    Project_CreatedBy_DisplayName = 1004     'filtring dans les dossiers		"SharePointID|Person_DisplayName"

    <FieldExtractorSupported>
    <WorkflowCondition>
    Project_CreatedBy_PrimaryEmail = 1005    'filtring dans les dossiers		"SharePointID|Person_Addresses|PrimaryPhone"

    ''' <summary>
    ''' 1006 and 1007 are not assigned. The same gaps appear at 3006/3007 and 5006/5007, which keeps
    ''' the Project, Document and Parent_Project suffixes aligned. Reusing them here would break
    ''' that alignment.
    ''' </summary>
    <FieldExtractorSupported>
    <WorkflowCondition>
    Project_CreatedBy_Primary_Phone = 1008   'filtring dans les dossiers		"SharePointID|Person_Addresses|PrimaryAddress|PhoneNo"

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

    ''' <summary>
    ''' 1027 is skipped, as are 3027 and 5027.
    ''' </summary>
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
    ''' Only the FieldExtractorSupported marker is set here, so unlike Project_Created (1003) this
    ''' member is not flagged for workflow conditions or tags.
    ''' </summary>
    <FieldExtractorSupported>
    Project_Created_Time = 1046

    <FieldExtractorSupported>
    Project_Last_Edited_Time = 1047

    <FieldExtractorSupported>
    <WorkflowCondition>
    <WorkflowTag>
    Project_Summary = 1048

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
    ''' 1051 is unused, and so is 5051, so Project_Status and Parent_Project_Status keep the same
    ''' suffix.
    ''' </summary>
    <FieldExtractorSupported>
    <WorkflowCondition>
    <WorkflowTag>
    <WorkflowEditable>
    <EmptyValueAllowed>
    Project_Status = 1052                 'filtring dans les dossiers has hidden postfix/prefix. [5376]
    <FieldExtractorSupported>
    <WorkflowCondition>
    <WorkflowTag>
    Project_Title_Display = 1053 '2011     'filtring dans les dossiers. Featuare for Capture Station. When filling fields with no title, it will be filled with the template name

    ' 5.3.13 Improvement: All fields in Pairt and State signature login shall be sorted alphabetically
        <NotSupportedInFieldExtractor>
        Project_CreatedBy_Address_OtherType = 1054

        ''' <summary>
        ''' Members 1054 to 1065 carry only NotSupportedInFieldExtractor, so none of them is flagged
        ''' for workflow use.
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
        ''' <summary>
        ''' NotUsedAsMsProperty applies to Project_Tasks only. Project_Parties on the next line
        ''' carries no marker at all.
        ''' </summary>
        <NotUsedAsMsProperty>
        Project_Tasks = 1078
        Project_Parties = 1079
    <FieldExtractorSupported>
    <WorkflowCondition>
    <EmptyValueAllowed>
    Project_Description = 1080 'filtring dans les dossiers
    ' 7.1.57
    <NotSupportedInFieldExtractor>
     Project_Last_Edited_By_Account = 1081
     ''' <summary>
     ''' Members 1082 to 1089 sit at the end of the Project block, after the gap left by the earlier
     ''' numbering.
     ''' </summary>
     <FieldExtractorSupported>
 Project_FinishDate = 1082  ' added for field selector (new search and new report wizard)
    <FieldExtractorSupported>
Project_FinishTime = 1083  ' added for field selector (new search and new report wizard)
    <FieldExtractorSupported>
Project_Last_Edited_By_Initials = 1084  ' added for field selector (new search and new report wizard)
    <FieldExtractorSupported>
Project_Last_Edited_By_Manager_Initials = 1085  ' added for field selector (new search and new report wizard)
    ''' <summary>
    ''' These two Parent_Project members are numbered 1086 and 1087. That places them inside the
    ''' Project bracket (1000 to 1999) rather than the Parent_Project bracket (5000 to 5999).
    ''' </summary>
    <FieldExtractorSupported>
Parent_Project_Last_Edited_By_Initials = 1086  ' added for field selector (new search and new report wizard)
    <FieldExtractorSupported>
Parent_Project_Last_Edited_By_Manager_Initials = 1087  ' added for field selector (new search and new report wizard)

    <FieldExtractorSupported>
Project_CurrencyCode = 1088

    <FieldExtractorSupported>
    <WorkflowTag>
    <WorkflowEditable>
    Project_Locked = 1089

    ''' <summary>
    ''' Upper bracket of the Project block and not a field itself.
    ''' </summary>
    ProjectLastItem = 1999

    ''' <summary>
    ''' The Document block spans two thousands, from 2000 to 3999. Its fields use 2001 to 2020 and
    ''' 3004 to 3105.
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
    ''' 2017 is not assigned, so Document_Status follows Document_Summary (2016) at 2018.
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
    ''' Numbering jumps from 2020 to 3004, and 3000 to 3003 stay unused. From here to 3042 each
    ''' suffix matches the Project field with the same name part:
    ''' Project_CreatedBy_Primary_Address_City is 1011 and Document_CreatedBy_Primary_Address_City
    ''' is 3011, an offset of 2000.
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
    ''' <summary>
    ''' Among the Document creator and manager Description fields, only this one carries
    ''' EmptyValueAllowed. Document_CreatedBy_Description (3019) does not.
    ''' </summary>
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
    ''' The 2000 offset to Project ends here. Project 1043 is Project_Last_Edited, while 3043 is
    ''' Document_Published.
    ''' </summary>
    <FieldExtractorSupported>
    <WorkflowCondition>
    <WorkflowTag>
    Document_Published = 3043          'filtring dans les dossiers

    <FieldExtractorSupported>
    <WorkflowCondition>
    Document_PublishedBy = 3044            'filtring dans les dossiers

    ''' <summary>
    ''' Members 3045 to 3056 carry only NotSupportedInFieldExtractor, like the Project OtherType
    ''' members at 1054 to 1065, but their numbers are not offset by 2000 from those.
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
    ''' Document_Parties carries no marker. The attributes on the following lines belong to
    ''' Document_Teaser_Image_Square_Url.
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

    ''' <summary>
    ''' Document_Template_Number and Document_Template_VersionUsed carry no markers.
    ''' </summary>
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

    <FieldExtractorSupported>
    <WorkflowCondition>
    <NotUsedAsMsProperty>
    Document_DateTaken = 3104

    <NotUsedAsMsProperty>
    <NotSupportedInFieldExtractor>
    Document_Direction = 3105
    ''' <summary>
    ''' Upper bracket of the Document block. Fields above 3105 and below 3999 remain free.
    ''' </summary>
    DocumentLastItem = 3999

    ''' <summary>
    ''' 4000 to 4999 belong to no block. Parent_Project numbers equal the Project number plus 4000
    ''' from 5001 to 5052; for example Project_CreatedBy_Primary_Address_City 1011 becomes 5011.
    ''' </summary>
    Parent_ProjectFirstItem = 5000

    ''' <summary>
    ''' Up to 5052 no Parent_Project member carries FieldExtractorSupported or WorkflowCondition.
    ''' They carry at most WorkflowTag, NotSupportedInFieldExtractor and EmptyValueAllowed.
    ''' </summary>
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
    ''' The offset of 4000 stops here. Project_CreatedBy_Address_OtherType is 1054 while this member
    ''' is 5053, so Parent_Project members from 5053 on do not line up with their Project
    ''' counterparts.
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

    <EmptyValueAllowed>
    Parent_Project_Description = 5065 '"CachedValue" & "SharePointID|NVarCharValue"
    Parent_Project_Last_Edited_By_Account = 5066 '"CachedValue" & "SharePointID|Editor_Account"
    ''' <summary>
    ''' Parent_Project_Parties (5067) and Parent_Project_CurrencyCode (5068) are the highest numbers
    ''' in this block.
    ''' </summary>
    Parent_Project_Parties = 5067 'added for project display template bugfix  --> Party cannot be parent project number
    Parent_Project_CurrencyCode = 5068 ' 6.0.168
    ''' <summary>
    ''' Upper bracket of the Parent_Project block.
    ''' </summary>
    Parent_ProjectLastItem = 5999

    Company_FirstItem = 6000

    ''' <summary>
    ''' Company and Person share suffixes from 1 to 13, for example Company_Name 6007 and
    ''' Person_Name 7007. Suffixes 4 and 9 are unused in both blocks.
    ''' </summary>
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

    ''' <summary>
    ''' The Company and Person suffixes part ways here. Company_ContactList is 6014, but 7014 is
    ''' Person_FirstName and Person_ContactList is 7017.
    ''' </summary>
    <FieldExtractorSupported>
    <WorkflowCondition>
    <WorkflowTag>
    Company_ContactList = 6014

    ''' <summary>
    ''' Upper bracket of the Company block.
    ''' </summary>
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

    ''' <summary>
    ''' Upper bracket of the Person block.
    ''' </summary>
    Person_LastItem = 7999

    Task_FirstItem = 8000

    ''' <summary>
    ''' Task fields use 8001 to 8022, and 8004 is not assigned.
    ''' </summary>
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

    <FieldExtractorSupported>
    <WorkflowCondition>
    Task_LastEditedBy = 8022

    ''' <summary>
    ''' Upper bracket of the Task block.
    ''' </summary>
    Task_LastItem = 8999

    ' version 3.0.1
    WfForm_FirstItem = 9000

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

    ''' <summary>
    ''' Upper bracket of the WfForm block. Fields use 9001 to 9006.
    ''' </summary>
    WfForm_LastItem = 9999

    ''' <summary>
    ''' The General block holds 10001 to 10005, and only CurrentUser_DisplayName and
    ''' CurrentUser_Account carry FieldExtractorSupported.
    ''' </summary>
    General_FirstItem = 10000
    General_User = 10001

    <FieldExtractorSupported>
    CurrentUser_DisplayName = 10002

    ''' <summary>
    ''' Identity is the only General member marked NotSupportedInFieldExtractor. General_User and
    ''' Current_User carry no marker.
    ''' </summary>
    <NotSupportedInFieldExtractor>
    Identity = 10003

    <FieldExtractorSupported>
    CurrentUser_Account = 10004

    Current_User = 10005
    ''' <summary>
    ''' Upper bracket of the General block.
    ''' </summary>
    General_LastItem = 10999

    ''' <summary>
    ''' Contact numbers equal the User number plus 1000 from 1 to 23 and at 50: User_LastName 11001
    ''' pairs with Contact_LastName 12001, and User_FirstName 11050 with Contact_FirstName 12050.
    ''' Suffixes 10, 12 and 14 are unused in both blocks.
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
    ''' User_Position and User_GroupName carry no markers, while Contact_Position (12021) carries
    ''' FieldExtractorSupported, WorkflowCondition and WorkflowTag.
    ''' </summary>
    User_Position = 11021
    User_GroupName = 11022

    <FieldExtractorSupported>
    <WorkflowCondition>
    <WorkflowTag>
    User_Account = 11023     '"SharePointID|Account"

    ''' <summary>
    ''' User_Domain (11024) has no Contact counterpart. 12024 is not assigned.
    ''' </summary>
    <FieldExtractorSupported>
    <WorkflowCondition>
    <WorkflowTag>
    User_Domain = 11024       'filtring dans les dossiers

    ''' <summary>
    ''' 11025 to 11049 are not assigned, so FirstName sits at 11050 in both the User and Contact
    ''' blocks.
    ''' </summary>
    <FieldExtractorSupported>
    <WorkflowCondition>
    <WorkflowTag>
    User_FirstName = 11050          '"SharePointID|firstname"

    ''' <summary>
    ''' At suffix 51 the blocks diverge: 11051 is User_Icon, while 12051 is Contact_Relation.
    ''' </summary>
    <NotSupportedInFieldExtractor>
    <NotUsedAsMsProperty>
    User_Icon = 11051

    <NotSupportedInFieldExtractor>
    <NotUsedAsMsProperty>
    User_Properties_Button = 11052

    ''' <summary>
    ''' Upper bracket of the User block.
    ''' </summary>
    User_LastItem = 11999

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
    ''' Contact members 12015 to 12020 carry no markers, while User 11015 to 11020 carry
    ''' FieldExtractorSupported, WorkflowCondition and WorkflowTag.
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

    ''' <summary>
    ''' Contact_Relation, Contact_Cpr and Contact_Cvr (12051 to 12053) have no User counterpart.
    ''' </summary>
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

    ''' <summary>
    ''' Upper bracket of the Contact block.
    ''' </summary>
    Contact_LastItem = 12999

    'Field for WebPart
    WebPart_FirstItem = 13000

    ''' <summary>
    ''' WebPart members 13001 to 13008 carry no markers.
    ''' </summary>
    WebPart_Title = 13001
    WebPart_Subtitle = 13002
    WebPart_Alt_Title = 13003
    WebPart_Image1 = 13004
    WebPart_Image2 = 13005
    WebPart_Image3 = 13006
    WebPart_Document_Create_Button = 13007
    WebPart_Document_Create_Button_Url = 13008

    ''' <summary>
    ''' Upper bracket of the WebPart block. The Web block starts at the next number, 14000, with no
    ''' gap between the two brackets.
    ''' </summary>
    WebPart_LastItem = 13999
    Web_FirstItem = 14000
    ''' <summary>
    ''' Web members 14001 to 14006 carry no markers.
    ''' </summary>
    Web_Active_WebSite_Title = 14001
    Web_Active_WebSite_Url = 14002
    Web_Active_User_DisplayName = 14003
    Web_Active_User_Account = 14004
    Web_Active_Project_Title = 14005
    Web_Active_Project_Number = 14006
    ''' <summary>
    ''' Upper bracket of the Web block.
    ''' </summary>
    Web_LastItem = 14999

    WebMenu_FirstItem = 15000

    WebMenu_Item_Name = 15001          'Not a DataDictionary item

    ''' <summary>
    ''' Upper bracket of the WebMenu block, which holds a single field.
    ''' </summary>
    WebMenu_LastItem = 15999

    ''' <summary>
    ''' From this block on, the bracket members themselves carry NotUsedAsMsProperty, unlike the
    ''' brackets of the earlier blocks.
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

    ''' <summary>
    ''' Upper bracket of the SearchResultView block. Fields use 16001 to 16015.
    ''' </summary>
    <NotUsedAsMsProperty>
    SearchResultView_LastItem = 16999

    ''' <summary>
    ''' Every CurrentObject member carries only NotUsedAsMsProperty, so none is flagged for field
    ''' extraction or workflow use.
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

    ''' <summary>
    ''' 17009 is not assigned, so the CreatedBy members start at 17010.
    ''' </summary>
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
    ''' CurrentObject_NearestOUName (17054) and NearestOUName (21000) are separate members with
    ''' different numbers.
    ''' </summary>
    <NotUsedAsMsProperty>
    CurrentObject_NearestOUName = 17054

    ''' <summary>
    ''' Upper bracket of the CurrentObject block.
    ''' </summary>
    <NotUsedAsMsProperty>
    CurrentObject_LastItem = 17999

    ''' <summary>
    ''' Members 18000 to 18006 have no FirstItem or LastItem bracket, so they fall inside no
    ''' bracketed block.
    ''' </summary>
    <FieldExtractorSupported>
    <EmptyValueAllowed>
    AutomaticDiscardingCode = 18000       'SharepointFieldValue: "CachedValue" & "SharePointID|vti_x005f_dfcode"   FieldExtractor: "vti_dfcode" String

    ''' <summary>
    ''' Obsolete with True as second argument makes any reference to this member in code a compile
    ''' error. Enum.GetValues and Enum.GetNames still return it, and keeping the member keeps 18001
    ''' from being given to another field.
    ''' </summary>
    <Obsolete("obsolete", True)>
    <FieldExtractorSupported>
    AutomaticDiscardingDate = 18001        'SharepointFieldValue: "CachedValue" & "SharePointID|vti_x005f_dfdate"   FieldExtractor:  "vti_dfdate" DateTime Cast String to DateTime

    ''' <summary>
    ''' Obsolete with True: naming this member in code fails to compile, but casting the number
    ''' 18002 to the enum still works.
    ''' </summary>
    <Obsolete("obsolete", True)>
    <FieldExtractorSupported>
    LatestDocumentPublishDate = 18002   'SharepointFieldValue: "CachedValue" & "SharePointID|vti_x005f_publishdate" FieldExtractor:  "vti_publishdate" String

    ''' <summary>
    ''' ArchivingAction carries FieldExtractorSupported only, not WorkflowCondition or WorkflowTag.
    ''' </summary>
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
    ''' Document_Version is numbered 18006, outside the Document bracket (2000 to 3999). It is a
    ''' different member from Document_Current_Version (2012) and Document_Current_Major_Version
    ''' (3066).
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
    ''' Both ExplorerView brackets carry NotUsedAsMsProperty, like the fields between them.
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

    ''' <summary>
    ''' Upper bracket of the ExplorerView block.
    ''' </summary>
    <NotUsedAsMsProperty>
    ExplorerView_LastItem = 19999

    ''' <summary>
    ''' This Project field is numbered 20000, outside ProjectFirstItem to ProjectLastItem, and
    ''' carries no markers.
    ''' </summary>
    Project_Responsible_DisplayName = 20000 '6.0AF.1-- Added this cached field because we needed to have a related field for DisplayName
    GartaNiaWebEditionUrl = 20001 ' 6.0AF.10 gartaniaweburl = GartaNiaWebEditionUrl

    ''' <summary>
    ''' Document_PathInPortal, Document_EditedByName and Document_HasAttachment sit at 20002 to
    ''' 20004, outside the Document bracket, and carry no markers.
    ''' </summary>
    Document_PathInPortal = 20002
    Document_EditedByName = 20003
    Document_HasAttachment = 20004

    ''' <summary>
    ''' NearestOUName at 21000 is the highest number in the enum and belongs to no bracketed block.
    ''' </summary>
    <FieldExtractorSupported>
    NearestOUName = 21000     'EAI, Filtring

End Enum
End Namespace
