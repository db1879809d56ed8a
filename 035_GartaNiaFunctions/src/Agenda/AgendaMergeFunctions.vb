' Turns agenda data into flat lists of merge properties that a document merge step can consume.
' Every property is built from an AgendaMergeField enum value by combining three lookups: its tag
' text, its value kind, and the template band it belongs to. The template type decides which
' numeric bands of enum values are collected. Meeting-level lists can hold table-valued
' properties. Each of these carries one container per agenda item or meeting, and each container
' holds its own per-row field properties. All members are shared and stateless, so they can be
' called in any order.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Agenda

Namespace Agenda
''' <summary>
''' Groups merge fields by numeric band of their enum value: 1001–1998 for agenda, 2001–2998 for
''' agenda items, 3001–3998 for the decision-making table, 4001–4998 for the follow-up committee
''' table, and 5001–5998 for external meetings.
''' </summary>
Public Class AgendaMergeFunctions

#Region "Shared Functions"

    ''' <summary>
    ''' Returns the placeholder text that identifies a field in a merge template. Several fields in
    ''' different bands share one tag (for example, every committee-name variant returns
    ''' "committee_name"). Code that must tell them apart therefore has to use PropertyField rather
    ''' than the tag.
    ''' </summary>
    Public Shared Function GetAgendaMergeFieldTag(agendaMergeField As AgendaMergeField) As String
        ' Any field without a case below, such as MeetingAttendeesTable or CommitteeMeetings,
        ' falls through and returns this empty string.
        Dim retVal As String = String.Empty

        Select Case agendaMergeField
            Case AgendaMergeField.MeetingType
                retVal = "meeting_type"
            Case AgendaMergeField.CommitteeName
                retVal = "committee_name"
            Case AgendaMergeField.MeetingId
                retVal = "meetingid"
            Case AgendaMergeField.MeetingTitle
                retVal = "meeting_title"
            Case AgendaMergeField.MeetingLocation
                retVal = "meeting_location"
            Case AgendaMergeField.MeetingWeekday
                retVal = "meeting_weekday"
            Case AgendaMergeField.MeetingDate
                retVal = "meeting_date"
            Case AgendaMergeField.MeetingHours
                retVal = "meeting_hours"
            Case AgendaMergeField.MeetingYear
                retVal = "year"
            Case AgendaMergeField.MeetingRemarks
                retVal = "meeting_remarks"
            ' This tag is a word-processor TOC field code rather than a plain placeholder. \t
            ' builds the contents from paragraphs styled "Agenda_item_GartaNia" at level 1, \h
            ' makes the entries hyperlinks, and the doubled quotes yield single literal quotes in
            ' the string.
            Case AgendaMergeField.AgendaItemTableOfContents
                retVal = "TOC \h \z \t ""Agenda_item_GartaNia;1"""
            Case AgendaMergeField.AgendaItems
                retVal = "meeting_agenda_items"
            Case AgendaMergeField.MeetingClosed
                retVal = "meeting_closed"
            Case AgendaMergeField.AbsentAttendeesWithApologies
                retVal = "meeting_attendees_absent"
            Case AgendaMergeField.AbsentAttendees
                retVal = "meeting_attendees_apologies"
            Case AgendaMergeField.Attendees
                retVal = "meeting_attendees_present"
            Case AgendaMergeField.MeetingAgendaVersion
                retVal = "meeting_agenda_version"
            Case AgendaMergeField.PresentMembers
                retVal = "meeting_attendees_present_members"
            Case AgendaMergeField.PresentGuests
                retVal = "meeting_attendees_present_guests"
            Case AgendaMergeField.AbsentWithApologyAttendees
                retVal = "meeting_attendees_absent_apologies"
            Case AgendaMergeField.CommitteeMembers
                retVal = "committee_members"
            Case AgendaMergeField.CommitteeMembersTable
                retVal = "committee_members_table"
            Case AgendaMergeField.CommitteeMembersFunctionsTable
                retVal = "committee_members_function_table"
            Case AgendaMergeField.MeetingLink
                retVal = "meeting_link"

            ' The cases from here on belong to the agenda-item band and reuse several
            ' meeting-level tags, so an item template and a meeting template can use the same
            ' placeholder names.
            Case AgendaMergeField.LinkToPDF
                retVal = "linkToPDF"
            Case AgendaMergeField.AgendaItemIndex
                retVal = "agenda_item_index_number"
            Case AgendaMergeField.AgendaItemCaseNumber
                retVal = "agenda_item_case_number"
            Case AgendaMergeField.AgendaItemTitle
                retVal = "agenda_item_title"
            Case AgendaMergeField.AgendaItemType
                retVal = "agenda_item_type"
            Case AgendaMergeField.AgendaItemResponsible
                retVal = "agenda_item_responsible"
            Case AgendaMergeField.AgendaItemContent
                retVal = "agenda_item_content"
            Case AgendaMergeField.AgendaItemDecisionContent
                retVal = "agenda_item_decision_content"
            Case AgendaMergeField.AgendaItemAttachments
                retVal = "agenda_item_attachments"
            Case AgendaMergeField.MeetingAbsentAttendeesWithApologies
                retVal = "meeting_attendees_absent"
            Case AgendaMergeField.MeetingAbsentAttendees
                retVal = "meeting_attendees_apologies"
            Case AgendaMergeField.MeetingPresentAttendees
                retVal = "meeting_attendees_present"
            Case AgendaMergeField.PageBreak
                retVal = "page_break"
            Case AgendaMergeField.AgendaItemResponsibleAccount
                retVal = "agenda_item_responsible_account"
            Case AgendaMergeField.AgendaItemResponsibleInitials
                retVal = "agenda_item_responsible_initials"
            Case AgendaMergeField.MeetingPresentMembers
                retVal = "meeting_attendees_present_members"
            Case AgendaMergeField.MeetingPresentGuests
                retVal = "meeting_attendees_present_guests"
            Case AgendaMergeField.MeetingAbsentWithApologyAttendees
                retVal = "meeting_attendees_absent_apologies"
            Case AgendaMergeField.MeetingCommitteeMembers
                retVal = "committee_members"
            Case AgendaMergeField.MeetingCommitteeMembersTable
                retVal = "committee_members_table"
            Case AgendaMergeField.MeetingCommitteeMembersFunctionsTable
                retVal = "committee_members_function_table"

            ' Decision-making and follow-up fields reuse the meeting tags, so one template wording
            ' serves both table types.
            Case AgendaMergeField.DecisionMakingCommitteeName
                retVal = "committee_name"
            Case AgendaMergeField.DecisionMakingMeetingTitle
                retVal = "meeting_title"
            Case AgendaMergeField.DecisionMakingMeetingLocation
                retVal = "meeting_location"
            Case AgendaMergeField.DecisionMakingMeetingWeekday
                retVal = "meeting_weekday"
            Case AgendaMergeField.DecisionMakingMeetingDate
                retVal = "meeting_date"
            Case AgendaMergeField.DecisionMakingMeetingHours
                retVal = "meeting_hours"
            Case AgendaMergeField.DecisionMakingDecision
                retVal = "agenda_item_decision"
            Case AgendaMergeField.DecisionMakingFollowUpActionCommitteeName
                retVal = "committee_name"
            Case AgendaMergeField.DecisionMakingFollowUpActionMeetingTitle
                retVal = "meeting_title"
            Case AgendaMergeField.DecisionMakingFollowUpActionMeetingLocation
                retVal = "meeting_location"
            Case AgendaMergeField.DecisionMakingFollowUpActionMeetingWeekday
                retVal = "meeting_weekday"
            Case AgendaMergeField.DecisionMakingFollowUpActionMeetingDate
                retVal = "meeting_date"
            Case AgendaMergeField.DecisionMakingFollowUpActionMeetingHours
                retVal = "meeting_hours"
            Case AgendaMergeField.DecisionMakingFollowUpActionDecision
                retVal = "agenda_item_decision"

            ' External-meeting fields also reuse the committee and year tags of the agenda band.
            Case AgendaMergeField.ExternalCommitteeName
                retVal = "committee_name"
            Case AgendaMergeField.ExternalCommitteeMembers
                retVal = "committee_members"
            Case AgendaMergeField.ExternalMeetingYear
                retVal = "year"
        End Select

        Return retVal
    End Function

    ''' <summary>
    ''' Collects the declared enum values inside the numeric band or bands that match the template
    ''' type. Values come out in ascending numeric order, band after band. Numbers in a band that
    ''' are not declared in the enum are skipped, so gaps in the enum do no harm.
    ''' </summary>
    Public Shared Function GetSupportedMergeFieldsByTemplateType(agendaMergeTemplateType As AgendaMergeTemplateType) As GartaNiaObjectList(Of AgendaMergeField)
        ' A fresh list is returned on every call, so callers may change it without affecting other
        ' callers.
        Dim retVal As New GartaNiaObjectList(Of AgendaMergeField)
        Dim count As Integer

        ' None is treated as "all core templates". It collects the agenda, agenda-item and
        ' decision-making bands, but not the follow-up or external bands.
        If agendaMergeTemplateType = AgendaMergeTemplateType.Agenda OrElse agendaMergeTemplateType = AgendaMergeTemplateType.None Then
            ' The loop stops at 1998, so a value of 1999 or 1000 would never be listed, even if
            ' the enum declared it.
            For count = 1001 To 1998
                ' IsDefined keeps only the integers that name a declared member. Only those are
                ' cast, so no undeclared value reaches the list.
                If [Enum].IsDefined(GetType(AgendaMergeField), count) Then
                    retVal.Add(CType(count, AgendaMergeField))
                End If
            Next
        End If
        ' Agenda-item fields are added after agenda fields, so a None request lists meeting fields
        ' before item fields.
        If agendaMergeTemplateType = AgendaMergeTemplateType.AgendaItems OrElse agendaMergeTemplateType = AgendaMergeTemplateType.None Then
            For count = 2001 To 2998
                If [Enum].IsDefined(GetType(AgendaMergeField), count) Then
                    retVal.Add(CType(count, AgendaMergeField))
                End If
            Next
        End If
        ' Decision-making fields come last for None requests. Later code relies on this band being
        ' distinct from the item band when it builds item sub-rows.
        If agendaMergeTemplateType = AgendaMergeTemplateType.AgendaDecisionMakingTable OrElse agendaMergeTemplateType = AgendaMergeTemplateType.None Then
            For count = 3001 To 3998
                If [Enum].IsDefined(GetType(AgendaMergeField), count) Then
                    retVal.Add(CType(count, AgendaMergeField))
                End If
            Next
        End If
        ' Follow-up fields are collected only when this exact template type is requested; None
        ' does not include them.
        If agendaMergeTemplateType = AgendaMergeTemplateType.AgendaDecisionMakingFollowUPCommitteeTable Then
            For count = 4001 To 4998
                If [Enum].IsDefined(GetType(AgendaMergeField), count) Then
                    retVal.Add(CType(count, AgendaMergeField))
                End If
            Next
        End If
        ' External-meeting fields are likewise excluded from None and come only from this explicit
        ' request.
        If agendaMergeTemplateType = AgendaMergeTemplateType.AgendaExternalMeeting Then
            For count = 5001 To 5998
                If [Enum].IsDefined(GetType(AgendaMergeField), count) Then
                    retVal.Add(CType(count, AgendaMergeField))
                End If
            Next
        End If

        ' An unrecognised template type adds no bands and yields an empty list, never Nothing.
        Return retVal
    End Function

    ''' <summary>
    ''' Classifies how a field's value is rendered. Table marks a container whose SubItems are rows;
    ''' List and ItemList mark multi-entry content; Link marks a hyperlink; PageBreak marks a break.
    ''' </summary>
    Public Shared Function GetAgendaMergeValueType(agendaMergeField As AgendaMergeField) As AgendaMergeValueType
        ' Fields without a case below stay None.
        Dim retVal As AgendaMergeValueType = AgendaMergeValueType.None

        Select Case agendaMergeField
            Case AgendaMergeField.MeetingType
                retVal = AgendaMergeValueType.SingleValue
            Case AgendaMergeField.CommitteeName
                retVal = AgendaMergeValueType.SingleValue
            Case AgendaMergeField.MeetingId
                retVal = AgendaMergeValueType.SingleValue
            Case AgendaMergeField.MeetingTitle
                retVal = AgendaMergeValueType.SingleValue
            Case AgendaMergeField.MeetingLocation
                retVal = AgendaMergeValueType.SingleValue
            Case AgendaMergeField.MeetingWeekday
                retVal = AgendaMergeValueType.SingleValue
            Case AgendaMergeField.MeetingDate
                retVal = AgendaMergeValueType.SingleValue
            Case AgendaMergeField.MeetingHours
                retVal = AgendaMergeValueType.SingleValue
            Case AgendaMergeField.MeetingYear
                retVal = AgendaMergeValueType.SingleValue
            Case AgendaMergeField.MeetingRemarks
                retVal = AgendaMergeValueType.SingleValue
            ' The table-of-contents field is the only one classed as ItemList. GetMergeValueType
            ' later turns that into the general Table kind.
            Case AgendaMergeField.AgendaItemTableOfContents
                retVal = AgendaMergeValueType.ItemList
            Case AgendaMergeField.AgendaItems
                retVal = AgendaMergeValueType.List
            Case AgendaMergeField.MeetingClosed
                retVal = AgendaMergeValueType.SingleValue
            Case AgendaMergeField.AbsentAttendeesWithApologies
                retVal = AgendaMergeValueType.SingleValue
            Case AgendaMergeField.AbsentAttendees
                retVal = AgendaMergeValueType.SingleValue
            Case AgendaMergeField.Attendees
                retVal = AgendaMergeValueType.SingleValue
            Case AgendaMergeField.MeetingAgendaVersion
                retVal = AgendaMergeValueType.SingleValue
            ' MeetingAttendeesTable is declared Table here and is used as the PropertyField of
            ' each per-item container built by GenerateAgendaItemsMergePropertyList.
            Case AgendaMergeField.MeetingAttendeesTable
                retVal = AgendaMergeValueType.Table
            Case AgendaMergeField.PresentMembers
                retVal = AgendaMergeValueType.SingleValue
            Case AgendaMergeField.PresentGuests
                retVal = AgendaMergeValueType.SingleValue
            Case AgendaMergeField.AbsentWithApologyAttendees
                retVal = AgendaMergeValueType.SingleValue
            Case AgendaMergeField.CommitteeMembers
                retVal = AgendaMergeValueType.SingleValue
            Case AgendaMergeField.CommitteeMembersTable
                retVal = AgendaMergeValueType.SingleValue
            Case AgendaMergeField.CommitteeMembersFunctionsTable
                retVal = AgendaMergeValueType.SingleValue
            ' Both the meeting link and the PDF link are classed as Link, as are the item
            ' attachments further down.
            Case AgendaMergeField.MeetingLink
                retVal = AgendaMergeValueType.Link
            Case AgendaMergeField.LinkToPDF
                retVal = AgendaMergeValueType.Link

            Case AgendaMergeField.AgendaItemIndex
                retVal = AgendaMergeValueType.SingleValue
            Case AgendaMergeField.AgendaItemCaseNumber
                retVal = AgendaMergeValueType.SingleValue
            Case AgendaMergeField.AgendaItemTitle
                retVal = AgendaMergeValueType.SingleValue
            Case AgendaMergeField.AgendaItemType
                retVal = AgendaMergeValueType.SingleValue
            Case AgendaMergeField.AgendaItemResponsible
                retVal = AgendaMergeValueType.SingleValue
            Case AgendaMergeField.AgendaItemContent
                retVal = AgendaMergeValueType.List
            Case AgendaMergeField.AgendaItemDecisionContent
                retVal = AgendaMergeValueType.List
            Case AgendaMergeField.AgendaItemAttachments
                retVal = AgendaMergeValueType.Link
            Case AgendaMergeField.MeetingAbsentAttendeesWithApologies
                retVal = AgendaMergeValueType.SingleValue
            Case AgendaMergeField.MeetingAbsentAttendees
                retVal = AgendaMergeValueType.SingleValue
            Case AgendaMergeField.MeetingPresentAttendees
                retVal = AgendaMergeValueType.SingleValue
            ' PageBreak is the only field with this value kind.
            Case AgendaMergeField.PageBreak
                retVal = AgendaMergeValueType.PageBreak
            Case AgendaMergeField.AgendaItemResponsibleAccount
                retVal = AgendaMergeValueType.SingleValue
            Case AgendaMergeField.AgendaItemResponsibleInitials
                retVal = AgendaMergeValueType.SingleValue
            Case AgendaMergeField.MeetingPresentMembers
                retVal = AgendaMergeValueType.SingleValue
            Case AgendaMergeField.MeetingPresentGuests
                retVal = AgendaMergeValueType.SingleValue
            Case AgendaMergeField.MeetingAbsentWithApologyAttendees
                retVal = AgendaMergeValueType.SingleValue
            Case AgendaMergeField.MeetingCommitteeMembers
                retVal = AgendaMergeValueType.SingleValue
            Case AgendaMergeField.MeetingCommitteeMembersTable
                retVal = AgendaMergeValueType.SingleValue
            Case AgendaMergeField.MeetingCommitteeMembersFunctionsTable
                retVal = AgendaMergeValueType.SingleValue

            Case AgendaMergeField.DecisionMakingCommitteeName
                retVal = AgendaMergeValueType.SingleValue
            Case AgendaMergeField.DecisionMakingMeetingTitle
                retVal = AgendaMergeValueType.SingleValue
            Case AgendaMergeField.DecisionMakingMeetingLocation
                retVal = AgendaMergeValueType.SingleValue
            Case AgendaMergeField.DecisionMakingMeetingWeekday
                retVal = AgendaMergeValueType.SingleValue
            Case AgendaMergeField.DecisionMakingMeetingDate
                retVal = AgendaMergeValueType.SingleValue
            Case AgendaMergeField.DecisionMakingMeetingHours
                retVal = AgendaMergeValueType.SingleValue
            Case AgendaMergeField.DecisionMakingDecision
                retVal = AgendaMergeValueType.List
            Case AgendaMergeField.DecisionMakingFollowUpActionCommitteeName
                retVal = AgendaMergeValueType.SingleValue
            Case AgendaMergeField.DecisionMakingFollowUpActionMeetingTitle
                retVal = AgendaMergeValueType.SingleValue
            Case AgendaMergeField.DecisionMakingFollowUpActionMeetingLocation
                retVal = AgendaMergeValueType.SingleValue
            Case AgendaMergeField.DecisionMakingFollowUpActionMeetingWeekday
                retVal = AgendaMergeValueType.SingleValue
            Case AgendaMergeField.DecisionMakingFollowUpActionMeetingDate
                retVal = AgendaMergeValueType.SingleValue
            Case AgendaMergeField.DecisionMakingFollowUpActionMeetingHours
                retVal = AgendaMergeValueType.SingleValue
            Case AgendaMergeField.DecisionMakingFollowUpActionDecision
                retVal = AgendaMergeValueType.List

            Case AgendaMergeField.ExternalCommitteeName
                retVal = AgendaMergeValueType.SingleValue
            Case AgendaMergeField.ExternalCommitteeMembers
                retVal = AgendaMergeValueType.SingleValue
            Case AgendaMergeField.ExternalMeetingYear
                retVal = AgendaMergeValueType.SingleValue
            ' CommitteeMeetings is the Table field used for the per-meeting containers built by
            ' GenerateAgendaMeetingsMergePropertyList.
            Case AgendaMergeField.CommitteeMeetings
                retVal = AgendaMergeValueType.Table

        End Select

        ' Callers compare this result with Table to decide whether a property needs SubItems.
        Return retVal
    End Function

    ''' <summary>
    ''' Derives the template band from the field's numeric value. The bounds are exclusive, so 2005
    ''' gives AgendaItems, while 1999, 2000 and 2999 give None. No branch covers 5001–5998, so
    ''' external-meeting fields resolve to None. The bands do not overlap, so the order of the
    ''' checks does not change the result.
    ''' </summary>
    Public Shared Function GetAgendaMergeTemplateType(agendaMergeField As AgendaMergeField) As AgendaMergeTemplateType
        Dim retVal As AgendaMergeTemplateType = AgendaMergeTemplateType.None

        ' The comparisons use the enum's underlying integer value, which is why the bands must
        ' stay numeric and disjoint.
        If agendaMergeField > 2000 AndAlso agendaMergeField < 2999 Then
            retVal = AgendaMergeTemplateType.AgendaItems
        ElseIf agendaMergeField > 3000 AndAlso agendaMergeField < 3999 Then
            retVal = AgendaMergeTemplateType.AgendaDecisionMakingTable
        ElseIf agendaMergeField > 1000 AndAlso agendaMergeField < 1999 Then
            retVal = AgendaMergeTemplateType.Agenda
        ElseIf agendaMergeField > 4000 AndAlso agendaMergeField < 4999 Then
            retVal = AgendaMergeTemplateType.AgendaDecisionMakingFollowUPCommitteeTable
        End If

        Return retVal
    End Function

    ''' <summary>
    ''' Builds the top-level property list for one template. Each supported field gets its tag,
    ''' value kind and own band. PropertyTemplateType comes from the field, so with a None request
    ''' the properties carry their individual bands. Table-valued fields also get one container per
    ''' agenda item in SubItems.
    ''' </summary>
    Public Shared Function GenerateAgendaMergePropertyList(agendaItems As GartaNiaObjectList(Of AgendaItemForMerge), agendaMergeTemplateType As AgendaMergeTemplateType) As GartaNiaObjectList(Of AgendaMergeProperty)
        Dim retVal As New GartaNiaObjectList(Of AgendaMergeProperty)

        ' The field set, and therefore the number and order of the returned properties, depends
        ' only on the template type and not on the agenda items.
        Dim mergeFields As GartaNiaObjectList(Of AgendaMergeField) = GetSupportedMergeFieldsByTemplateType(agendaMergeTemplateType)
        If mergeFields IsNot Nothing AndAlso mergeFields.Count > 0 Then
            For Each mergeField As AgendaMergeField In mergeFields
                Dim mergeProperty As New AgendaMergeProperty()

                mergeProperty.PropertyField = mergeField
                mergeProperty.PropertyName = GetAgendaMergeFieldTag(mergeField)
                mergeProperty.PropertyValueType = GetAgendaMergeValueType(mergeField)
                ' For any field the band lookup recognises, this matches the band that selected
                ' it.
                mergeProperty.PropertyTemplateType = GetAgendaMergeTemplateType(mergeField)

                ' The item rows are regenerated for each table-valued field, so two table fields
                ' never share the same SubItems list.
                If mergeProperty.PropertyValueType = AgendaMergeValueType.Table Then
                    ' With Nothing or an empty agendaItems, this assigns an empty list rather than
                    ' leaving rows from elsewhere.
                    mergeProperty.SubItems = GenerateAgendaItemsMergePropertyList(agendaItems)
                End If

                ' Follow-up templates describe a single item, so every property is bound to the
                ' first agenda item. Later items are ignored. With no items, AgendaItem stays
                ' unset.
                If agendaMergeTemplateType = AgendaMergeTemplateType.AgendaDecisionMakingFollowUPCommitteeTable AndAlso agendaItems IsNot Nothing AndAlso agendaItems.Count > 0 Then
                    mergeProperty.AgendaItem = agendaItems.Item(0)
                End If

                retVal.Add(mergeProperty)
            Next
        End If

        Return retVal
    End Function

    ''' <summary>
    ''' Builds one table-row container per agenda item. Each row holds all agenda-item fields
    ''' followed by all decision-making fields, each bound to that item. Example: 3 items, 10 item
    ''' fields and 5 decision fields give 3 containers of 15 sub-properties each.
    ''' </summary>
    Public Shared Function GenerateAgendaItemsMergePropertyList(agendaItems As GartaNiaObjectList(Of AgendaItemForMerge)) As GartaNiaObjectList(Of AgendaMergeProperty)
        Dim retVal As New GartaNiaObjectList(Of AgendaMergeProperty)

        ' Nothing or an empty list returns an empty result instead of failing.
        If agendaItems IsNot Nothing AndAlso agendaItems.Count > 0 Then
            ' Item-level fields form the first part of every row.
            Dim mergeFields As GartaNiaObjectList(Of AgendaMergeField) = GetSupportedMergeFieldsByTemplateType(AgendaMergeTemplateType.AgendaItems)
            ' Decision-making fields are appended to each row, so one row template can show an
            ' item together with its decision.
            Dim subItemMergeFields As GartaNiaObjectList(Of AgendaMergeField) = GetSupportedMergeFieldsByTemplateType(AgendaMergeTemplateType.AgendaDecisionMakingTable)

            ' Rows are built only when item fields exist. If that band were empty, no containers
            ' would be produced, even though decision fields exist.
            If mergeFields IsNot Nothing AndAlso mergeFields.Count > 0 Then
                For Each agendaItem As AgendaItemForMerge In agendaItems
                    Dim mergeProperty As New AgendaMergeProperty

                    ' The container uses MeetingAttendeesTable as its marker field and Table as
                    ' its kind. It gets no PropertyName, so it is recognised by field and kind,
                    ' not by tag.
                    mergeProperty.PropertyField = AgendaMergeField.MeetingAttendeesTable
                    mergeProperty.PropertyValueType = AgendaMergeValueType.Table
                    ' The container carries the item's document path as its value, giving the
                    ' merge step the item's source document alongside its field rows.
                    mergeProperty.PropertyValue = agendaItem.DocumentFullPath

                    For Each mergeField As AgendaMergeField In mergeFields
                        Dim subMergeProperty As New AgendaMergeProperty

                        subMergeProperty.PropertyField = mergeField
                        subMergeProperty.PropertyName = GetAgendaMergeFieldTag(mergeField)
                        subMergeProperty.PropertyValueType = GetAgendaMergeValueType(mergeField)
                        subMergeProperty.PropertyTemplateType = GetAgendaMergeTemplateType(mergeField)
                        ' Binding each sub-property to its item lets the merge step read that
                        ' item's values when it fills the row.
                        subMergeProperty.AgendaItem = agendaItem

                        mergeProperty.SubItems.Add(subMergeProperty)
                    Next

                    ' This check is independent of the outer one, so rows still contain item
                    ' fields when the decision band is empty.
                    If subItemMergeFields IsNot Nothing AndAlso subItemMergeFields.Count > 0 Then
                        For Each subMergeField As AgendaMergeField In subItemMergeFields
                            Dim subMergeProperty As New AgendaMergeProperty

                            subMergeProperty.PropertyField = subMergeField
                            subMergeProperty.PropertyName = GetAgendaMergeFieldTag(subMergeField)
                            subMergeProperty.PropertyValueType = GetAgendaMergeValueType(subMergeField)
                            subMergeProperty.PropertyTemplateType = GetAgendaMergeTemplateType(subMergeField)
                            subMergeProperty.AgendaItem = agendaItem

                            mergeProperty.SubItems.Add(subMergeProperty)
                        Next
                    End If

                    ' Containers follow the order of the input items.
                    retVal.Add(mergeProperty)
                Next
            End If
        End If

        Return retVal
    End Function

    ''' <summary>
    ''' Converts the agenda-specific value kind into the general MergeValueType used outside this
    ''' class. ItemList becomes Table, Table becomes None, and any unlisted kind stays None.
    ''' </summary>
    Public Shared Function GetMergeValueType(agendaMergeValueType As AgendaMergeValueType) As MergeValueType

        Dim retVal As MergeValueType = MergeValueType.None

        Select Case agendaMergeValueType
            Case AgendaMergeValueType.SingleValue
                retVal = MergeValueType.SingleValue
            Case AgendaMergeValueType.PageBreak
                retVal = MergeValueType.PageBreak

            Case AgendaMergeValueType.List
                retVal = MergeValueType.List
            ' The table-of-contents kind maps to the general Table kind.
            Case AgendaMergeValueType.ItemList
                retVal = MergeValueType.Table
            Case AgendaMergeValueType.None
                retVal = MergeValueType.None
            ' Agenda Table containers map to None, so they are not given a general kind through
            ' this mapping.
            Case AgendaMergeValueType.Table
                retVal = MergeValueType.None
            Case AgendaMergeValueType.Link
                retVal = MergeValueType.Link

        End Select

        ' The default None covers any value kind without a case.
        Return retVal
    End Function

    ''' <summary>
    ''' Builds the property list for an external-meeting template. It follows the same pattern as
    ''' the agenda list but draws only on the external band. Table-valued fields get one container
    ''' per meeting in SubItems.
    ''' </summary>
    Public Shared Function GenerateExternalAgendaMergePropertyList(meetings As GartaNiaObjectList(Of AgendaMeeting)) As GartaNiaObjectList(Of AgendaMergeProperty)
        Dim retVal As New GartaNiaObjectList(Of AgendaMergeProperty)

        ' External fields come only from an explicit AgendaExternalMeeting request, because None
        ' does not include their band.
        Dim mergeFields As GartaNiaObjectList(Of AgendaMergeField) = GetSupportedMergeFieldsByTemplateType(AgendaMergeTemplateType.AgendaExternalMeeting)
        If mergeFields IsNot Nothing AndAlso mergeFields.Count > 0 Then
            For Each mergeField As AgendaMergeField In mergeFields
                Dim mergeProperty As New AgendaMergeProperty()

                mergeProperty.PropertyField = mergeField
                mergeProperty.PropertyName = GetAgendaMergeFieldTag(mergeField)
                mergeProperty.PropertyValueType = GetAgendaMergeValueType(mergeField)
                ' Band lookup has no range for external fields, so PropertyTemplateType is None
                ' for each of them.
                mergeProperty.PropertyTemplateType = GetAgendaMergeTemplateType(mergeField)

                ' Among the cases listed in GetAgendaMergeValueType, only CommitteeMeetings and
                ' MeetingAttendeesTable are Table. So only a Table-valued field drawn from the
                ' external band receives meeting rows here.
                If mergeProperty.PropertyValueType = AgendaMergeValueType.Table Then
                    mergeProperty.SubItems = GenerateAgendaMeetingsMergePropertyList(meetings)
                End If

                retVal.Add(mergeProperty)
            Next
        End If

        Return retVal
    End Function

    ''' <summary>
    ''' Builds one container per meeting, each holding every agenda-band field bound to that
    ''' meeting, so a row template can reuse the meeting placeholders. Example: 2 meetings and 12
    ''' agenda fields give 2 containers of 12 sub-properties.
    ''' </summary>
    Public Shared Function GenerateAgendaMeetingsMergePropertyList(meetings As GartaNiaObjectList(Of AgendaMeeting)) As GartaNiaObjectList(Of AgendaMergeProperty)
        Dim retVal As New GartaNiaObjectList(Of AgendaMergeProperty)

        ' Nothing or an empty meeting list returns an empty result.
        If meetings IsNot Nothing AndAlso meetings.Count > 0 Then
            ' Rows use the agenda band alone, not the None set, so item and decision fields never
            ' appear in meeting rows.
            Dim mergeFields As GartaNiaObjectList(Of AgendaMergeField) = GetSupportedMergeFieldsByTemplateType(AgendaMergeTemplateType.Agenda)
            If mergeFields IsNot Nothing AndAlso mergeFields.Count > 0 Then
                For Each meeting As AgendaMeeting In meetings
                    Dim mergeProperty As New AgendaMergeProperty

                    ' CommitteeMeetings marks each container. No PropertyName or PropertyValue is
                    ' set, so the container is recognised by field and kind.
                    mergeProperty.PropertyField = AgendaMergeField.CommitteeMeetings
                    mergeProperty.PropertyValueType = AgendaMergeValueType.Table

                    For Each mergeField As AgendaMergeField In mergeFields
                        Dim subMergeProperty As New AgendaMergeProperty

                        subMergeProperty.PropertyField = mergeField
                        subMergeProperty.PropertyName = GetAgendaMergeFieldTag(mergeField)
                        subMergeProperty.PropertyValueType = GetAgendaMergeValueType(mergeField)
                        subMergeProperty.PropertyTemplateType = GetAgendaMergeTemplateType(mergeField)
                        ' Sub-properties refer to the meeting rather than to an agenda item, so
                        ' the merge step reads meeting data for these rows.
                        subMergeProperty.Meeting = meeting

                        mergeProperty.SubItems.Add(subMergeProperty)
                    Next

                    retVal.Add(mergeProperty)
                Next
            End If
        End If

        Return retVal
    End Function

#End Region

End Class
End Namespace
