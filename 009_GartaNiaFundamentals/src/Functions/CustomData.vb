' Replaces each bracketed tag such as [DocumentTitle] in a string with a value taken from a
' Document, File or Contact, or from the current user. The public method first picks the object's
' custom-data XML, falling back from a document to its file. It then gathers every tag name and
' loads their field definitions in one batch. A second pass over the same tags replaces each one,
' either from a built-in property or from the matching XML element formatted by its field type.
' GetObjectItem picks a definition out of that batch.
Imports System.Xml

Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.MetaForms
Imports GartaNia.Fundamentals.Model.AddressBook

Namespace Functions
''' <summary>
''' Stateless helper; every member is Shared and keeps nothing between calls.
''' </summary>
Public Class CustomData

    ''' <summary>
    ''' Returns a copy of stringWithTags with recognised tags substituted. A tag whose source object
    ''' is absent, or whose value cannot be resolved, is left in the text unchanged. An object of
    ''' any other type still gets the two current-user tags replaced, but nothing else.
    ''' </summary>
    Public Shared Function ReplaceTagsWithCustomDataValues(provider As Provider, stringWithTags As String, gartaniaObject As GartaNiaObject) As String

        ' At most one of these three is set from gartaniaObject. A Document also sets currentFile,
        ' but only when the document has no custom data of its own and has a positive FileId. A
        ' document that carries its own custom data therefore leaves every File* tag untouched.
        Dim currentDocument As Document = Nothing
        Dim currentFile As GartaNia.Fundamentals.Model.File = Nothing
        Dim currentContact As Contact = Nothing
        Dim customDataXmlDocument As New XmlDocument
        ' Nothing converts to False for a Boolean, so this starts out False and becomes True only
        ' after one of the LoadXml calls below succeeds.
        Dim hasCustomDataXml As Boolean = Nothing

        If TypeOf gartaniaObject Is Document Then
            currentDocument = gartaniaObject
            If currentDocument IsNot Nothing AndAlso Not String.IsNullOrEmpty(currentDocument.CustomData) Then
                ' LoadXml throws an XmlException on malformed custom data, and nothing here
                ' catches it, so the whole call fails rather than skipping the bad XML.
                customDataXmlDocument.LoadXml(currentDocument.CustomData)
                hasCustomDataXml = True
            ElseIf currentDocument IsNot Nothing AndAlso currentDocument.FileId > 0 Then
                currentFile = GartaNia.Fundamentals.Model.File.LoadById(provider, currentDocument.FileId, False, False, True, True, False, False)
                If currentFile IsNot Nothing AndAlso Not String.IsNullOrEmpty(currentFile.CustomData) Then
                    customDataXmlDocument.LoadXml(currentFile.CustomData)
                    hasCustomDataXml = True
                End If
            End If
        ElseIf TypeOf gartaniaObject Is GartaNia.Fundamentals.Model.File Then
            currentFile = gartaniaObject
            If currentFile IsNot Nothing AndAlso Not String.IsNullOrEmpty(currentFile.CustomData) Then
                customDataXmlDocument.LoadXml(currentFile.CustomData)
                hasCustomDataXml = True
            End If
        ElseIf TypeOf gartaniaObject Is Contact Then
            currentContact = gartaniaObject
            If currentContact IsNot Nothing AndAlso Not String.IsNullOrEmpty(currentContact.CustomData) Then
                customDataXmlDocument.LoadXml(currentContact.CustomData)
                hasCustomDataXml = True
            End If
        End If

        ' Splitting on "[" leaves each tag name at the front of a piece, up to the first "]". For
        ' example, "Hi [Title], [x]y" gives "Hi ", "Title], " and "x]y". The first piece has no
        ' "]", so it is ignored.
        Dim AllStrings() As String = stringWithTags.Split("[".ToCharArray)
        ' Names are joined with a trailing separator, for example "Title;x;". Duplicate and
        ' built-in names are included too, so the batch query may ask for names that have no field
        ' definition.
        Dim allFieldNames As String = ""
        For Each item As String In AllStrings
            If item.IndexOf("]") <> -1 Then
                If item.Substring(0, item.IndexOf("]")).Length > 0 Then
                    Dim fieldname As String = item.Substring(0, item.IndexOf("]"))
                    allFieldNames = allFieldNames & fieldname & ";"
                End If
            End If
        Next

        ' A single query fetches the definitions for every collected name. The Case Else branch
        ' below reads only from this list instead of querying once per tag.
        Dim resultObjectList As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MetaForms.Field) = Global.GartaNia.Fundamentals.Model.MetaForms.Field.LoadByNameList(provider, allFieldNames, Nothing)

        ' Second pass over the same pieces. Each replacement acts on the current string, so a tag
        ' written twice with the same casing is replaced on its first visit, and the later visit
        ' finds nothing left to replace.
        For Each item As String In AllStrings
            If item.IndexOf("]") <> -1 Then
                ' Rebuilds the exact tag text, brackets included. A piece ahead of the first "["
                ' that happens to contain "]" produces a tag that never occurs in the string, so
                ' its Replace has no effect.
                Dim fullfield As String = "[" & item.Substring(0, item.IndexOf("]") + 1)
                ' The split removed every "[" and the cut stopped at the first "]", so fieldName
                ' is simply the text between the brackets.
                Dim fieldName As String = fullfield.Replace("[", "").Replace("]", "")

                ' An empty tag "[]" is skipped and stays in the output.
                If Not String.IsNullOrEmpty(fieldName) Then
                    ' Matching is case-insensitive because both sides are lowered. String.Replace
                    ' is case-sensitive, however, so "[title]" and "[Title]" are handled as two
                    ' separate pieces, each replacing only its own spelling.
                    Select Case fieldName.ToLower

                        Case GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.CurrentUserLoginName.ToString.ToLower
                            stringWithTags = stringWithTags.Replace(fullfield, provider.CurrentUser.Account)

                        Case GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.CurrentUsername.ToString.ToLower
                            stringWithTags = stringWithTags.Replace(fullfield, provider.CurrentUser.UserName)

                        Case Enums.Designer.BuiltInField.DocumentTitle.ToString.ToLower
                            If currentDocument IsNot Nothing Then
                                stringWithTags = stringWithTags.Replace(fullfield, currentDocument.Title)
                            End If

                        ' Matched by a literal rather than an enum name. It yields the same value
                        ' as DocumentActiveVersionNo below.
                        Case "Document_Version".ToLower
                            If currentDocument IsNot Nothing Then
                                stringWithTags = stringWithTags.Replace(fullfield, currentDocument.ActiveVersion.Version)
                            End If

                        Case Enums.Designer.BuiltInField.DocumentNo.ToString.ToLower
                            If currentDocument IsNot Nothing Then
                                stringWithTags = stringWithTags.Replace(fullfield, currentDocument.Number)
                            End If

                        Case Enums.Designer.BuiltInField.DocumentCheckOut.ToString.ToLower
                            If currentDocument IsNot Nothing Then
                                ' A positive CheckOutToId means the document is checked out.
                                ' Otherwise the tag is blanked. If the user record cannot be
                                ' loaded, the tag stays as written.
                                If currentDocument.CheckOutToId > 0 Then
                                    Dim checkOutTo As Users.User = Users.User.LoadById(provider, currentDocument.CheckOutToId, False, False)
                                    If checkOutTo IsNot Nothing Then
                                        stringWithTags = stringWithTags.Replace(fullfield, checkOutTo.UserName)
                                    End If
                                Else
                                    stringWithTags = stringWithTags.Replace(fullfield, "")
                                End If
                            End If

                        Case Enums.Designer.BuiltInField.DocumentCreated.ToString.ToLower
                            If currentDocument IsNot Nothing Then
                                stringWithTags = stringWithTags.Replace(fullfield, currentDocument.Created_LocalTime.ToString)
                            End If

                        Case Enums.Designer.BuiltInField.DocumentCreatedBy.ToString.ToLower
                            If currentDocument IsNot Nothing Then
                                stringWithTags = stringWithTags.Replace(fullfield, currentDocument.CreatedBy_DisplayName)
                            End If

                        Case GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.DocumentOuId.ToString.ToLower
                            If currentDocument IsNot Nothing Then
                                stringWithTags = stringWithTags.Replace(fullfield, currentDocument.NearestOUName)
                            End If

                        Case Enums.Designer.BuiltInField.DocumentStore.ToString.ToLower
                            If currentDocument IsNot Nothing Then
                                stringWithTags = stringWithTags.Replace(fullfield, currentDocument.DocumentStoreName)
                            End If

                        Case Enums.Designer.BuiltInField.DocumentFormat.ToString.ToLower
                            If currentDocument IsNot Nothing Then
                                stringWithTags = stringWithTags.Replace(fullfield, currentDocument.DocumentType(True).Name)
                            End If

                        Case Enums.Designer.BuiltInField.DocumentFileSize.ToString.ToLower.ToLower
                            If currentDocument IsNot Nothing Then
                                stringWithTags = stringWithTags.Replace(fullfield, currentDocument.FileSizeString)
                            End If

                        Case Enums.Designer.BuiltInField.DocumentEdited.ToString.ToLower
                            If currentDocument IsNot Nothing Then
                                stringWithTags = stringWithTags.Replace(fullfield, currentDocument.LastEdited_LocalTime.ToString)
                            End If

                        Case Enums.Designer.BuiltInField.DocumentEditedBy.ToString.ToLower
                            If currentDocument IsNot Nothing Then
                                stringWithTags = stringWithTags.Replace(fullfield, currentDocument.LastEditedBy_DisplayName)
                            End If

                        Case Enums.Designer.BuiltInField.DocumentActiveVersionNo.ToString.ToLower
                            If currentDocument IsNot Nothing Then
                                stringWithTags = stringWithTags.Replace(fullfield, currentDocument.ActiveVersion.Version)
                            End If

                        Case Enums.Designer.BuiltInField.DocumentPublished.ToString.ToLower
                            If currentDocument IsNot Nothing Then
                                stringWithTags = stringWithTags.Replace(fullfield, currentDocument.Published_LocalTime.ToString)
                            End If

                        Case Enums.Designer.BuiltInField.DocumentPublishedBy.ToString.ToLower
                            If currentDocument IsNot Nothing Then
                                stringWithTags = stringWithTags.Replace(fullfield, currentDocument.PublishedBy_DisplayName)
                            End If

                        Case Enums.Designer.BuiltInField.DocumentStatus.ToString.ToLower
                            ' A Status of zero or less leaves the tag unchanged. A status id that
                            ' loads nothing blanks the tag, and a loaded status is turned into
                            ' display text through Label.GetLabel.
                            If currentDocument IsNot Nothing AndAlso currentDocument.Status > 0 Then
                                Dim docStatus As DocumentStatus = DocumentStatus.LoadById(provider, currentDocument.Status)
                                If docStatus IsNot Nothing Then
                                    stringWithTags = stringWithTags.Replace(fullfield, Label.GetLabel(docStatus.Status, provider))
                                Else
                                    stringWithTags = stringWithTags.Replace(fullfield, "")
                                End If
                            End If

                        Case Enums.Designer.BuiltInField.DocumentDescription.ToString.ToLower
                            If currentDocument IsNot Nothing Then
                                stringWithTags = stringWithTags.Replace(fullfield, currentDocument.Description)
                            End If

                        ' Every File* case reads currentFile. For a Document source, that is the
                        ' file loaded by the custom-data fallback above.
                        Case Enums.Designer.BuiltInField.FileNo.ToString.ToLower
                            If currentFile IsNot Nothing Then
                                stringWithTags = stringWithTags.Replace(fullfield, currentFile.Number)
                            End If

                        Case Enums.Designer.BuiltInField.FileCreated.ToString.ToLower
                            If currentFile IsNot Nothing Then
                                stringWithTags = stringWithTags.Replace(fullfield, currentFile.Created_LocalTime.ToString)
                            End If

                        Case Enums.Designer.BuiltInField.FileCreatedBy.ToString.ToLower
                            If currentFile IsNot Nothing Then
                                stringWithTags = stringWithTags.Replace(fullfield, currentFile.CreatedBy_DisplayName)
                            End If

                        Case Enums.Designer.BuiltInField.FileDescription.ToString.ToLower
                            If currentFile IsNot Nothing Then
                                stringWithTags = stringWithTags.Replace(fullfield, currentFile.Description)
                            End If

                        ' The sub-file count is taken from the file's DocumentCount.
                        Case Enums.Designer.BuiltInField.FileSubFileCount.ToString.ToLower
                            If currentFile IsNot Nothing Then
                                stringWithTags = stringWithTags.Replace(fullfield, currentFile.DocumentCount.ToString)
                            End If

                        Case Enums.Designer.BuiltInField.FileEdited.ToString.ToLower
                            If currentFile IsNot Nothing Then
                                stringWithTags = stringWithTags.Replace(fullfield, currentFile.LastEdited_LocalTime.ToString)
                            End If

                        Case Enums.Designer.BuiltInField.FileEditedBy.ToString.ToLower
                            If currentFile IsNot Nothing Then
                                stringWithTags = stringWithTags.Replace(fullfield, currentFile.LastEditedBy_DisplayName)
                            End If

                        Case Enums.Designer.BuiltInField.FileFinishDate.ToString.ToLower
                            If currentFile IsNot Nothing Then
                                stringWithTags = stringWithTags.Replace(fullfield, currentFile.FinishDate_LocalTime.ToString)
                            End If

                        Case Enums.Designer.BuiltInField.FileId.ToString.ToLower
                            If currentFile IsNot Nothing Then
                                stringWithTags = stringWithTags.Replace(fullfield, currentFile.Id.ToString)
                            End If

                        Case Enums.Designer.BuiltInField.FileStatus.ToString.ToLower
                            ' Same rule as the document status: non-positive leaves the tag, an
                            ' unknown id blanks it, and a found status is shown through its label.
                            If currentFile IsNot Nothing AndAlso currentFile.Status > 0 Then
                                Dim fileStatusItem As FileStatus = FileStatus.LoadById(provider, currentFile.Status)
                                If fileStatusItem IsNot Nothing Then
                                    stringWithTags = stringWithTags.Replace(fullfield, Label.GetLabel(fileStatusItem.Status, provider))
                                Else
                                    stringWithTags = stringWithTags.Replace(fullfield, "")
                                End If
                            End If

                        Case Enums.Designer.BuiltInField.FileTitle.ToString.ToLower
                            If currentFile IsNot Nothing Then
                                stringWithTags = stringWithTags.Replace(fullfield, currentFile.Title)
                            End If

                        ' Contact tags resolve only when the source object itself is a Contact.
                        Case Enums.Designer.BuiltInField.ContactDisplayName.ToString.ToLower
                            If currentContact IsNot Nothing Then
                                stringWithTags = stringWithTags.Replace(fullfield, currentContact.DisplayName)
                            End If

                        Case Enums.Designer.BuiltInField.ContactAccount.ToString.ToLower
                            If currentContact IsNot Nothing Then
                                stringWithTags = stringWithTags.Replace(fullfield, currentContact.Account)
                            End If

                        ' Any name that is not a built-in is treated as a custom-data field.
                        ' Without custom-data XML such tags stay in the text unchanged.
                        Case Else

                            If hasCustomDataXml Then
                                If String.IsNullOrEmpty(fieldName) OrElse fieldName.Length <= 0 OrElse Not Char.IsDigit(fieldName(0)) Then
                                    ' "//" matches the first element of that name at any depth, in
                                    ' document order. Because the name is lowered, the stored
                                    ' elements must use lower-case names to be found.
                                    Dim metaFormNode As XmlNode = customDataXmlDocument.SelectSingleNode("//" & fieldName.ToLower)
                                    If metaFormNode IsNot Nothing Then
                                        Dim formField As GartaNia.Fundamentals.Model.MetaForms.Field = GetObjectItem(provider, resultObjectList, fieldName)
                                        Select Case formField.Type
                                            Case Enums.Designer.BaseFieldType.DateTime

                                                ' Dates are stored as OLE Automation numbers, and
                                                ' the string is converted to Double under the
                                                ' current culture. For example, "2.5" is 1 January
                                                ' 1900 at noon and shows as that date alone. Text
                                                ' containing "-", such as an ISO date or a negative
                                                ' number, blanks the tag.
                                                If Not metaFormNode.InnerText.Contains("-") Then
                                                    stringWithTags = stringWithTags.Replace(fullfield, System.DateTime.FromOADate(metaFormNode.InnerText).ToShortDateString)
                                                Else
                                                    stringWithTags = stringWithTags.Replace(fullfield, "")
                                                End If
                                            Case Enums.Designer.BaseFieldType.SingleOption

                                                ' The stored text is compared with each option's
                                                ' cpe, and the first match supplies the option's
                                                ' Text. An empty value blanks the tag, and a value
                                                ' matching no option leaves the tag unchanged.
                                                If metaFormNode.InnerText <> "" Then
                                                    For Each optionValue As Value In formField.Values
                                                        If optionValue.cpe = metaFormNode.InnerText Then
                                                            stringWithTags = stringWithTags.Replace(fullfield, optionValue.Text)
                                                            Exit For
                                                        End If
                                                    Next
                                                Else
                                                    stringWithTags = stringWithTags.Replace(fullfield, "")
                                                End If
                                            Case Enums.Designer.BaseFieldType.MultiOption

                                                ' "-1" marks no selection and blanks the tag. Any
                                                ' other value is compared whole against each
                                                ' option's cpe, so at most one option's Text is
                                                ' inserted.
                                                If metaFormNode.InnerText <> "-1" Then
                                                    For Each optionValue As Value In formField.Values
                                                        If optionValue.cpe = metaFormNode.InnerText Then
                                                            stringWithTags = stringWithTags.Replace(fullfield, optionValue.Text)
                                                            Exit For
                                                        End If
                                                    Next
                                                Else
                                                    stringWithTags = stringWithTags.Replace(fullfield, "")
                                                End If
                                            Case Else
                                                ' Every other field type inserts the element's raw
                                                ' inner text unformatted.
                                                stringWithTags = stringWithTags.Replace(fullfield, metaFormNode.InnerText)
                                        End Select
                                    Else
                                        ' The custom data exists but has no element for this
                                        ' field, so the tag is blanked. Compare this with having
                                        ' no custom data at all, where the tag is kept.
                                        stringWithTags = stringWithTags.Replace(fullfield, "")
                                    End If
                                End If
                            End If

                    End Select
                End If
            End If
        Next

        ' Tags that were never matched remain in their original bracketed form.
        Return stringWithTags
    End Function

    ''' <summary>
    ''' Linear, case-insensitive search by Name that returns the first definition found, or Nothing
    ''' when the name was not among the batch results.
    ''' </summary>
    Private Shared Function GetObjectItem(provider As Provider, resultObjectList As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MetaForms.Field), objectName As String) As GartaNia.Fundamentals.Model.MetaForms.Field
        For Each item As GartaNia.Fundamentals.Model.MetaForms.Field In resultObjectList
            If item.Name.ToLower = objectName.ToLower Then
                Return item
            End If
        Next
        Return Nothing
    End Function

End Class
End Namespace
