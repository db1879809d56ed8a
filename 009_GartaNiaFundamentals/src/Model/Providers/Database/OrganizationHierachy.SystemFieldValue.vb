' Turns one built-in field identifier into the display string for an organization hierarchy
' object, which may be a document, a file, a file folder or an organizational unit folder. It is a
' single shared function built around one large Select Case on BuiltInField. Inside most cases the
' four object arguments are tested in a fixed order (document, file, file folder, unit folder),
' and the first one that is not Nothing supplies the value, so callers are expected to pass one
' object and leave the others Nothing. Dates are shifted by the summer and winter offsets and
' returned either as OLE Automation numbers or as text in the caller's date and time formats.
' Labels are resolved through Fundamentals.Label, and lists of journal items or parts are joined
' with commas. Any case that does not return, and any unlisted field, ends at the final line,
' which returns an empty string.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Enums.Designer
Imports GartaNia.Workflow.ActivitiesV1.UITypeEditors.Common

Namespace Model.Providers.Database

    Partial Public Class OrganizationHierachy
        Inherits Fundamentals.Model.Providers.OrganizationHierachy

#Region "Methods"

        ''' <summary>
        ''' Returns the value of a specific property in the object.
        ''' </summary>
        Private Shared Function GetSystemFieldValue(ByVal enumItem As BuiltInField, ByVal document As Model.HierachyItems.Organization.Document, ByVal file As Model.HierachyItems.Organization.File, ByVal fileFolder As Model.HierachyItems.Organization.FileFolder, ByVal ouFolder As Model.HierachyItems.Organization.OrganizationalUnitFolder, ByVal localOffsetHoursSummer As Integer, ByVal localOffsetHoursWinter As Integer, ByVal dateFormat As String, ByVal timeFormat As String, ByVal provider As Provider,
                                               ByVal objectCustomFieldsValuesDictionary As Dictionary(Of String, String)) As String

            ' VB Select Case never falls through from one Case to the next, so a branch that ends
            ' without a Return leaves the Select and reaches the final Return String.Empty. That
            ' is why many cases below have no explicit Else.
            Select Case enumItem
                ' Each object kind maps to a fixed node type, and that type is passed through
                ' CorrectedNodeTypeForSorting before its integer value is returned as text. If all
                ' four objects are Nothing, no branch returns and the result is an empty string.
                Case BuiltInField.NodeTypeId
                    'Sortorder comes from Navigator.GetSortKey(ByVal node As Node)
                    If Not document Is Nothing Then
                        Return CInt(NodeTypeExtensions.CorrectedNodeTypeForSorting(Enums.NodeType.DocumentObject)).ToString
                    ElseIf Not file Is Nothing Then
                        Return CInt(NodeTypeExtensions.CorrectedNodeTypeForSorting(Enums.NodeType.FileObject)).ToString
                    ElseIf Not fileFolder Is Nothing Then
                        Return CInt(NodeTypeExtensions.CorrectedNodeTypeForSorting(Enums.NodeType.FileFolder)).ToString
                    ElseIf Not ouFolder Is Nothing Then
                        Return CInt(NodeTypeExtensions.CorrectedNodeTypeForSorting(Enums.NodeType.OrganizationalUnit)).ToString
                    End If

                ' Number and CaseNumber share one value, so a document reports its own Number
                ' under CaseNumber too. Both folder kinds deliberately return an empty string
                ' rather than falling through, which gives the same result by a different path.
                Case BuiltInField.Number, BuiltInField.CaseNumber
                    If Not document Is Nothing Then
                        Return document.Number
                    ElseIf Not file Is Nothing Then
                        Return file.Number
                    ElseIf Not fileFolder Is Nothing Then 'Folders has no case number
                        Return String.Empty
                    ElseIf Not ouFolder Is Nothing Then 'OrganizationalUnitFolder
                        Return String.Empty
                    End If

                ' Title and Name are both the object's DisplayName for all four kinds. Nothing
                ' here substitutes for a null DisplayName, so whatever the object holds is
                ' returned as is.
                Case BuiltInField.Title, BuiltInField.Name
                    If Not document Is Nothing Then
                        Return document.DisplayName
                    ElseIf Not file Is Nothing Then
                        Return file.DisplayName
                    ElseIf Not fileFolder Is Nothing Then
                        Return fileFolder.DisplayName
                    ElseIf Not ouFolder Is Nothing Then
                        Return ouFolder.DisplayName
                    End If

                ' Created is returned as an OLE Automation date number rendered with the current
                ' culture, not as formatted text. This keeps the value numeric so it can be sorted
                ' or formatted by the caller.
                Case BuiltInField.Created
                    If Not document Is Nothing Then
                        ' As a worked example, if the offset-adjusted value were noon on 1 January
                        ' 1900, ToOADate would give 2.5 and the string would be "2.5", or "2,5"
                        ' under a culture that uses a decimal comma.
                        Return GartaNiaDate.AddLocalOffsetHours(document.Created, localOffsetHoursSummer, localOffsetHoursWinter).ToOADate.ToString
                    ElseIf Not file Is Nothing Then
                        Return GartaNiaDate.AddLocalOffsetHours(file.Created, localOffsetHoursSummer, localOffsetHoursWinter).ToOADate.ToString
                    ElseIf Not fileFolder Is Nothing Then
                        Return GartaNiaDate.AddLocalOffsetHours(fileFolder.Created, localOffsetHoursSummer, localOffsetHoursWinter).ToOADate.ToString
                    ElseIf Not ouFolder Is Nothing Then
                        Return GartaNiaDate.AddLocalOffsetHours(ouFolder.Created, localOffsetHoursSummer, localOffsetHoursWinter).ToOADate.ToString
                    End If

                ' Unlike Created, this case returns readable text: the date part formatted with
                ' dateFormat, a single space, then the time part formatted with timeFormat. Both
                ' parts come from the same offset-adjusted value.
                Case BuiltInField.CreatedDateTime
                    If Not document Is Nothing Then
                        ' Only the document branch passes a culture explicitly, and it passes
                        ' CurrentCulture. Date.ToString(format) without a provider also uses the
                        ' current culture, so all four branches format the date the same way.
                        Dim culture As System.Globalization.CultureInfo = System.Globalization.CultureInfo.CurrentCulture
                        Dim createdDate As Date = GartaNiaDate.AddLocalOffsetHours(document.Created, localOffsetHoursSummer, localOffsetHoursWinter)
                        Return createdDate.ToString(dateFormat, culture) & " " & createdDate.ToString(timeFormat)
                    ElseIf Not file Is Nothing Then
                        Dim createdDate As Date = GartaNiaDate.AddLocalOffsetHours(file.Created, localOffsetHoursSummer, localOffsetHoursWinter)
                        Return createdDate.ToString(dateFormat) & " " & createdDate.ToString(timeFormat)
                    ElseIf Not fileFolder Is Nothing Then
                        Dim createdDate As Date = GartaNiaDate.AddLocalOffsetHours(fileFolder.Created, localOffsetHoursSummer, localOffsetHoursWinter)
                        Return createdDate.ToString(dateFormat) & " " & createdDate.ToString(timeFormat)
                    ElseIf Not ouFolder Is Nothing Then
                        Dim createdDate As Date = GartaNiaDate.AddLocalOffsetHours(ouFolder.Created, localOffsetHoursSummer, localOffsetHoursWinter)
                        Return createdDate.ToString(dateFormat) & " " & createdDate.ToString(timeFormat)
                    End If

                ' A check-out date exists only for documents. Every other object kind returns an
                ' empty string, and so does a document whose CheckOutDate is judged empty by
                ' IsEmptyDate.
                Case BuiltInField.CheckOutDate
                    If Not document Is Nothing Then
                        If Not Fundamentals.Functions.DateTime.IsEmptyDate(document.CheckOutDate) Then
                            ' The check-out date is offset-adjusted before conversion, so it lines
                            ' up with the Created and LastEdited values.
                            Return GartaNiaDate.AddLocalOffsetHours(document.CheckOutDate, localOffsetHoursSummer, localOffsetHoursWinter).ToOADate().ToString
                        Else
                            Return String.Empty
                        End If
                    ElseIf Not file Is Nothing Then
                        Return String.Empty
                    ElseIf Not fileFolder Is Nothing Then
                        Return String.Empty
                    ElseIf Not ouFolder Is Nothing Then
                        Return String.Empty
                    End If

                ' DateTaken is read only when IsDateTakenDateFilled is true and the nullable value
                ' passes IsEmptyDate, which guards the .Value access. Unlike Created, this value
                ' is converted to an OA date without the local offset hours. Non-document objects
                ' reach the final empty return.
                Case BuiltInField.DateTaken
                    If Not document Is Nothing Then
                        If document.IsDateTakenDateFilled Then
                            If Not Fundamentals.Functions.DateTime.IsEmptyDate(document.DateTaken.Value) Then
                                Return document.DateTaken.Value.ToOADate.ToString
                            Else
                                Return String.Empty
                            End If
                        Else
                            Return String.Empty
                        End If

                    End If

                ' CreatedBy and CreatedByName both yield the stored creator name, with no lookup
                ' done here.
                Case BuiltInField.CreatedBy, BuiltInField.CreatedByName


                    If Not document Is Nothing Then
                        Return document.CreatedBy_Name
                    ElseIf Not file Is Nothing Then
                        Return file.CreatedBy_Name
                    ElseIf Not fileFolder Is Nothing Then
                        Return fileFolder.CreatedBy_Name
                    ElseIf Not ouFolder Is Nothing Then
                        Return ouFolder.CreatedBy_Name
                    End If

                ' This case mirrors Created but reads LastEdited, and it applies the same offset
                ' adjustment and OA-date conversion.
                Case BuiltInField.LastEdited
                    If Not document Is Nothing Then
                        Return GartaNiaDate.AddLocalOffsetHours(document.LastEdited, localOffsetHoursSummer, localOffsetHoursWinter).ToOADate.ToString
                    ElseIf Not file Is Nothing Then
                        Return GartaNiaDate.AddLocalOffsetHours(file.LastEdited, localOffsetHoursSummer, localOffsetHoursWinter).ToOADate.ToString
                    ElseIf Not fileFolder Is Nothing Then
                        Return GartaNiaDate.AddLocalOffsetHours(fileFolder.LastEdited, localOffsetHoursSummer, localOffsetHoursWinter).ToOADate.ToString
                    ElseIf Not ouFolder Is Nothing Then
                        Return GartaNiaDate.AddLocalOffsetHours(ouFolder.LastEdited, localOffsetHoursSummer, localOffsetHoursWinter).ToOADate.ToString
                    End If

                ' This is the text form of LastEdited, built as dateFormat text, a space, then
                ' timeFormat text. No culture argument is passed, so the current culture applies.
                Case BuiltInField.LastEditedDateTime
                    If Not document Is Nothing Then
                        Dim lastEditedDate As Date = GartaNiaDate.AddLocalOffsetHours(document.LastEdited, localOffsetHoursSummer, localOffsetHoursWinter)
                        Return lastEditedDate.ToString(dateFormat) & " " & lastEditedDate.ToString(timeFormat)
                    ElseIf Not file Is Nothing Then
                        Dim lastEditedDate As Date = GartaNiaDate.AddLocalOffsetHours(file.LastEdited, localOffsetHoursSummer, localOffsetHoursWinter)
                        Return lastEditedDate.ToString(dateFormat) & " " & lastEditedDate.ToString(timeFormat)
                    ElseIf Not fileFolder Is Nothing Then
                        Dim lastEditedDate As Date = GartaNiaDate.AddLocalOffsetHours(fileFolder.LastEdited, localOffsetHoursSummer, localOffsetHoursWinter)
                        Return lastEditedDate.ToString(dateFormat) & " " & lastEditedDate.ToString(timeFormat)
                    ElseIf Not ouFolder Is Nothing Then
                        Dim lastEditedDate As Date = GartaNiaDate.AddLocalOffsetHours(ouFolder.LastEdited, localOffsetHoursSummer, localOffsetHoursWinter)
                        Return lastEditedDate.ToString(dateFormat) & " " & lastEditedDate.ToString(timeFormat)
                    End If

                ' LastEditedBy and LastEditedByName both return the stored editor name for any of
                ' the four kinds.
                Case BuiltInField.LastEditedBy, BuiltInField.LastEditedByName
                    If Not document Is Nothing Then
                        Return document.LastEditedBy_Name
                    ElseIf Not file Is Nothing Then
                        Return file.LastEditedBy_Name
                    ElseIf Not fileFolder Is Nothing Then
                        Return fileFolder.LastEditedBy_Name
                    ElseIf Not ouFolder Is Nothing Then
                        Return ouFolder.LastEditedBy_Name
                    End If

                ' Journal and Classification list the display names of the journal items. Folders
                ' hit the Else and get an empty string. A document or file with no Details, or
                ' with a Nothing item list, falls through to the final empty return.
                Case BuiltInField.Journal, BuiltInField.Classification
                    If Not document Is Nothing Then
                        If Not document.Details Is Nothing Then
                            If Not document.Details.JournalItems(True) Is Nothing Then
                                Dim labels As String = String.Empty
                                ' JournalItems(True) is called once for the Nothing check and
                                ' again for the loop. Each item appends its name and ", ", so
                                ' items "A" and "B" build "A, B, ".
                                For Each item In document.Details.JournalItems(True)
                                    labels &= item.DisplayName & ", "
                                Next
                                ' Trim with ", " removes every leading and trailing comma and
                                ' space, so "A, B, " becomes "A, B". A display name that itself
                                ' ends in a comma or space at the end of the list loses those
                                ' characters too.
                                Return labels.Trim(", ".ToCharArray)
                            End If
                        End If
                    ElseIf Not file Is Nothing Then
                        If Not file.Details Is Nothing Then
                            If Not file.Details.JournalItems(True) Is Nothing Then
                                Dim labels As String = String.Empty
                                For Each item In file.Details.JournalItems(True)
                                    labels &= item.DisplayName & ", "
                                Next
                                Return labels.Trim(", ".ToCharArray)
                            End If
                        End If
                    Else
                        Return String.Empty
                    End If

                ' CorrespondentPart and RecipientPart first look for a value already present in
                ' the object's custom field dictionary, so the caller's stored value takes
                ' precedence over anything computed from the parts.
                Case BuiltInField.CorrespondentPart, BuiltInField.RecipientPart
                    'Care has to be taken to avoid the gui jumping back to 1. Part if pressed on e.g. Both instead og vice verca.
                    If Not objectCustomFieldsValuesDictionary Is Nothing AndAlso objectCustomFieldsValuesDictionary.ContainsKey(enumItem.ToString.ToLower) Then
                        Return objectCustomFieldsValuesDictionary.Item(enumItem.ToString.ToLower)
                    End If

                    If Not document Is Nothing Then
                        If Not document.Details Is Nothing Then
                            ' The Nothing check calls Parts(True, False, False), but the loop
                            ' iterates Parts(False, False, False). The two calls can return
                            ' different lists, and only the second one decides what is listed.
                            If Not document.Details.Parts(True, False, False) Is Nothing Then
                                Dim labels As String = String.Empty
                                Dim partTypeName As String = String.Empty
                                ' Each part is rendered as its display name followed by a
                                ' localized type label in parentheses. For example, a company
                                ' called Acme and a person called Lee give "Acme (Company label),
                                ' Lee (Person label)" before trimming.
                                For Each part In document.Details.Parts(False, False, False)
                                    ' partTypeName is set only when the table matches one of the
                                    ' four ids and is not reset per part. A part from any other
                                    ' table therefore reuses the label of the previous part, or an
                                    ' empty label if it comes first.
                                    If part.PartTableId = TableId.Companies Then
                                        ' In the document branch the labels are fetched without
                                        ' the provider argument, while the file branch below
                                        ' passes provider.
                                        partTypeName = Fundamentals.Label.GetLabel("@AddressBook_Company")
                                    ElseIf part.PartTableId = TableId.Contacts Then
                                        partTypeName = Fundamentals.Label.GetLabel("@General_Person")
                                    ElseIf part.PartTableId = TableId.Users Then
                                        partTypeName = Fundamentals.Label.GetLabel("@General_User")
                                    ElseIf part.PartTableId = TableId.Groups Then
                                        partTypeName = Fundamentals.Label.GetLabel("@general_group")
                                    End If
                                    labels &= part.DisplayName & " (" & partTypeName & "), "
                                Next
                                Return labels.Trim(", ".ToCharArray)
                            End If
                        End If
                    ElseIf Not file Is Nothing Then
                        If Not file.Details Is Nothing Then
                            ' The file branch follows the same pattern with the one-argument Parts
                            ' overload. It checks Parts(True) but iterates Parts(False).
                            If Not file.Details.Parts(True) Is Nothing Then
                                Dim labels As String = String.Empty
                                Dim partTypeName As String = String.Empty
                                ' As in the document branch, partTypeName carries over between
                                ' iterations when a part's table is not one of the four listed.
                                For Each part In file.Details.Parts(False)
                                    If part.PartTableId = TableId.Companies Then
                                        partTypeName = Fundamentals.Label.GetLabel("@AddressBook_Company", provider)
                                    ElseIf part.PartTableId = TableId.Contacts Then
                                        partTypeName = Fundamentals.Label.GetLabel("@General_Person", provider)
                                    ElseIf part.PartTableId = TableId.Users Then
                                        partTypeName = Fundamentals.Label.GetLabel("@General_User", provider)
                                    ElseIf part.PartTableId = TableId.Groups Then
                                        partTypeName = Fundamentals.Label.GetLabel("@general_group", provider)
                                    End If
                                    labels &= part.DisplayName & " (" & partTypeName & "), "
                                Next
                                Return labels.Trim(", ".ToCharArray)
                            End If
                        End If
                    Else
                        Return String.Empty
                    End If

                ' Status is translated by passing the raw status value to GetLabel as a label key.
                ' Any exception during the lookup yields an empty string instead of propagating,
                ' and folders get an empty string.
                Case BuiltInField.Status
                    If Not document Is Nothing Then
                        Try
                            Return Fundamentals.Label.GetLabel(document.Status, provider)
                        Catch ex As Exception
                            Return String.Empty
                        End Try
                    ElseIf Not file Is Nothing Then
                        Try
                            Return Fundamentals.Label.GetLabel(file.Status, provider)
                        Catch ex As Exception
                            Return String.Empty
                        End Try
                    Else
                        Return String.Empty 'Is nessary in order to show nothing instead of status values
                    End If

                ' StatusCode runs exactly the same lookup as Status, so it returns the translated
                ' label and not a raw code.
                Case BuiltInField.StatusCode
                    If Not document Is Nothing Then
                        Try
                            Return Fundamentals.Label.GetLabel(document.Status, provider)
                        Catch ex As Exception
                            Return String.Empty
                        End Try
                    ElseIf Not file Is Nothing Then
                        Try
                            Return Fundamentals.Label.GetLabel(file.Status, provider)
                        Catch ex As Exception
                            Return String.Empty
                        End Try
                    Else
                        Return String.Empty 'Is nessary in order to show nothing instead of status values
                    End If

                ' Description and Summary map to Description for documents and both folder kinds,
                ' but to Summary for files. An empty or null text falls through to the final empty
                ' return.
                Case BuiltInField.Description, BuiltInField.Summary
                    If Not document Is Nothing Then
                        If String.IsNullOrEmpty(document.Description) = False Then
                            ' Each CRLF pair becomes a space, and one pass then collapses double
                            ' spaces. "a" CRLF CRLF "b" becomes "a  b" and then "a b", but a run
                            ' of three spaces only shrinks to two. A lone line feed without a
                            ' carriage return is left untouched.
                            Return document.Description.Replace(ControlChars.NewLine, " ").Replace("  ", " ") 'Orginal text can not be fethced ib getproperty
                        End If
                    ElseIf Not file Is Nothing Then
                        If String.IsNullOrEmpty(file.Summary) = False Then
                            Return file.Summary.Replace(ControlChars.NewLine, " ").Replace("  ", " ")
                        End If
                    ElseIf Not fileFolder Is Nothing Then
                        If String.IsNullOrEmpty(fileFolder.Description) = False Then
                            Return fileFolder.Description.Replace(ControlChars.NewLine, " ").Replace("  ", " ")
                        End If
                    ElseIf Not ouFolder Is Nothing Then
                        If String.IsNullOrEmpty(ouFolder.Description) = False Then
                            Return ouFolder.Description.Replace(ControlChars.NewLine, " ").Replace("  ", " ")
                        End If
                    End If

                ' The type name is run through GetLabel, so it can be a label key. Folders have no
                ' type name here and end at the final empty return.
                Case BuiltInField.TypeName
                    If Not document Is Nothing Then
                        Return Fundamentals.Label.GetLabel(document.TypeName, provider)
                    ElseIf Not file Is Nothing Then
                        Return Fundamentals.Label.GetLabel(file.TypeName, provider)
                    End If

                ' The version is built as "Major.Minor" from the two integers, so major 2 and
                ' minor 0 give "2.0". Anything other than a document returns an empty string.
                Case BuiltInField.Version, BuiltInField.DocumentVersion
                    If Not document Is Nothing Then
                        Return String.Concat(document.MajorVersion.ToString, ".", document.MinorVersion.ToString)
                    Else
                        Return String.Empty
                    End If

                ' CaseTypeName is the file's translated TypeName. Every other kind, documents
                ' included, reaches the final empty return.
                Case BuiltInField.CaseTypeName
                    If Not file Is Nothing Then
                        Return Fundamentals.Label.GetLabel(file.TypeName, provider)
                    End If

                ' DocumentTitle is DisplayName restricted to documents, unlike Title, which also
                ' covers files and folders.
                Case BuiltInField.DocumentTitle
                    If Not document Is Nothing Then
                        Return document.DisplayName
                    Else
                        Return String.Empty
                    End If

                ' The yes and no answers are localized labels rather than Boolean text.
                ' Non-documents return an empty string, which is neither answer.
                Case BuiltInField.HasAttachment
                    If Not document Is Nothing Then
                        If document.HasAttachment Then
                            Return Fundamentals.Label.GetLabel("@general_yes", provider)
                        Else
                            Return Fundamentals.Label.GetLabel("@general_no", provider)
                        End If
                    Else
                        Return String.Empty
                    End If

                ' Numeration returns the same document Number as the Number case, but only for
                ' documents.
                Case BuiltInField.Numeration
                    If Not document Is Nothing Then
                        Return document.Number
                    Else
                        Return String.Empty
                    End If

                ' A document without Details exits the Select without a Return and ends at the
                ' final empty string. The Else branch covers only the case where no document was
                ' passed.
                Case BuiltInField.DocumentStore
                    If Not document Is Nothing Then
                        If Not document.Details Is Nothing Then
                            Return document.Details.DocumentStoreName
                        End If
                    Else
                        Return String.Empty
                    End If

                Case BuiltInField.DocumentTypeName
                    If Not document Is Nothing Then
                        Return Fundamentals.Label.GetLabel(document.DocumentTypeName, provider)
                    Else
                        Return String.Empty
                    End If

                ' Each missing link in the chain document, Details, Template leads to the shared
                ' Return String.Empty after the nested Ifs.
                Case BuiltInField.Template
                    If Not document Is Nothing Then
                        If Not document.Details Is Nothing Then
                            If Not document.Details.Template Is Nothing Then
                                Return document.Details.Template.Title
                            End If
                        End If
                    End If
                    Return String.Empty

                ' The template's Number is returned under this field, and it uses the same
                ' null-guard chain as Template.
                Case BuiltInField.PartTemplateId
                    If Not document Is Nothing Then
                        If Not document.Details Is Nothing Then
                            If Not document.Details.Template Is Nothing Then
                                Return document.Details.Template.Number
                            End If
                        End If
                    End If
                    Return String.Empty

                ' TemplateVersion is treated as a label key and translated through GetLabel.
                Case BuiltInField.TemplateVersion
                    If Not document Is Nothing Then
                        Return Fundamentals.Label.GetLabel(document.TemplateVersion, provider)
                    Else
                        Return String.Empty
                    End If

                ' A size is reported only for the four listed document types. Any other document
                ' type returns an empty string, as the existing comment notes.
                Case BuiltInField.Size
                    If Not document Is Nothing Then
                        If (document.DocumentType <> Enums.DocumentType.InAndOutgoingDocument AndAlso document.DocumentType <> Enums.DocumentType.OtherDocument AndAlso document.DocumentType <> Enums.DocumentType.WorkingDocument AndAlso document.DocumentType <> Enums.DocumentType.MailComposeDocument) Then
                            'Return Object is not ment to return filesize
                            Return String.Empty
                        Else
                            ' A document still at version 0.0 with a non-zero CheckedOutToId shows
                            ' no size; any other combination shows FileSize as plain integer text.
                            If (document.MajorVersion = 0 AndAlso document.MinorVersion = 0 AndAlso document.CheckedOutToId <> 0) Then
                                Return String.Empty
                            Else
                                Return document.FileSize.ToString
                            End If
                        End If
                    Else
                        Return String.Empty
                    End If

                ' If() substitutes an empty string for a null Description before the line-break
                ' cleanup, so a null never reaches Replace. A document with no description yields
                ' "".
                Case BuiltInField.CommentAndSubject
                    If Not document Is Nothing Then
                        Return If(document.Description, String.Empty).Replace(ControlChars.NewLine, " ").Replace("  ", " ")
                    Else
                        Return String.Empty
                    End If


                ' Reading CheckedOutTo is wrapped in Try, and any exception gives an empty string.
                ' A null CheckedOutTo skips the Return and ends at the final empty return.
                Case BuiltInField.WorkingByUserName
                    If Not document Is Nothing Then
                        Try
                            If Not document.CheckedOutTo Is Nothing Then
                                Return document.CheckedOutTo.DisplayName
                            End If
                        Catch ex As Exception
                            Return String.Empty
                        End Try
                    Else
                        Return String.Empty
                    End If

                ' Despite its name, this returns the document's offset-adjusted Created value as
                ' an OA date, identical to the Created case but limited to documents.
                Case BuiltInField.WorkingByCreatedDateTime
                    If Not document Is Nothing Then
                        Return GartaNiaDate.AddLocalOffsetHours(document.Created, localOffsetHoursSummer, localOffsetHoursWinter).ToOADate.ToString
                    Else
                        Return String.Empty
                    End If

                ' This returns the document creator name, the same value as CreatedBy, but limited
                ' to documents.
                Case BuiltInField.WorkingByCreatedName
                    If Not document Is Nothing Then
                        Return document.CreatedBy_Name
                    Else
                        Return String.Empty
                    End If

                ' Both conditions are complete AndAlso chains, so a document with no Details or no
                ' NearestOUName does not stop the search. Control goes on to test the file before
                ' giving up with an empty string.
                Case BuiltInField.NearestOrgunitName
                    If Not document Is Nothing AndAlso Not document.Details Is Nothing AndAlso Not document.Details.NearestOUName Is Nothing Then
                        Return document.Details.NearestOUName
                    ElseIf Not file Is Nothing AndAlso Not file.Details Is Nothing AndAlso Not file.Details.NearestOUName Is Nothing Then
                        Return file.Details.NearestOUName
                    Else
                        Return String.Empty
                    End If

                ' This returns the document's LastEdited as an offset-adjusted OA date, the same
                ' as LastEdited but for documents only.
                Case BuiltInField.WorkingByLastEditedDateTime
                    If Not document Is Nothing Then
                        Return GartaNiaDate.AddLocalOffsetHours(document.LastEdited, localOffsetHoursSummer, localOffsetHoursWinter).ToOADate.ToString
                    Else
                        Return String.Empty
                    End If

                ' Here the file folder is tested before the file, unlike most other cases. If both
                ' are passed, the folder's FileNumber wins over the file's ParentFileNumber.
                Case BuiltInField.ParentFileNumber, BuiltInField.DocumentProjectNumber
                    If Not document Is Nothing Then
                        Return document.DocumentProjectNumber
                    ElseIf Not fileFolder Is Nothing Then
                        Return fileFolder.FileNumber
                    ElseIf Not file Is Nothing Then
                        Return file.ParentFileNumber
                    Else
                        Return String.Empty
                    End If

                ' The title counterpart of the previous case uses the same order: document, then
                ' file folder, then file.
                Case BuiltInField.ParentFileTitle, BuiltInField.DocumentProjectTitle
                    If Not document Is Nothing Then
                        Return document.DocumentProjectTitle
                    ElseIf Not fileFolder Is Nothing Then
                        Return fileFolder.FileTitle
                    ElseIf Not file Is Nothing Then
                        Return file.ParentFileTitle
                    Else
                        Return String.Empty
                    End If

                ' This is the same comma-joined journal listing as the Journal case, restricted to
                ' documents, with every miss leading to the empty return after the If block.
                Case BuiltInField.RecordCategoryFunctionText
                    If Not document Is Nothing Then
                        If Not document.Details Is Nothing Then
                            If Not document.Details.JournalItems(True) Is Nothing Then
                                Dim labels As String = String.Empty
                                For Each item In document.Details.JournalItems(True)
                                    labels &= item.DisplayName & ", "
                                Next
                                Return labels.Trim(", ".ToCharArray)
                            End If
                        End If
                    End If
                    Return String.Empty

                ' StatusText gives the same translated document status as Status but ignores
                ' files, returning an empty string for them.
                Case BuiltInField.StatusText
                    If Not document Is Nothing Then
                        Try
                            Return Fundamentals.Label.GetLabel(document.Status, provider)
                        Catch ex As Exception
                            Return String.Empty
                        End Try

                    Else
                        Return String.Empty
                    End If

                ' Unlike CorrespondentPart, this case does not consult the custom field
                ' dictionary, and it checks and iterates the same Parts(False, False, False) call.
                Case BuiltInField.RecipientText
                    If Not document Is Nothing Then
                        If Not document.Details Is Nothing Then
                            If Not document.Details.Parts(False, False, False) Is Nothing Then
                                Dim labels As String = String.Empty
                                Dim partTypeName As String = String.Empty
                                For Each part In document.Details.Parts(False, False, False)
                                    ' Resetting per part means a part whose table is not listed
                                    ' gets an empty label instead of the previous one. Groups are
                                    ' not listed, so a group called Team is rendered as "Team ()".
                                    partTypeName = String.Empty
                                    If part.PartTableId = TableId.Companies Then
                                        partTypeName = Fundamentals.Label.GetLabel("@AddressBook_Company", provider)
                                    ElseIf part.PartTableId = TableId.Contacts Then
                                        partTypeName = Fundamentals.Label.GetLabel("@General_Person", provider)
                                    ElseIf part.PartTableId = TableId.Users Then
                                        partTypeName = Fundamentals.Label.GetLabel("@General_User", provider)
                                    End If
                                    labels &= part.DisplayName & " (" & partTypeName & "), "
                                Next
                                Return labels.Trim(", ".ToCharArray)
                            End If
                        End If
                    End If
                    Return String.Empty

                ' An unset published date is represented by DateTime.MinValue. In that case, and
                ' for any non-document, the result is an empty string rather than the OA number of
                ' the minimum date.
                Case BuiltInField.PublishedDate
                    If Not document Is Nothing Then
                        If Not document.Published.Equals(DateTime.MinValue) Then
                            Return GartaNiaDate.AddLocalOffsetHours(document.Published, localOffsetHoursSummer, localOffsetHoursWinter).ToOADate.ToString
                        End If
                    End If

                    Return String.Empty

                ' This is the text form of the published date, using dateFormat, a space, and
                ' timeFormat, guarded by the same MinValue check.
                Case BuiltInField.PublishedDateTime
                    If Not document Is Nothing Then
                        If Not document.Published.Equals(DateTime.MinValue) Then
                            Dim publishedDate As Date = GartaNiaDate.AddLocalOffsetHours(document.Published, localOffsetHoursSummer, localOffsetHoursWinter)
                            Return publishedDate.ToString(dateFormat) & " " & publishedDate.ToString(timeFormat)
                        End If
                    End If

                    Return String.Empty

                ' Both field ids give the publisher name for documents only; every other kind gets
                ' an empty string.
                Case BuiltInField.PublishedBy, BuiltInField.PublishedByName
                    If Not document Is Nothing Then
                        Return document.PublishedBy_Name
                    End If

                    Return String.Empty

                ' The cases from here to NumberOfDocuments read only the file argument. A document
                ' or folder passed alone yields an empty string.
                Case BuiltInField.CaseTitle
                    If Not file Is Nothing Then
                        Return file.DisplayName
                    Else
                        Return String.Empty
                    End If

                ' ContactNumber returns the file's Number, the same value the Number case returns
                ' for files.
                Case BuiltInField.ContactNumber

                    If Not file Is Nothing Then
                        Return file.Number
                    Else
                        Return String.Empty
                    End If

                ' This repeats the Created conversion for files only.
                Case BuiltInField.CaseCreated
                    If Not file Is Nothing Then
                        Return GartaNiaDate.AddLocalOffsetHours(file.Created, localOffsetHoursSummer, localOffsetHoursWinter).ToOADate.ToString
                    Else
                        Return String.Empty
                    End If

                Case BuiltInField.CasesCreatedBy
                    If Not file Is Nothing Then
                        Return file.CreatedBy_Name
                    Else
                        Return String.Empty
                    End If

                ' CaseModified is the file's offset-adjusted LastEdited as an OA date number.
                Case BuiltInField.CaseModified
                    If Not file Is Nothing Then
                        Return GartaNiaDate.AddLocalOffsetHours(file.LastEdited, localOffsetHoursSummer, localOffsetHoursWinter).ToOADate.ToString
                    Else
                        Return String.Empty
                    End If


                Case BuiltInField.CaseEditedBy
                    If Not file Is Nothing Then
                        Return file.LastEditedBy_Name
                    Else
                        Return String.Empty
                    End If

                ' The document count comes from the file's Details as plain integer text, and a
                ' file without Details gives an empty string.
                Case BuiltInField.NumberOfDocuments
                    If Not file Is Nothing Then
                        If Not file.Details Is Nothing Then
                            Return file.Details.DocumentCount.ToString
                        End If
                    End If
                    Return String.Empty

                ' This is the translated file status, with any label lookup exception turned into
                ' an empty string, matching the file branch of Status.
                Case BuiltInField.CaseStatus
                    If Not file Is Nothing Then
                        Try
                            Return Fundamentals.Label.GetLabel(file.Status, provider)
                        Catch ex As Exception
                            Return String.Empty
                        End Try
                    Else
                        Return String.Empty
                    End If

                ' A null Summary is replaced by "" before CRLFs are turned into spaces and double
                ' spaces are collapsed once.
                Case BuiltInField.CaseDescription
                    If Not file Is Nothing Then
                        Return If(file.Summary, String.Empty).Replace(ControlChars.NewLine, " ").Replace("  ", " ")
                    Else
                        Return String.Empty
                    End If

                ' This is the journal item list for files only. A file without Details or items
                ' ends at the final empty return, and a missing file hits the Else.
                Case BuiltInField.RecordCategoryFunctionTitleText
                    If Not file Is Nothing Then
                        If Not file.Details Is Nothing Then
                            If Not file.Details.JournalItems(True) Is Nothing Then
                                Dim labels As String = String.Empty
                                For Each item In file.Details.JournalItems(True)
                                    labels &= item.DisplayName & ", "
                                Next
                                Return labels.Trim(", ".ToCharArray)
                            End If
                        End If
                    Else
                        Return String.Empty
                    End If


                ' This works like RecipientText but for files. It resets the type label per part
                ' and does not list groups, so group parts show empty parentheses.
                Case BuiltInField.Recipient
                    If Not file Is Nothing Then
                        If Not file.Details Is Nothing Then
                            If Not file.Details.Parts(False) Is Nothing Then
                                Dim labels As String = String.Empty
                                Dim partTypeName As String = String.Empty
                                For Each part In file.Details.Parts(False)
                                    partTypeName = String.Empty
                                    If part.PartTableId = TableId.Companies Then
                                        partTypeName = Fundamentals.Label.GetLabel("@AddressBook_Company", provider)
                                    ElseIf part.PartTableId = TableId.Contacts Then
                                        partTypeName = Fundamentals.Label.GetLabel("@General_Person", provider)
                                    ElseIf part.PartTableId = TableId.Users Then
                                        partTypeName = Fundamentals.Label.GetLabel("@General_User", provider)
                                    End If
                                    labels &= part.DisplayName & " (" & partTypeName & "), "
                                Next
                                Return labels.Trim(", ".ToCharArray)
                            End If
                        End If
                    End If
                    Return String.Empty

                ' Both the id and the name field return the translated Name of the loaded
                ' discarding code, not its numeric id.
                Case BuiltInField.AutomaticDiscardingCodeId, BuiltInField.AutomaticDiscardingCodeName

                    If Not file Is Nothing Then
                        If Not file.Details Is Nothing Then
                            ' The file branch looks up the code from
                            ' Details.AutomaticDiscardingCodeId without checking that the id is
                            ' positive. When LoadById returns Nothing, Exit Select jumps straight
                            ' to the final empty return.
                            Dim c As Model.AutomaticDiscardingCode = Model.AutomaticDiscardingCode.LoadById(provider, file.Details.AutomaticDiscardingCodeId)
                            If c Is Nothing Then Exit Select
                            Return Fundamentals.Label.GetLabel(c.Name, provider)
                        End If
                    ElseIf Not fileFolder Is Nothing Then
                        If fileFolder.AutomaticDiscardingCodeId > 0 Then
                            ' For folders the code id comes from the folder itself, not from
                            ' details. A folder without a code falls through to the empty
                            ' string at the end.
                            Dim c As Model.AutomaticDiscardingCode = Model.AutomaticDiscardingCode.LoadById(provider, fileFolder.AutomaticDiscardingCodeId)
                            If c Is Nothing Then Exit Select
                            Return Fundamentals.Label.GetLabel(c.Name, provider)
                        End If
                    Else
                        Return String.Empty
                    End If

                ' FinishDate counts as set only when its date part has a positive tick count, and
                ' only DateTime.MinValue's day (1 January 0001) has zero ticks. The raw FinishDate
                ' is converted without the offset hours used for Created.
                Case BuiltInField.FinishDate
                    If Not file Is Nothing Then
                        If Not file.Details Is Nothing Then
                            If file.Details.FinishDate.Date.Ticks > 0 Then
                                Return file.Details.FinishDate.ToOADate().ToString
                            Else
                                Return String.Empty
                            End If
                        End If
                    End If

                    Return String.Empty

                Case BuiltInField.ClassificationDate
                    If Not file Is Nothing Then
                        If Not file.Details Is Nothing Then
                            ' The journal date uses the same zero-tick test. Any time on 1 January
                            ' 0001 is treated as unset and yields an empty string.
                            If file.Details.JournalDate.Date.Ticks > 0 Then
                                Return file.Details.JournalDate.ToOADate().ToString
                            Else
                                Return String.Empty
                            End If
                        End If
                    End If

                    Return String.Empty

                ' The text form uses the FinishDate_LocalTime property for both the date and the
                ' time part, rather than applying the offset parameters here.
                Case BuiltInField.FinishDateTime
                    If Not file Is Nothing Then
                        If Not file.Details Is Nothing Then
                            If file.Details.FinishDate.Date.Ticks > 0 Then
                                Return file.Details.FinishDate_LocalTime.ToString(dateFormat) & " " & file.Details.FinishDate_LocalTime.ToString(timeFormat)
                            Else
                                Return String.Empty
                            End If
                        End If
                    End If

                    Return String.Empty

                ' This is the text form of the journal date, built from JournalDate_LocalTime and
                ' guarded by the raw JournalDate tick test.
                Case BuiltInField.JournalDateTime
                    If Not file Is Nothing Then
                        If Not file.Details Is Nothing Then
                            If file.Details.JournalDate.Date.Ticks > 0 Then
                                Return file.Details.JournalDate_LocalTime.ToString(dateFormat) & " " & file.Details.JournalDate_LocalTime.ToString(timeFormat)
                            Else
                                Return String.Empty
                            End If
                        End If
                    End If

                    Return String.Empty

                ' The archiving action enum is turned into its display text by EnumValueToString;
                ' folders get an empty string.
                Case BuiltInField.ArchivingAction
                    If Not document Is Nothing Then
                        Return Fundamentals.EnumValueToLabel.EnumValueToString(document.ArchivingAction)
                    ElseIf Not file Is Nothing Then
                        Return Fundamentals.EnumValueToLabel.EnumValueToString(file.ArchivingAction)
                    Else
                        Return String.Empty
                    End If

                ' IsPrivate is answered with the display text of the PublicAccess enum value, not
                ' with a yes or no label.
                Case BuiltInField.IsPrivate
                    If Not document Is Nothing Then
                        Return Fundamentals.EnumValueToLabel.EnumValueToString(document.PublicAccess)
                    ElseIf Not file Is Nothing Then
                        Return Fundamentals.EnumValueToLabel.EnumValueToString(file.PublicAccess)
                    Else
                        Return String.Empty
                    End If

                Case BuiltInField.IdentityValue
                    If Not document Is Nothing Then
                        ' The stored identity value is passed through DecryptData before any
                        ' formatting. For identity types other than 3, the result is returned
                        ' unchanged.
                        Dim decryptValue As String = Fundamentals.Functions.Password.DecryptData(document.IdentityValue)
                        ' For identity type 3, a hyphen is inserted by length. A 12-character
                        ' value "AAAAAAAABBBB" becomes "AAAAAAAA-BBBB", a 10-character value
                        ' "AAAAAABBBB" becomes "AAAAAA-BBBB", and any other length is returned as
                        ' decrypted.
                        If document.IdentityType = 3 AndAlso Not String.IsNullOrEmpty(decryptValue) Then
                            If decryptValue.Length = 12 Then
                                Return decryptValue.Insert(8, "-")
                            ElseIf decryptValue.Length = 10 Then
                                Return decryptValue.Insert(6, "-")
                            Else
                                Return decryptValue
                            End If
                        Else
                            Return decryptValue

                        End If
                    ElseIf Not file Is Nothing Then
                        ' The file branch repeats the same decryption and hyphen placement using
                        ' the file's own IdentityValue and IdentityType.
                        Dim decryptValue As String = Fundamentals.Functions.Password.DecryptData(file.IdentityValue)
                        If file.IdentityType = 3 AndAlso Not String.IsNullOrEmpty(decryptValue) Then
                            If decryptValue.Length = 12 Then
                                Return decryptValue.Insert(8, "-")
                            ElseIf decryptValue.Length = 10 Then
                                Return decryptValue.Insert(6, "-")
                            Else
                                Return decryptValue
                            End If
                        Else
                            Return decryptValue
                        End If
                    Else
                        Return String.Empty
                    End If

                ' A document returns the property as is, and other kinds reach the final empty
                ' return.
                Case BuiltInField.LatestActiveVersionDescription
                    If Not document Is Nothing Then
                        Return document.LatestActiveVersion_Description
                    End If

                Case BuiltInField.DocumentDirectionString
                    If Not document Is Nothing Then
                        Return document.DocumentDirectionToString
                    End If

                ' Each mail list case walks document, Details, DocumentMailList. Any missing link
                ' exits the Select and ends at the final empty string.
                Case BuiltInField.MailListSender
                    If Not document Is Nothing Then
                        If Not document.Details Is Nothing Then
                            If Not document.Details.DocumentMailList Is Nothing Then
                                Return document.Details.DocumentMailList.Sender
                            End If
                        End If
                    End If

                Case BuiltInField.MailListAttention
                    If Not document Is Nothing Then
                        If Not document.Details Is Nothing Then
                            If Not document.Details.DocumentMailList Is Nothing Then
                                Return document.Details.DocumentMailList.AttentionDisplayName
                            End If
                        End If
                    End If
                Case BuiltInField.MailListCopyTo
                    If Not document Is Nothing Then
                        If Not document.Details Is Nothing Then
                            If Not document.Details.DocumentMailList Is Nothing Then
                                ' The copy-to recipients are joined by the mail list object
                                ' itself, using ", " as the separator passed in.
                                Return document.Details.DocumentMailList.CopyToDisplayName(", ")
                            End If
                        End If
                    End If

                Case BuiltInField.MailListDepartmentDisplayName
                    If Not document Is Nothing Then
                        If Not document.Details Is Nothing Then
                            If Not document.Details.DocumentMailList Is Nothing Then
                                Return document.Details.DocumentMailList.DepartmentDisplayName
                            End If
                        End If
                    End If
                Case BuiltInField.MailListResponsibleUserName
                    If Not document Is Nothing Then
                        If Not document.Details Is Nothing Then
                            If Not document.Details.DocumentMailList Is Nothing Then
                                Return document.Details.DocumentMailList.ResponsibleUserName
                            End If
                        End If
                    End If

                Case BuiltInField.MailListName
                    If Not document Is Nothing Then
                        If Not document.Details Is Nothing Then
                            If Not document.Details.DocumentMailList Is Nothing Then
                                Return document.Details.DocumentMailList.Name
                            End If
                        End If
                    End If
                ' Yes or no is reported as a localized label for files only, and every other
                ' object gives an empty string.
                Case BuiltInField.HasWebPage
                    If Not file Is Nothing Then
                        If file.HasWebPage Then
                            Return Fundamentals.Label.GetLabel("@general_yes", provider)
                        Else
                            Return Fundamentals.Label.GetLabel("@general_no", provider)
                        End If
                    Else
                        Return String.Empty
                    End If

                ' Any BuiltInField not handled above produces an empty string, so new enum members
                ' need their own Case to show a value.
                Case Else
                    Return String.Empty

            End Select

            ' This is the shared exit for every case that ends without returning, including all
            ' the Exit Select paths in the discarding code case.
            Return String.Empty
        End Function
#End Region
    End Class

End Namespace
