Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Enums.Designer
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.MicrosoftOfficeProperty

''' <summary>
''' Class that handles fields of a form
''' </summary>
Public Class Field

    Public Shared Function GetFieldType([property] As String) As BaseFieldType
        ' A name that matches no member is converted as the zero-value member, not rejected.
        Return Converting.ConvertToBaseFieldType(GetGartaniaBuiltInFieldEnumValueFromString([property]))
    End Function


    Public Shared Function GetGartaniaBuiltInFieldEnumValueFromString(
            gartaniaBuiltInFieldName As String) As GartaniaBuiltInField
        For Each item As GartaniaBuiltInField In [Enum].GetValues(GetType(GartaniaBuiltInField))
            ' The match ignores case and the first match in value order wins. A Nothing name
            ' throws here, since ToLower is called on it.
            If gartaniaBuiltInFieldName.ToLower() = item.ToString.ToLower Then
                Return item
            End If
        Next
        ' Return Nothing on an enum gives its zero value, not a null, so an unmatched name
        ' comes back as whichever GartaniaBuiltInField member has value 0 and callers cannot
        ' tell it from a real match.
        Return Nothing
    End Function

    ''' <summary>
    ''' Gets properly typed data for given field (setting from camt file might not be a string)
    ''' </summary>
    ''' <param name="property">field from GartaniaBuiltInField enum</param>
    ''' <returns>type of data value</returns>
    Public Shared Function GetFieldSystemType([property] As GartaniaBuiltInField) As Type
        Select Case Converting.ConvertToBaseFieldType([property])
            Case BaseFieldType.Numeric
                Return GetType(Integer)
            Case BaseFieldType.Float
                Return GetType(Double)
            Case BaseFieldType.[Date]
                Return GetType(Date)
            Case BaseFieldType.Boolean
                ' Boolean fields are typed as Integer here, not as Boolean.
                Return GetType(Integer)
        End Select

        ' Every other field type, and any type not listed above, falls back to String.
        Return GetType(String)
    End Function

    Public Shared Function GetWorkflowFiledTypeName(fields As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MetaForms.Field), fieldName As String) As String
        For Each metaField As GartaNia.Fundamentals.Model.MetaForms.Field In fields
            ' An empty name, or one not starting with a letter, never matches any field. For
            ' example "1Amount" yields "System.String".
            If Not String.IsNullOrEmpty(fieldName) AndAlso Char.IsLetter(fieldName(0)) AndAlso metaField.Name = fieldName Then
                Return Converters.GetSystemFiledType(metaField.Type).ToString()
            End If
        Next
        ' Also reached when fields is empty. The result is the type's full name,
        ' "System.String".
        Return GetType(String).ToString()
    End Function


    ''' <summary>
    ''' Gets list of supported system fields for document editing
    ''' </summary>
    ''' <param name="currentTableId">table id</param>
    ''' <returns>List of GartaniaBuiltInField</returns>
    Public Shared Function GetEditableWorkflowSystemFieldList(currentTableId As TableId) As List(Of GartaniaBuiltInField)
        Dim systemRet As New List(Of GartaniaBuiltInField)
        ' The tag flag is passed, so a field is editable only if it also carries WorkflowTag,
        ' besides WorkflowEditable and the extractor filter in AppendSystemField.
        For Each item As GartaniaBuiltInField In FillSystemFields(currentTableId, False, True)
            'we don't like attributes but we use them
            If AttributeMethods.HasAttribute(Of WorkflowEditableAttribute)(item) Then
                systemRet.Add(item)
            End If
        Next
        Return systemRet
    End Function


    ''' <summary>
    ''' Gets list of supported system fields for tagging
    ''' </summary>
    ''' <param name="currentTableId">table id</param>
    ''' <returns>List of GartaniaBuiltInField</returns>
    Public Shared Function GetTagWorkflowSystemFieldList(currentTableId As TableId) As List(Of GartaniaBuiltInField)
        Dim systemRet As New List(Of GartaniaBuiltInField)
        ' The result needs WorkflowTag and FieldExtractorSupported, and it is also subject to
        ' the NotSupportedInFieldExtractor exclusion applied while filling.
        For Each item As GartaniaBuiltInField In FillSystemFields(currentTableId, False, True)
            'system field still cannot be edited else it would be bypassed the manual methods
            If AttributeMethods.HasAttribute(Of WorkflowTagAttribute)(item) AndAlso
                    AttributeMethods.HasAttribute(Of FieldExtractorSupportedAttribute)(item) Then
                systemRet.Add(item)
            End If
        Next
        Return systemRet
    End Function
    ''' <summary>
    ''' Gets list of supported systems fields for certain usage
    ''' </summary>
    ''' <param name="currentTableId">TableId for worklow usage</param>
    ''' <param name="isIECondition">to support full list for post processor, field extractor and classification</param>
    ''' <param name="isTag">to support full list for post processor, field extractor and classification</param>
    ''' <returns>List of GartaniaBuiltInField</returns>
    Public Shared Function FillSystemFields(currentTableId As TableId, isIECondition As Boolean, isTag As Boolean) As List(Of GartaniaBuiltInField)
        Dim systemList As New List(Of GartaniaBuiltInField)
        ' DocumentArchivePage, User, None and any unlisted TableId fall through and return an
        ' empty list.
        Select Case currentTableId
            Case TableId.DocumentPage
                FillSystemFieldsFromEnum(systemList, GartaniaBuiltInField.PageFieldsBegin,
                                         GartaniaBuiltInField.PageFieldsEnd,
                                         isIECondition, isTag)
                'Page Recognized From
                AppendSystemField(systemList, GartaniaBuiltInField.SystemFieldPageRecognizedFrom, isIECondition, isTag)
            Case TableId.Document
                FillSystemFieldsFromEnum(systemList, GartaniaBuiltInField.DocumentBegin,
                                         GartaniaBuiltInField.DocumentEnd,
                                         isIECondition, isTag)
                'Page Recognized From
                AppendSystemField(systemList, GartaniaBuiltInField.SystemFieldPageRecognizedFrom, isIECondition, isTag)
            Case TableId.VirtualDocument
                FillSystemFieldsFromEnum(systemList, GartaniaBuiltInField.VirtualDocumentBegin,
                                         GartaniaBuiltInField.VirtualDocumentEnd,
                                         isIECondition, isTag)
                'Page Recognized From
                AppendSystemField(systemList, GartaniaBuiltInField.SystemFieldPageRecognizedFrom, isIECondition, isTag)
            Case TableId.DocumentArchive
                FillSystemFieldsFromEnum(systemList, GartaniaBuiltInField.DocumentArchiveBegin,
                                         GartaniaBuiltInField.DocumentArchiveEnd,
                                         isIECondition, isTag)
            Case TableId.DocumentCollection
                FillSystemFieldsFromEnum(systemList, GartaniaBuiltInField.DocumentCollectionBegin,
                                         GartaniaBuiltInField.DocumentCollectionEnd,
                                         isIECondition, isTag)
                'Page Recognized From
                AppendSystemField(systemList, GartaniaBuiltInField.SystemFieldPageRecognizedFrom, isIECondition, isTag)
            Case TableId.DocumentArchiveCollection
                ' This table takes the general system field range, not a table-specific one.
                FillSystemFieldsFromEnum(systemList, GartaniaBuiltInField.SystemFieldsBegin,
                                         GartaniaBuiltInField.SystemFieldsEnd,
                                         isIECondition, isTag)
            Case TableId.DocumentArchiveRegulatedItem
                FillSystemFieldsFromEnum(systemList, GartaniaBuiltInField.DocumentArchiveRegulatedItemBegin,
                                         GartaniaBuiltInField.DocumentArchiveRegulatedItemEnd,
                                         isIECondition, isTag)
            Case TableId.CaseDocument
                FillSystemFieldsFromEnum(systemList, GartaniaBuiltInField.CaseDocumentBegin,
                                         GartaniaBuiltInField.CaseDocumentEnd,
                                         isIECondition, isTag)
                'Page Recognized From
                AppendSystemField(systemList, GartaniaBuiltInField.SystemFieldPageRecognizedFrom, isIECondition, isTag)
            Case TableId.DocumentArchivePage
            Case TableId.User
            Case TableId.None
        End Select
        Return systemList
    End Function

    ''' <summary>
    ''' Enumerates the system fields from the enum between a begin and end field. The begin and end fields are their own limits and will not be enumerated.
    ''' </summary>
    ''' <param name="systemList">the list where the system fields shall be appended</param>
    ''' <param name="firstItem">the first item of the range that shall be enumerated (it is its own limit and will not added be enumerated himself)</param>
    ''' <param name="lastItem">the last item of the range that shall be enumerated (it is its own limit and will not added be enumerated himself)</param>
    ''' <param name="isIECondition">indicates if we are in true or false route that we are filtering</param>
    ''' <param name="isTag">indicates if it is for tag or not.</param>
    Private Shared Sub FillSystemFieldsFromEnum(ByRef systemList As List(Of GartaniaBuiltInField), firstItem As GartaniaBuiltInField,
                                                lastItem As GartaniaBuiltInField, isIECondition As Boolean, isTag As Boolean)
        ' ByRef lets a newly created list reach the caller. FillSystemFields always passes its
        ' own list, so there it is never Nothing.
        If systemList Is Nothing Then
            systemList = New List(Of GartaniaBuiltInField)
        End If

        ' Both markers are excluded. With begin at 100 and end at 105 this visits 101 to 104.
        ' If the end is at most one past the begin, nothing is visited.
        For item As GartaniaBuiltInField = CType(CInt(firstItem) + 1, GartaniaBuiltInField) To CType(CInt(lastItem) - 1, GartaniaBuiltInField)
            ' Skips values that fall in the gaps of the numbering between the markers.
            If [Enum].IsDefined(GetType(GartaniaBuiltInField), item) Then
                AppendSystemField(systemList, item, isIECondition, isTag)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Appends a system field to the given system field list. Filter by isIECondition and isTag.
    ''' </summary>
    ''' <param name="systemList">System field list to add the item to.</param>
    ''' <param name="item">the item to add</param>
    ''' <param name="isIECondition">indicates if we are in true or false route that we are filtering</param>
    ''' <param name="isTag">indicates if it is for tag or not.</param>
    Private Shared Sub AppendSystemField(ByRef systemList As List(Of GartaniaBuiltInField), item As GartaniaBuiltInField,
                                                isIECondition As Boolean, isTag As Boolean)
        If systemList Is Nothing Then
            systemList = New List(Of GartaniaBuiltInField)
        End If

        ' Every field must be extractor-supported and not marked as unsupported before either
        ' purpose flag is considered.
        If AttributeMethods.HasAttribute(Of FieldExtractorSupportedAttribute)(item) AndAlso
                Not AttributeMethods.HasAttribute(Of NotSupportedInFieldExtractorAttribute)(item) Then
            ' AndAlso binds tighter than OrElse, so this reads (isIECondition and
            ' WorkflowCondition) or (isTag and WorkflowTag). With both flags False nothing is
            ' ever added.
            If isIECondition AndAlso AttributeMethods.HasAttribute(Of WorkflowConditionAttribute)(item) OrElse
                    isTag AndAlso AttributeMethods.HasAttribute(Of WorkflowTagAttribute)(item) Then
                systemList.Add(item)
            End If
        End If

    End Sub
End Class
