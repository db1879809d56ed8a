Namespace Fundamentals.Enums
    ''' <summary>
    ''' Fields are grouped in blocks of a thousand, one per AgendaMergeTemplateType, and the
    ''' thousands digit equals that type's value, e.g. 2003 \ 1000 = 2 = Agenda_Item. Each block
    ''' opens with a _First marker and closes with a _Last marker, and a field belongs to a block
    ''' when it lies strictly between the two.
    ''' </summary>
    Public Enum AgendaMergeField
        ''' <summary>
        ''' Unknown = 0 lies outside every block and is the value of an unset field.
        ''' </summary>
        Unknown = 0
        Agenda_Total_First = 1000
        Agenda_Total_meeting_type = 1001
        Agenda_Total_committee_name = 1002
        Agenda_Total_meeting_title = 1003
        Agenda_Total_meeting_location = 1004
        Agenda_Total_meeting_weekday = 1005
        Agenda_Total_meeting_date = 1006
        Agenda_Total_meeting_hours = 1007
        Agenda_Total_meeting_remarks = 1008
        Agenda_Total_table_of_contents = 1009
        Agenda_Total_meeting_agenda_items = 1010
        Agenda_Total_meeting_closed = 1011
        Agenda_Total_meeting_attendees_absent = 1012
        Agenda_Total_meeting_attendees_apologies = 1013
        Agenda_Total_meeting_attendees_present = 1014
        Agenda_Total_meeting_agenda_version = 1015
        Agenda_Total_AgendaItemsHolder = 1016
        Agenda_Total_meeting_attendees_present_members = 1017
        Agenda_Total_meeting_attendees_present_guests = 1018
        Agenda_Total_meeting_attendees_absent_apologies = 1019
        Agenda_Total_committee_members = 1020
        Agenda_Total_committee_members_table = 1021
        Agenda_Total_committee_members_function_table = 1022
        Agenda_Total_meeting_year = 1023
        Agenda_Total_meeting_id = 1024
        Agenda_Total_meeting_link = 1025
        Agenda_Total_linkToPDF = 1026
        ''' <summary>
        ''' Agenda_Total_Last stays at 1999 however many fields are added. New Total fields take the
        ''' next free number after 1026 and must stay below this marker.
        ''' </summary>
        Agenda_Total_Last = 1999
        Agenda_Item_First = 2000
        Agenda_Item_index_number = 2001
        Agenda_Item_case_number = 2002
        Agenda_Item_title = 2003
        Agenda_Item_type = 2004
        Agenda_Item_responsible = 2005
        Agenda_Item_content = 2006
        Agenda_Item_attachments = 2007
        Agenda_Item_meeting_attendees_absent = 2008
        Agenda_Item_meeting_attendees_apologies = 2009
        Agenda_Item_meeting_attendees_present = 2010
        Agenda_Item_page_break = 2011
        Agenda_Item_decision_content = 2012
        Agenda_Item_responsible_initials = 2013
        Agenda_Item_responsible_account = 2014
        Agenda_Item_meeting_attendees_present_members = 2015
        Agenda_Item_meeting_attendees_present_guests = 2016
        Agenda_Item_meeting_attendees_absent_apologies = 2017
        Agenda_Item_committee_members = 2018
        Agenda_Item_committee_members_table = 2019
        Agenda_Item_committee_members_function_table = 2020
        Agenda_Item_Last = 2999
        Agenda_Item_Decision_First = 3000
        Agenda_Item_Decision_committee_name = 3001
        Agenda_Item_Decision_meeting_title = 3002
        Agenda_Item_Decision_meeting_location = 3003
        Agenda_Item_Decision_meeting_weekday = 3004
        Agenda_Item_Decision_meeting_date = 3005
        Agenda_Item_Decision_meeting_hours = 3006
        Agenda_Item_Decision_agenda_item_decision = 3007
        Agenda_Item_Decision_Last = 3999
        Agenda_Item_Outbox_First = 4000
        Agenda_Item_Outbox_committee_name = 4001
        Agenda_Item_Outbox_meeting_title = 4002
        Agenda_Item_Outbox_meeting_location = 4003
        Agenda_Item_Outbox_meeting_weekday = 4004
        Agenda_Item_Outbox_meeting_date = 4005
        Agenda_Item_Outbox_meeting_hours = 4006
        Agenda_Item_Outbox_agenda_item_decision = 4007
        Agenda_Item_Outbox_Last = 4999
        Agenda_External_First = 5000
        Agenda_External_committee_name = 5001
        Agenda_External_committee_members = 5002
        Agenda_External_year = 5003
        Agenda_External_MeetingsHolder = 5004
        Agenda_External_Last = 5999
    End Enum
End Namespace
