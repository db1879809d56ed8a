' Reads, tests, merges and copies the per-document custom-data XML, copies document properties
' between two documents, chooses default document-type ids from settings and allowed lists, and
' builds Outlook-style custom data for e-mail. Custom data is a string holding one root element
' whose child elements are named after fields. MergeCustomData uses IsNodeEmpty to skip empty
' source values, and the Merge/Copy property methods run MergeCustomData before
' CopyDocumentPropertiesPart2. The e-mail builders wrap any existing custom data and append the
' outlook* elements that RemoveOutlookFieldsFromCustomData can later strip. The default-type
' methods fall back in steps, ending with the first allowed type.
Option Explicit
Option Infer On
Option Strict On

Imports Gartania.Fundamentals
Imports Gartania.Fundamentals.Model

''' <summary>
''' All members are Shared except GetCustomFieldValue, which needs an instance to be called.
''' </summary>
Public Class DocumentHelper

#Region "Custom fields"

    ''' <summary>
    ''' Returns the value for the Field object from the Document's Customdata
    ''' </summary>
    Private Function GetCustomFieldValue(ByVal customData As String, ByVal field As Fundamentals.Model.MetaForms.Field) As String
        ' Looks up the first child of the first customdata element whose name matches the field
        ' name without regard to case, then formats its text by field type. When nothing matches,
        ' or any exception reaches the outer Catch, the function ends without a Return and so
        ' yields Nothing.
        Dim xmlDoc As New System.Xml.XmlDocument

        Try
            ' Malformed XML throws here and lands in the outer Catch, giving Nothing.
            xmlDoc.LoadXml(customData)

            Dim customdataNode As System.Xml.XmlNode = xmlDoc.GetElementsByTagName("customdata").Item(0)
            ' Exit Try skips the loop, so a document with no customdata element also yields
            ' Nothing.
            If customdataNode Is Nothing Then Exit Try

            For Each nodeItem As System.Xml.XmlNode In customdataNode.ChildNodes
                If nodeItem.Name.ToLower = field.Name.ToLower Then

                    ' For yes/no fields only the exact text "0" gives "False"; any other text,
                    ' even an empty one, gives "True".
                    If field.Type = Fundamentals.Enums.Designer.BaseFieldType.Ja_Nee_veld Then
                        If nodeItem.InnerText = "0" Then
                            Return False.ToString
                        Else
                            Return True.ToString
                        End If
                    ElseIf field.Type = Fundamentals.Enums.Designer.BaseFieldType.Numeriek_geheel_veld Then
                        ' "0" and negative numbers are shown as empty. Text that is not an integer
                        ' makes CType throw, and the outer Catch turns that into Nothing.
                        If CType(nodeItem.InnerText, Integer) <= 0 Then
                            Return String.Empty
                        Else
                            Return nodeItem.InnerText
                        End If
                    ElseIf field.Type = Fundamentals.Enums.Designer.BaseFieldType.Datum_veld Then
                        Try
                            'check if date is null ('1899-12-30')
                            Dim testDoubleDate As String = nodeItem.InnerText.Replace(".", Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator)
                            Dim OADouble As Double = 0
                            If Double.TryParse(testDoubleDate, OADouble) Then
                                Dim sDateFormat As String = String.Empty

                                sDateFormat = String.Empty

                                ' Zero or a negative day number is treated as no date and gives an
                                ' empty string. sDateFormat stays empty, so a positive value is
                                ' shown with the current culture's short date pattern.
                                If CDbl(nodeItem.InnerText.Replace(".", Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator)) > 0 Then
                                    If String.IsNullOrEmpty(sDateFormat) Then
                                        Return Date.FromOADate(CDbl(nodeItem.InnerText.Replace(".", Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator))).ToShortDateString
                                    Else
                                        Return Date.FromOADate(CDbl(nodeItem.InnerText.Replace(".", Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator))).ToString(sDateFormat)
                                    End If
                                Else
                                    Return String.Empty
                                End If
                            Else
                                ' Text that does not parse as a number is returned unchanged
                                ' rather than as a date.
                                Return nodeItem.InnerText
                            End If
                        Catch ex As Exception
                            ' FromOADate throws for values outside its range; the raw text is then
                            ' returned.
                            Return nodeItem.InnerText
                        End Try
                    ElseIf field.Type = Fundamentals.Enums.Designer.BaseFieldType.Tekstregel_veld Then
                        If String.IsNullOrEmpty(nodeItem.InnerText) Then
                            Return String.Empty
                        Else
                            Return nodeItem.InnerText
                        End If
                    ElseIf field.Type = Fundamentals.Enums.Designer.BaseFieldType.Link_veld Then
                        If String.IsNullOrEmpty(nodeItem.InnerText) Then
                            Return String.Empty
                        Else
                            Return nodeItem.InnerText
                        End If
                    ElseIf field.Type = Fundamentals.Enums.Designer.BaseFieldType.Decimaal_geheel_veld Or
                           field.Type = Fundamentals.Enums.Designer.BaseFieldType.Numeriek_decimaal_veld Then
                        Dim sNumberFormat As String = String.Empty

                        sNumberFormat = String.Empty

                        If Not String.IsNullOrEmpty(sNumberFormat) Then
                            Return CType(nodeItem.InnerText.Replace(".", Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator), Double).ToString(sNumberFormat)
                        Else
                            ' sNumberFormat stays empty, so decimal values come back as the stored
                            ' text without reformatting.
                            Return nodeItem.InnerText
                        End If
                    ElseIf field.Type = Fundamentals.Enums.Designer.BaseFieldType.Selecteer_contacten_veld Then
                        ' This exception is thrown inside the outer Try, so the Catch below
                        ' swallows it and the caller receives Nothing for this field type.
                        Throw New NotImplementedException("Enums.Designer.BaseFieldType.ContactSelector tpe is not supported")
                    Else
                        ' Any field type not handled above gets the raw inner text.
                        Return nodeItem.InnerText
                    End If
                End If
            Next
        Catch ex As Exception
            'do nothing
        End Try
    End Function

    ''' <summary>
    ''' Decides whether a custom-data element holds no real value for its field type;
    ''' MergeCustomData uses it to skip empty source values when overwriteEmptyFields is False.
    ''' Branches that only return inside an If fall through to the final Return False, meaning
    ''' filled.
    ''' </summary>
    Public Shared Function IsNodeEmpty(node As Xml.XmlElement, fieldType As Fundamentals.Enums.Designer.BaseFieldType) As Boolean
        ' "0" is the stored "no", so it counts as empty just like missing text.
        If fieldType = Fundamentals.Enums.Designer.BaseFieldType.Ja_Nee_veld Then
            Return node.InnerText = "0" OrElse
                   String.IsNullOrEmpty(node.InnerText)

        ElseIf fieldType = Fundamentals.Enums.Designer.BaseFieldType.Numeriek_geheel_veld Then
            ' An empty value counts as empty. A non-numeric value makes CType throw. This method
            ' has no Try here, so the exception reaches the caller.
            If String.IsNullOrEmpty(node.InnerText) OrElse CType(node.InnerText, Integer) <= 0 Then
                Return True
            End If
        ElseIf fieldType = Fundamentals.Enums.Designer.BaseFieldType.Datum_veld Then

            ' Same day-number parsing as in GetCustomFieldValue: a positive number is turned into
            ' a date and tested against year 1899, zero or less is empty.
            Try
                'check if date is null ('1899-12-30')
                Dim testDoubleDate As String = node.InnerText.Replace(".", Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator)
                Dim OADouble As Double = 0
                If Double.TryParse(testDoubleDate, OADouble) Then
                    Dim sDateFormat As String = String.Empty

                    sDateFormat = String.Empty

                    If CDbl(node.InnerText.Replace(".", Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator)) > 0 Then
                        If String.IsNullOrEmpty(sDateFormat) Then
                            ' FromOADate of a positive number gives a date after the OLE
                            ' Automation base date, so its year is not below 1899 and the node
                            ' counts as filled.
                            Return Date.FromOADate(CDbl(node.InnerText.Replace(".", Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator))).Year < 1899
                        Else
                            Return Date.FromOADate(CDbl(node.InnerText.Replace(".", Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator))).Year < 1899
                        End If
                    Else
                        ' A day number of 0 is the base date used as a null date, so it counts as
                        ' empty; negative numbers do too.
                        Return True
                    End If
                Else
                    ' Non-numeric text counts as filled unless it is empty.
                    Return String.IsNullOrEmpty(node.InnerText)
                End If
            Catch ex As Exception
                ' An out-of-range day number makes FromOADate throw; the node then counts as
                ' filled when it has any text.
                Return String.IsNullOrEmpty(node.InnerText)
            End Try
        ElseIf fieldType = Fundamentals.Enums.Designer.BaseFieldType.Tekstregel_veld Then
            If String.IsNullOrEmpty(node.InnerText) Then
                Return True
            End If
        ElseIf fieldType = Fundamentals.Enums.Designer.BaseFieldType.Link_veld Then
            ' Link fields treat "0" as empty, like yes/no fields.
            Return node.InnerText = "0" _
            OrElse String.IsNullOrEmpty(node.InnerText)
        ElseIf fieldType = Fundamentals.Enums.Designer.BaseFieldType.Decimaal_geheel_veld OrElse
               fieldType = Fundamentals.Enums.Designer.BaseFieldType.Numeriek_decimaal_veld Then
            Return String.IsNullOrEmpty(node.InnerText)
        ElseIf fieldType = Fundamentals.Enums.Designer.BaseFieldType.Selecteer_contacten_veld Then
            Return String.IsNullOrEmpty(node.InnerText)
        ElseIf fieldType = Fundamentals.Enums.Designer.BaseFieldType.Gesprekken_veld Then
            ' The element text is escaped XML; it counts as filled only for an element named
            ' "conversation" that holds at least one Conversation under object/ConversationList.
            ' Any other element name counts as empty.
            If (node.Name = "conversation") Then
                Dim xmlDoc As New System.Xml.XmlDocument
                ' Wrapping in a root element lets text with several top-level elements parse.
                ' Malformed content throws, and with no Try here the exception reaches the caller.
                xmlDoc.LoadXml("<root>" & node.InnerText & "</root>")
                Return xmlDoc.SelectSingleNode("/root/object/ConversationList/Conversation") Is Nothing
            End If
            Return True
        ElseIf fieldType = Fundamentals.Enums.Designer.BaseFieldType.Eenvoudig_raster_veld Then
            Dim xmlDoc As New System.Xml.XmlDocument
            xmlDoc.LoadXml("<root>" & node.InnerText & "</root>")
            ' A grid counts as empty when no cell in any row has text, so rows of blank cells are
            ' still empty.
            Return xmlDoc.SelectSingleNode("/root/simplegrid/row/cell[text()!='']") Is Nothing
        ElseIf fieldType = Fundamentals.Enums.Designer.BaseFieldType.Koppelingen_veld Then
            Dim xmlDoc As New System.Xml.XmlDocument
            xmlDoc.LoadXml("<root>" & node.InnerText & "</root>")
            ' Link lists count as empty when every link element is blank or none exist.
            Return xmlDoc.SelectSingleNode("/root/link[text()!='']") Is Nothing
        Else
            ' Unlisted field types count as empty only when their text is empty.
            Return String.IsNullOrEmpty(node.InnerText)
        End If

        ' Reached by integer and text-line fields that have a value, so they count as filled.
        Return False
    End Function

    ''' <summary>
    ''' Copies Custom Data content from the sourceObject to the destinationObject and replaces the metadata values if they already exist and isSourceOverrides is true 
    ''' </summary>
    Public Shared Sub MergeCustomData(ByVal sourceObject As Interfaces.Designer.ICustomData, ByVal destinationObject As Interfaces.Designer.ICustomData, ByVal isSourceOverrides As Boolean, ByVal customFields As Dictionary(Of String, Fundamentals.Model.MetaForms.Field), overwriteEmptyFields As Boolean)
        ' Both sides are raw XML strings; nothing happens when the source is empty, and the
        ' destination is only written at the end of the non-empty path.
        Dim docSourceCustomData As String = sourceObject.CustomData
        Dim docDestCustomData As String = destinationObject.CustomData

        Dim xmlDocSource As New System.Xml.XmlDocument

        If Not String.IsNullOrEmpty(docSourceCustomData) Then
            ' Setting InnerXml parses the string and throws on malformed XML; there is no Try, so
            ' callers see the exception.
            xmlDocSource.InnerXml = docSourceCustomData

            Dim xmlSourceDoc As New System.Xml.XmlDocument()

            'De custom data van het document properties object moet er bij gemerged worden
            If Not String.IsNullOrEmpty(docDestCustomData) Then
                xmlSourceDoc.InnerXml = docDestCustomData
            Else
                ' With an empty destination the source string is copied whole, without the
                ' customFields or emptiness filters used below.
                destinationObject.CustomData = docSourceCustomData
                Exit Sub
            End If

            If xmlDocSource.HasChildNodes Then

                ' ChildNodes(0) must be the root element; a leading XML declaration or comment
                ' would make this cast throw.
                Dim customDataSourceNode As Xml.XmlElement = CType(xmlDocSource.ChildNodes(0), Xml.XmlElement)
                If xmlSourceDoc.HasChildNodes Then
                    Dim customDataDestNode As Xml.XmlElement = CType(xmlSourceDoc.ChildNodes(0), Xml.XmlElement)
                    Dim customDataNode As Xml.XmlElement
                    ' The typed For Each needs every child of the source root to be an element;
                    ' customFields keys are expected in lower case because names are lowered
                    ' before lookup.
                    For Each nodeItem As Xml.XmlElement In customDataSourceNode
                        ' Elements whose name has no entry, or has a Nothing entry, in
                        ' customFields are not merged at all.
                        If customFields.ContainsKey(nodeItem.Name.ToLower) AndAlso
                               customFields(nodeItem.Name.ToLower) IsNot Nothing Then

                            Dim existOutput As Boolean = False
                            ' Finds the first destination element with the same name, ignoring
                            ' case; customDataNode is set only when existOutput becomes True and
                            ' is used only then.
                            For Each existingNodeItem As Xml.XmlElement In customDataDestNode
                                If existingNodeItem.Name.ToLower = nodeItem.Name.ToLower Then
                                    existOutput = True
                                    customDataNode = existingNodeItem
                                    Exit For
                                End If
                            Next
                            ' Example: source a="1" and b="0", destination a="9" and c="x", a as
                            ' text and b as yes/no, overwriteEmptyFields False, isSourceOverrides
                            ' True. b is skipped because "0" is empty for yes/no, and a is
                            ' replaced, giving c then a="1".
                            If overwriteEmptyFields OrElse Not IsNodeEmpty(node:=nodeItem, fieldType:=customFields(nodeItem.Name.ToLower).Type) Then
                                If existOutput Then
                                    If isSourceOverrides Then
                                        ' The old element is removed and the new one appended, so
                                        ' a replaced field moves to the end of the destination
                                        ' root. When isSourceOverrides is False the destination
                                        ' keeps its own value.
                                        customDataDestNode.RemoveChild(customDataNode)

                                        ' ImportNode copies the element into the destination
                                        ' document with its children; a node that belongs to
                                        ' another XmlDocument cannot be appended directly.
                                        Dim importNode As Xml.XmlNode = xmlSourceDoc.ImportNode(nodeItem, True)
                                        customDataDestNode.AppendChild(importNode)
                                    End If
                                Else

                                    ' Fields absent in the destination are always added when they
                                    ' pass the emptiness test.
                                    Dim importNode As Xml.XmlNode = xmlSourceDoc.ImportNode(nodeItem, True)
                                    customDataDestNode.AppendChild(importNode)
                                End If
                            End If
                        End If
                    Next
                End If
            End If
            ' The destination is rewritten from the parsed document even if no field changed.
            destinationObject.CustomData = xmlSourceDoc.InnerXml
        End If
    End Sub

#End Region

#Region "Document Properties"

    ''' <summary>
    ''' Merge all properties of the sourceDocument with the destinationDocument, keeping the All fields
    ''' </summary>
    ''' <param name="destDocument">Overwritten</param>
    ''' <param name="copyOutlookFields">true whether or not the source document is a mail</param>
    ''' <param name="copyDescription">false whether not to copy the description and skip to proceed to other properties</param>
    Public Shared Sub MergeDocumentProperties(sourceDocument As Fundamentals.Model.Document, destDocument As Fundamentals.Model.Document, customFields As Dictionary(Of String, Fundamentals.Model.MetaForms.Field), Optional copyOutlookFields As Boolean = False, Optional overwriteEmptyFields As Boolean = True, Optional copyDescription As Boolean = True)

        ' Source custom data wins over destination values, but destination fields missing from the
        ' source are kept.
        MergeCustomData(sourceObject:=sourceDocument, destinationObject:=destDocument, isSourceOverrides:=True, customFields:=customFields, overwriteEmptyFields:=overwriteEmptyFields)
        ' preserveCreatedDate is fixed to False here, so a merge always takes the source's Created
        ' value.
        CopyDocumentPropertiesPart2(sourceDocument:=sourceDocument, destDocument:=destDocument, customFields:=customFields, copyOutlookFields:=copyOutlookFields, overwriteEmptyFields:=overwriteEmptyFields, copyDescription:=copyDescription, preserveCreatedDate:=False)

    End Sub

    ''' <summary>
    ''' Copies all properties of the sourceDocument to the destinationDocument, keeping the All fields
    ''' </summary>
    ''' <param name="destDocument"> Document's properties will be cleared except the ones Updated from the sourceDocument</param>
    ''' <param name="preserveCreatedDate">Copy Created date unless it is needed not to</param>
    Public Shared Sub CopyDocumentProperties(sourceDocument As Fundamentals.Model.Document, destDocument As Fundamentals.Model.Document, customFields As Dictionary(Of String, Fundamentals.Model.MetaForms.Field), copyOutlookFields As Boolean, overwriteEmptyFields As Boolean, copyDescription As Boolean, preserveCreatedDate As Boolean)
        ' Clearing first makes MergeCustomData take its empty-destination path, so the destination
        ' receives the source custom data as one whole string and the customFields and
        ' overwriteEmptyFields filters do not apply to it.
        destDocument.CustomData = String.Empty

        MergeCustomData(sourceObject:=sourceDocument, destinationObject:=destDocument, isSourceOverrides:=True, customFields:=customFields, overwriteEmptyFields:=overwriteEmptyFields)
        CopyDocumentPropertiesPart2(sourceDocument:=sourceDocument, destDocument:=destDocument, customFields:=customFields, copyOutlookFields:=copyOutlookFields, overwriteEmptyFields:=overwriteEmptyFields, copyDescription:=copyDescription, preserveCreatedDate:=preserveCreatedDate)

    End Sub

    ''' <summary>
    ''' Copies all properties of the sourceDocument to the destinationDocument, keeping the All fields
    ''' </summary>
    ''' <param name="destDocument"> Document's properties should be cleared before proceeding with copying</param>
    Private Shared Sub CopyDocumentPropertiesPart2(sourceDocument As Fundamentals.Model.Document, destDocument As Fundamentals.Model.Document, customFields As Dictionary(Of String, Fundamentals.Model.MetaForms.Field), copyOutlookFields As Boolean, overwriteEmptyFields As Boolean, copyDescription As Boolean, preserveCreatedDate As Boolean)
        With destDocument
            ' The With block copies the scalar settings; JournalItems, Description, Status,
            ' Responsible and MailListId follow the overwriteEmptyFields rule, while the other two
            ' are always copied.
            .SuppressSettingDefaultValues = sourceDocument.SuppressSettingDefaultValues

            ' AndAlso binds tighter than OrElse, so this reads as overwriteEmptyFields OrElse the
            ' source has items. With overwriteEmptyFields False, an empty or missing source list
            ' keeps the destination's journal items.
            If Not overwriteEmptyFields AndAlso sourceDocument.JournalItems IsNot Nothing AndAlso sourceDocument.JournalItems.Count > 0 OrElse overwriteEmptyFields Then
                .JournalItems = sourceDocument.JournalItems
            End If
            .FirstInstance = sourceDocument.FirstInstance
            ' Description needs both the overwrite rule and copyDescription; copyDescription False
            ' always keeps the destination description.
            If Not overwriteEmptyFields AndAlso Not String.IsNullOrEmpty(sourceDocument.Description) OrElse overwriteEmptyFields Then
                If copyDescription Then
                    .Description = sourceDocument.Description
                End If
            End If
            ' Same pattern for numeric ids: a source value of 0 is kept out only when
            ' overwriteEmptyFields is False, so with it False a source Status of 0 leaves the
            ' destination Status unchanged.
            If Not overwriteEmptyFields AndAlso sourceDocument.Status > 0 OrElse overwriteEmptyFields Then
                .Status = sourceDocument.Status
            End If
            If Not overwriteEmptyFields AndAlso sourceDocument.Responsible > 0 OrElse overwriteEmptyFields Then
                .Responsible = sourceDocument.Responsible
            End If
            If Not overwriteEmptyFields AndAlso sourceDocument.MailListId > 0 OrElse overwriteEmptyFields Then
                .MailListId = sourceDocument.MailListId
            End If
        End With

        ' In overwrite mode all destination parts go; otherwise destination parts survive unless a
        ' source part with the same FieldName replaces them below.
        Dim docParts As Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.Part.Part) = sourceDocument.Parts(False, False, False)
        If overwriteEmptyFields Then
            destDocument.Parts.Clear()
        End If
        If docParts IsNot Nothing AndAlso docParts.Count > 0 Then
            Dim clonedParts As New Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.Part.Part)
            For Each partItem As Fundamentals.Model.Part.Part In docParts
                ' Clone gives a separate object, and zeroing RecordId and PartId keeps the copy
                ' from carrying the source's ids into the destination.
                Dim clonedPartItem As Fundamentals.Model.Part.Part = partItem.Clone
                clonedPartItem.RecordId = 0
                clonedPartItem.PartId = 0
                ' Runs after the With block, so a Responsible part sets destDocument.Responsible
                ' from its PartRecordId and wins over the Responsible copied above; this match
                ' ignores case.
                If clonedPartItem.FieldName.ToLower = "Responsible".ToLower Then
                    destDocument.Responsible = clonedPartItem.PartRecordId
                End If
                If Not overwriteEmptyFields Then

                    ' In merge mode the first destination part with the same FieldName is removed,
                    ' compared case-sensitively. The removal comes before the PartRecordId test
                    ' below, so it happens even when that clone is not added.
                    For Each part As Fundamentals.Model.Part.Part In destDocument.Parts
                        If part.FieldName = clonedPartItem.FieldName Then
                            destDocument.Parts.Remove(part)
                            ' Leaving the loop right after Remove avoids enumerating the list that
                            ' was just changed.
                            Exit For
                        End If
                    Next
                End If

                ' In merge mode a part with PartRecordId 0 or less is not added; in overwrite mode
                ' every clone is added.
                If Not overwriteEmptyFields AndAlso clonedPartItem IsNot Nothing AndAlso clonedPartItem.PartRecordId > 0 OrElse overwriteEmptyFields Then
                    clonedParts.Add(clonedPartItem)
                End If
            Next
            ' Added in one call after the loop, so the removal search above never sees the new
            ' clones.
            If Not overwriteEmptyFields AndAlso clonedParts IsNot Nothing AndAlso clonedParts.Count > 0 OrElse overwriteEmptyFields Then
                destDocument.Parts.AddRange(clonedParts)
            End If
        End If

        ' Created is copied unless the caller asks to keep the destination's own value.
        If Not preserveCreatedDate Then
            destDocument.Created = sourceDocument.Created
        End If
        ' A missing source mail list leaves the destination's mail list in place, whereas
        ' DailyMailParts below is always replaced.
        If sourceDocument.DocumentMailList IsNot Nothing Then
            destDocument.DocumentMailList = sourceDocument.DocumentMailList.Clone
        End If
        ' An empty source extension keeps the destination extension.
        If Not String.IsNullOrEmpty(sourceDocument.Extension) Then
            destDocument.Extension = sourceDocument.Extension
        End If
        destDocument.ArchivingAction = sourceDocument.ArchivingAction
        destDocument.Confidential = sourceDocument.Confidential
        ' The destination always gets a fresh list of clones, empty when the source has none.
        Dim clonedMailListParts As New Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.MailList.DocumentMailListPart)

        ' DailyMailParts must not return Nothing, because there is no null check before the
        ' loop.
        For Each maillistPart As Fundamentals.Model.MailList.DocumentMailListPart In sourceDocument.DailyMailParts

            clonedMailListParts.Add(maillistPart.Clone)
        Next

        destDocument.DailyMailParts = clonedMailListParts
        ' Subjects, Notes and ConversationItems are replaced by cloned lists only when the source
        ' list exists; a Nothing source list leaves the destination list as it was.
        If sourceDocument.Subjects IsNot Nothing Then
            Dim cloneSubjects As New Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.Subject)
            For Each subject As Fundamentals.Model.Subject In sourceDocument.Subjects
                cloneSubjects.Add(subject.Clone)
            Next
            destDocument.Subjects = cloneSubjects
        End If

        destDocument.IdentityContactId = sourceDocument.IdentityContactId
        destDocument.IdentityType = sourceDocument.IdentityType
        destDocument.IdentityValue = sourceDocument.IdentityValue
        destDocument.DocumentDirection = sourceDocument.DocumentDirection
        destDocument.PublicAccess = sourceDocument.PublicAccess

        ' Unlike the lists, a missing source picture clears the destination picture.
        If sourceDocument.LinkedPicture IsNot Nothing Then
            destDocument.LinkedPicture = sourceDocument.LinkedPicture.Clone
        Else
            destDocument.LinkedPicture = Nothing
        End If

        If sourceDocument.Notes IsNot Nothing Then
            Dim clonedNotes As New Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.Note)
            For Each note As Fundamentals.Model.Note In sourceDocument.Notes
                clonedNotes.Add(note.Clone)
            Next
            destDocument.Notes = clonedNotes
        End If

        If sourceDocument.ConversationItems IsNot Nothing Then
            Dim clonedConversations As New Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.ConversationV2.Conversation)
            For Each conversation As Fundamentals.Model.ConversationV2.Conversation In sourceDocument.ConversationItems
                clonedConversations.Add(conversation.Clone)
            Next
            destDocument.ConversationItems = clonedConversations
        End If

        ' The file name is not touched by this method; only these ids and the publish path are
        ' copied last.
        destDocument.CurrencyId = sourceDocument.CurrencyId
        destDocument.AutomaticDiscardingCodeId = sourceDocument.AutomaticDiscardingCodeId
        destDocument.ExternalPublishSitePath = sourceDocument.ExternalPublishSitePath
        'bestandsnaam blijft zoals gekozen

    End Sub
    ''' <summary>
    ''' Copies title, number, type, parent and file id directly, then merges the rest with
    ''' overwriteEmptyFields True, so custom data is merged with source values winning.
    ''' </summary>
    Public Shared Sub MergeAllDocumentProperties(sourceDocument As Fundamentals.Model.Document, destDocument As Fundamentals.Model.Document, customFields As Dictionary(Of String, Fundamentals.Model.MetaForms.Field))
        'Name
        destDocument.Title = sourceDocument.Title
        'Number
        destDocument.Number = sourceDocument.Number
        'Type
        destDocument.DocumentTypeId = sourceDocument.DocumentTypeId
        'Actiehouder
        destDocument.ParentId = sourceDocument.ParentId
        ' ParentType goes together with ParentId so the pair stays consistent.
        destDocument.ParentType = sourceDocument.ParentType
        '-Last version file ID
        destDocument.FileId = sourceDocument.FileId

        ' copyDescription is True, so the destination description is always replaced.
        MergeDocumentProperties(sourceDocument:=sourceDocument, destDocument:=destDocument, customFields:=customFields, copyOutlookFields:=True, overwriteEmptyFields:=True, copyDescription:=True)
    End Sub


    ''' <summary>
    ''' Copies title, number and type, but not parent or file id, then does a full copy in which the
    ''' destination custom data is replaced rather than merged.
    ''' </summary>
    Public Shared Sub CopyAllDocumentProperties(sourceDocument As Fundamentals.Model.Document, destDocument As Fundamentals.Model.Document, customFields As Dictionary(Of String, Fundamentals.Model.MetaForms.Field))
        'Name
        destDocument.Title = sourceDocument.Title
        'Number
        destDocument.Number = sourceDocument.Number
        'Type
        destDocument.DocumentTypeId = sourceDocument.DocumentTypeId

        ' preserveCreatedDate False makes the destination take the source's Created value.
        CopyDocumentProperties(sourceDocument:=sourceDocument, destDocument:=destDocument, customFields:=customFields, copyOutlookFields:=True, overwriteEmptyFields:=True, copyDescription:=True, preserveCreatedDate:=False)
    End Sub

    ''' <summary>
    ''' Remove All fields which are start with a Outlook prefix from the Custom Data of a document
    ''' which contains All Outlook fields which are set by the users themselves.
    ''' </summary>
    Public Shared Sub RemoveOutlookFieldsFromCustomData(sourceObject As Interfaces.Designer.ICustomData)
        ' A Nothing object or empty custom data leaves everything unchanged.
        If sourceObject IsNot Nothing AndAlso Not String.IsNullOrEmpty(sourceObject.CustomData) Then
            Dim xmlDocDestination As New Xml.XmlDocument()
            xmlDocDestination.InnerXml = sourceObject.CustomData

            If xmlDocDestination.HasChildNodes Then
                Dim xmldest As Xml.XmlElement = CType(xmlDocDestination.ChildNodes(0), Xml.XmlElement)
                ' Looping from the last child down means a removal never shifts children still to
                ' be visited.
                For i As Integer = xmldest.ChildNodes.Count - 1 To 0 Step -1
                    ' TryCast skips text, comment and other non-element children instead of
                    ' failing on them.
                    Dim nodeItem As Xml.XmlElement = TryCast(xmldest.ChildNodes(i), Xml.XmlElement)
                    If nodeItem IsNot Nothing AndAlso Fundamentals.Model.MetaForms.Field.IsOutlookField(nodeItem.Name.ToLower) Then
                        xmldest.RemoveChild(nodeItem)
                    End If
                Next

            End If
            ' The data is written back even when no outlook field was found, so it is
            ' re-serialized in any case.
            sourceObject.CustomData = xmlDocDestination.InnerXml
        End If
    End Sub

#End Region
#Region "Document Types"

    ''' <summary>
    ''' "Bestandssoort" can be linked to the "Type" option in the Import utility
    ''' A documenttypeId should be returned, but we need to know already when importing a file whether
    ''' or not the Type has permissions wor the user. (For Suggested docs, "Bedrijfsprocessen" 
    ''' </summary>
    Public Shared Function DocumentType_GetDefaultDocumentTypeId(provider As Fundamentals.Model.Provider, Optional documentTypeAccessibility As Fundamentals.Enums.DocumentTypeAccessibility = Fundamentals.Enums.DocumentTypeAccessibility.RegularDocuments) As Integer
        ' -1 means no type found and is what callers receive when every step fails.
        Dim documentTypeId As Integer = -1
        Dim defaultdocumentTypeId As Integer = -1

        'Step 1: As used to be done in the import screen. However for new flows this procedure should NOT be used.
        '        The reason is that the "Import" screen is always skipped for new import flows.
        'Type: Voorkeur > 
        defaultdocumentTypeId = CType(Settings.AllSettings(Setting.SettingEnum.Filter_Vorm).Value.ValueString(), Integer)

        ' A setting value of -2 means the user's import preference decides the type; if that
        ' preference cannot be read, -1 is returned at once and the later fallbacks are skipped.
        ' The CType above throws when the setting is not an integer, with no Try around it.
        If defaultdocumentTypeId = -2 Then

            Dim importPreference As Fundamentals.Model.Preferences.ImportPreferences

            Try
                importPreference = CType(Functions.PreferencesCache.GetPreferenceByType(Preferences.UserPreferencesEnum.ImportPreferences), Fundamentals.Model.Preferences.ImportPreferences)
            Catch ex As Exception
                Return -1
            End Try
            If importPreference IsNot Nothing Then

                documentTypeId = importPreference.DocumentTypeId
            End If
        End If

        'Step 2: Otherwise fall back to a setting.
        'Type: instelling
        '   if default, the first value of documentTypes which contains an AllowedDocumentType
        If documentTypeId <= 0 AndAlso defaultdocumentTypeId > 0 Then
            ' A positive setting is used when the preference gave nothing; neither this value nor
            ' the preference's value is checked against the allowed types.
            documentTypeId = defaultdocumentTypeId
        End If

        If documentTypeId <= 0 Then
            'In case we did not find either a setting or the documenttypeId which would solve our problem,
            'we return the first value we can find in the documentTypes which contains an AllowedDocumentType
            'because the AllowedDocumentType for "niet Voorgesteld" (ParentId=1)
            'should be added to the list of allowed documentTypes
            Dim documentTypes As Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.DocumentType)
            ' Last step: load the allowed types for the requested accessibility and prefer the
            ' Niet_voorgesteld id when it is in the list.
            documentTypes = Fundamentals.Model.DocumentType.LoadAllAllowed(provider, documentTypeAccessibility, True, Nothing)
            If documentTypes IsNot Nothing AndAlso documentTypes.Count > 0 Then

                'In case there are no allowed documentTypes for "niet Voorgesteld" (ParentId=1), we set it to 
                'the first value in the documentTypes which contains an AllowedDocumentType
                For Each documentType As Fundamentals.Model.DocumentType In documentTypes
                    If documentType.DocumentTypeId = CType(Fundamentals.Enums.SystemParent.Niet_voorgesteld, Integer) Then
                        documentTypeId = CType(Fundamentals.Enums.SystemParent.Niet_voorgesteld, Integer)
                        Exit For
                    End If
                Next
                If documentTypeId <= 0 Then
                    ' Without Niet_voorgesteld the first allowed type is used; an empty or missing
                    ' list leaves -1.
                    documentTypeId = documentTypes.Item(0).DocumentTypeId
                End If
            End If
        End If

        Return documentTypeId
    End Function
    ''' <summary>
    ''' "Bestandssoort" can be linked to the "Type" option in the Import utility
    ''' A documenttypeId should be returned, but we need to know already when importing a file whether
    ''' or not the Type has permissions wor the user. (For Suggested docs, "Bedrijfsprocessen" 
    ''' </summary>
    Public Shared Function DocumentType_GetDefaultAllowedDocumentTypeId(provider As Fundamentals.Model.Provider, Optional documentTypeAccessibility As Fundamentals.Enums.DocumentTypeAccessibility = Fundamentals.Enums.DocumentTypeAccessibility.RegularDocuments) As Integer

        ' The default is always looked up with RegularDocuments. documentTypeAccessibility only
        ' affects the fallback list below.
        Dim defaultAllowedDocumentTypeId As Integer = DocumentType_GetDefaultDocumentTypeId(provider, Fundamentals.Enums.DocumentTypeAccessibility.RegularDocuments)
        ' The lookup always uses RegularDocuments, whatever accessibility the caller passed.
        If defaultAllowedDocumentTypeId <= 0 Then

            ' No default at all, so the -1 from the lookup is passed on unchanged.
            Return defaultAllowedDocumentTypeId
        Else
            'Check if the PermissionOrganizationFunction exists for the combination of (DocumentType + DocumentTasks + Aanmaken)
            If (CInt(CType(Fundamentals.Model.Setting.Value.LoadById(provider, Fundamentals.Model.Setting.SettingEnum.Permissie_Aanmaken), Fundamentals.Model.Setting.DropDownValueNew).Value(Fundamentals.Model.Setting.TypeSetting.UserSetting)) <> 10017 OrElse
                    Fundamentals.Model.Permission.OrganizationalFunction.HasPermission(provider, provider.UserId, Fundamentals.Enums.[Function].Document_Create, Fundamentals.Enums.TableId.DocumentTypes, defaultAllowedDocumentTypeId) = True) Then
                ' When the Permissie_Aanmaken user setting is not 10017 the default is returned
                ' without a permission check; when it is 10017, the user must have Document_Create
                ' on that document type.
                Return defaultAllowedDocumentTypeId
            Else

                'In case there are no allowed documentTypes for "niet Voorgesteld" (ParentId=1), we set it to 
                'the first value in the documentTypes which contains an AllowedDocumentType
                defaultAllowedDocumentTypeId = 0
                Dim getAllAlloweddocumentTypes As Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.DocumentType)
                ' Without permission the value is reset to 0, and the allowed list for the
                ' caller's accessibility is searched: Niet_voorgesteld first, then the first
                ' entry.
                getAllAlloweddocumentTypes = Fundamentals.Model.DocumentType.LoadAllAllowed(provider, documentTypeAccessibility, True, Nothing)
                If getAllAlloweddocumentTypes IsNot Nothing AndAlso getAllAlloweddocumentTypes.Count > 0 Then
                    For Each documentType As Fundamentals.Model.DocumentType In getAllAlloweddocumentTypes
                        If documentType.DocumentTypeId = CType(Fundamentals.Enums.SystemParent.Niet_voorgesteld, Integer) Then
                            defaultAllowedDocumentTypeId = CType(Fundamentals.Enums.SystemParent.Niet_voorgesteld, Integer)
                            Exit For
                        End If
                    Next

                    'In case there is no for "niet Voorgesteld" (ParentId=1), we set it to the first value in the documentTypes which contains an AllowedDocumentType
                    If defaultAllowedDocumentTypeId <= 0 Then
                        ' With no Niet_voorgesteld entry the first allowed type is taken.
                        defaultAllowedDocumentTypeId = getAllAlloweddocumentTypes.Item(0).DocumentTypeId
                    End If
                End If
                ' An empty or missing allowed list gives 0 here, not the -1 used by the default
                ' lookup.
                Return defaultAllowedDocumentTypeId
            End If
        End If
    End Function

    ''' <summary>
    ''' Returns the e-mail type from the Filter_Type_e_mail setting when it is among the allowed
    ''' regular types, else the first allowed type, else -1.
    ''' </summary>
    Public Shared Function DocumentType_GetDefaultAllowedEmailDocumentTypeId(provider As Model.Provider) As Integer

        ' The setting must hold an integer; CType throws otherwise and the exception reaches the
        ' caller.
        Dim defaultEmailDcoumentTypeId As Integer = CType(Model.Settings.AllSettings(Setting.SettingEnum.Filter_Type_e_mail).Value.ValueString, Integer)

        Dim allowedDocumentType As Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.DocumentType) = Fundamentals.Model.DocumentType.LoadAllAllowed(provider, Fundamentals.Enums.DocumentTypeAccessibility.RegularDocuments, True, Nothing)
        ' Any compares ids, so a configured type that the user may not use falls through to the
        ' first allowed type.
        If allowedDocumentType IsNot Nothing AndAlso allowedDocumentType.Count > 0 AndAlso allowedDocumentType.Any(Function(documentType) (documentType.DocumentTypeId = defaultEmailDcoumentTypeId)) Then
            Return defaultEmailDcoumentTypeId
        End If

        If allowedDocumentType IsNot Nothing AndAlso allowedDocumentType.Count > 0 Then
            Return allowedDocumentType.Item(0).DocumentTypeId
        End If

        ' Reached only when no regular document type is allowed.
        Return -1
    End Function

    ''' <summary>
    ''' Same rules as the e-mail variant, but driven by the Filter_Type_Bijlagen setting.
    ''' </summary>
    Public Shared Function DocumentType_GetDefaultAllowedAttachmentDocumentTypeId(provider As Model.Provider) As Integer

        Dim defaultAttachmentDocumentTypeId As Integer = CType(Model.Settings.AllSettings(Setting.SettingEnum.Filter_Type_Bijlagen).Value.ValueString, Integer)

        Dim allowedDocumentType As Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.DocumentType) = Fundamentals.Model.DocumentType.LoadAllAllowed(provider, Fundamentals.Enums.DocumentTypeAccessibility.RegularDocuments, True, Nothing)
        ' The configured attachment type is used only when it appears in the allowed list.
        If allowedDocumentType IsNot Nothing AndAlso allowedDocumentType.Count > 0 AndAlso allowedDocumentType.Any(Function(documentType) (documentType.DocumentTypeId = defaultAttachmentDocumentTypeId)) Then
            Return defaultAttachmentDocumentTypeId
        End If


        If allowedDocumentType IsNot Nothing AndAlso allowedDocumentType.Count > 0 Then
            Return allowedDocumentType.Item(0).DocumentTypeId
        End If

        ' -1 means the allowed list was empty or missing.
        Return -1
    End Function

#End Region

#Region "EmailProperties"

    ''' <summary>
    ''' Calculates and returns the Email's custom data.
    ''' </summary>
    Public Shared Function GetEmailCustomData(ByVal email As Aspose.Email.MailMessage, Optional ByVal existingCustomData As String = "", Optional keyPath As String = "") As String

        ' The license is applied on each call from a file name looked up by the Aspose library,
        ' before any Aspose.Email object is read.
        Dim findLicense As New Aspose.Email.License
        findLicense.SetLicense("Aspose.Total.lic")

        ' Output starts with this root and an empty row element; the same text is stripped from
        ' existingCustomData below so it appears only once.
        Dim customDataValue As String = "<customdata><row />"
        Dim customDataCloseTag As String = "</customdata>"

        Dim outlookFields As String

        ' When the Outlook_e_mailadressen_als_link user setting equals 10017, recipients are
        ' written as "Name (address)"; otherwise only display names are written.
        Dim isVerifiedEmailAddressRequired As Boolean = CInt(CType(Settings.AllSettings(Setting.SettingEnum.Outlook_e_mailadressen_als_link).Value, Fundamentals.Model.Setting.DropDownValueNew).Value(Fundamentals.Model.Setting.TypeSetting.UserSetting)) = 10017

        Dim outlookToDisplay As String = MailAddressCollectionToString(email.To, isVerifiedEmailAddressRequired)
        Dim outlookCcDisplay As String = MailAddressCollectionToString(email.Cc, isVerifiedEmailAddressRequired)
        Dim outlookBccDisplay As String = MailAddressCollectionToString(email.Bcc, isVerifiedEmailAddressRequired)

        'bug #1604
        Dim outlookDateFormatted As String = 3.ToString

        ' "3" is a marker for no date yet. Any recipient in To, Cc or Bcc makes the sent date be
        ' written as an OLE Automation number of the UTC time in invariant format, with a dot as
        ' separator.
        If Not String.IsNullOrEmpty(outlookToDisplay) Or
           Not String.IsNullOrEmpty(outlookCcDisplay) Or
           Not String.IsNullOrEmpty(outlookBccDisplay) Then


            outlookDateFormatted = email.Date.ToUniversalTime().ToOADate().ToString(Globalization.CultureInfo.InvariantCulture)
        End If

        ' A message without recipients still gets its date when the year is above the minimum
        ' date's year.
        If outlookDateFormatted = 3.ToString AndAlso email.Date.Year > Date.MinValue.Year Then
            outlookDateFormatted = email.Date.ToUniversalTime().ToOADate().ToString(Globalization.CultureInfo.InvariantCulture)
        End If


        ' The from value comes from EmailPropertiesManager with keyPath and is escaped here once,
        ' so it is not escaped again in the concatenation below.
        Dim outlookFrom As String = Fundamentals.Model.GartaNiaObject.PrepareForXmlInsertion(EmailPropertiesManager.MailAddressCollectionToString(email.From, keyPath, True, isVerifiedEmailAddressRequired))

        ' A from value ending in "()" has no address inside the brackets and is dropped.
        If outlookFrom.EndsWith("()") Then
            outlookFrom = ""
        End If

        ' Each value goes through PrepareForXmlInsertion before being placed between tags;
        ' outlooktofrom holds the sender built with the local formatter, next to outlookfrom built
        ' by EmailPropertiesManager.
        outlookFields = "<outlookbcc>" & Fundamentals.Model.GartaNiaObject.PrepareForXmlInsertion(outlookBccDisplay) & "</outlookbcc><outlookcc>" & Fundamentals.Model.GartaNiaObject.PrepareForXmlInsertion(outlookCcDisplay) & "</outlookcc><outlookfrom>" & outlookFrom & "</outlookfrom><outlookto>" & Fundamentals.Model.GartaNiaObject.PrepareForXmlInsertion(outlookToDisplay) & "</outlookto><outlooksubject>" & Fundamentals.Model.GartaNiaObject.PrepareForXmlInsertion(StringHelperFunctions.String.FixString(email.Subject)) & "</outlooksubject><outlooktofrom>" & Fundamentals.Model.GartaNiaObject.PrepareForXmlInsertion(MailAddressCollectionToString(email.From, isVerifiedEmailAddressRequired)) & "</outlooktofrom><outlooksentreceiveddate>" & Fundamentals.Model.GartaNiaObject.PrepareForXmlInsertion(outlookDateFormatted) & "</outlooksentreceiveddate>"
        ' If the marker "3" was never replaced, the date element is emptied so no marker value is
        ' stored.
        outlookFields = outlookFields.Replace("<outlooksentreceiveddate>3</outlooksentreceiveddate>", "<outlooksentreceiveddate></outlooksentreceiveddate>")

        ' Existing data is unwrapped by removing the exact root and end-tag strings, then
        ' rewrapped with the outlook elements last. Example: "<customdata><row
        ' /><a>1</a></customdata>" becomes the root, row, a, the outlook elements, then the end
        ' tag. Outlook elements already in existingCustomData are not removed, so names can
        ' repeat.
        Return customDataValue & existingCustomData.Replace(customDataValue, "").Replace(customDataCloseTag, "") & outlookFields & customDataCloseTag
    End Function

    ''' <summary>
    ''' Calculates and returns the Email's custom data.
    ''' </summary>
    Public Shared Function GetEmailCustomData(ByVal emailSubject As String, ByVal emailFrom As String, ByVal emailTo As String, ByVal emailCc As String, ByVal emailBcc As String, ByVal emailSentDate As String, Optional ByVal existingCustomData As String = "") As String

        ' The license is set here as well, though this overload only builds strings from its
        ' arguments.
        Dim findLicense As New Aspose.Email.License
        findLicense.SetLicense("Aspose.Total.lic")
        Dim customDataValue As String = "<customdata><row />"
        Dim customDataCloseTag As String = "</customdata>"
        Dim outlookFields As String
        ' Caller strings are used as given: emailFrom fills both outlookfrom and outlooktofrom,
        ' and emailSentDate is stored without date conversion or the empty-marker rule.
        outlookFields = "<outlookbcc>" & Fundamentals.Model.GartaNiaObject.PrepareForXmlInsertion(emailBcc) & "</outlookbcc><outlookcc>" & Fundamentals.Model.GartaNiaObject.PrepareForXmlInsertion(emailCc) & "</outlookcc><outlookfrom>" & Fundamentals.Model.GartaNiaObject.PrepareForXmlInsertion(emailFrom) & "</outlookfrom><outlookto>" & Fundamentals.Model.GartaNiaObject.PrepareForXmlInsertion(emailTo) & "</outlookto><outlooksubject>" & Fundamentals.Model.GartaNiaObject.PrepareForXmlInsertion(StringHelperFunctions.String.FixString(emailSubject)) & "</outlooksubject><outlooktofrom>" & Fundamentals.Model.GartaNiaObject.PrepareForXmlInsertion(emailFrom) & "</outlooktofrom><outlooksentreceiveddate>" & Fundamentals.Model.GartaNiaObject.PrepareForXmlInsertion(emailSentDate) & "</outlooksentreceiveddate>"

        ' Wraps existing data the same way as the MailMessage overload, with the outlook elements
        ' appended last.
        Return customDataValue & existingCustomData.Replace(customDataValue, "").Replace(customDataCloseTag, "") & outlookFields & customDataCloseTag
    End Function

    ''' <summary>
    ''' Converts a MailAddressCollection object into a string with the Outlook like format.
    ''' </summary>
    Public Shared Function MailAddressCollectionToString(ByVal collection As Aspose.Email.MailAddressCollection, Optional ByVal outlookEmailAddressAdd As Boolean = True) As String
        ' Each address is written with a trailing "; ", and the end is trimmed afterwards.
        Dim findLicense As New Aspose.Email.License
        findLicense.SetLicense("Aspose.Total.lic")
        Dim returnedString As String = ""

        For Each mailAddress As Aspose.Email.MailAddress In collection
            If outlookEmailAddressAdd Then
                ' Example: two entries give "A (x); B (y); ", which the final trim turns into "A
                ' (x); B (y)". An empty display name gives " (x)".
                returnedString &= String.Format("{0} ({1}); ", mailAddress.DisplayName, mailAddress.Address)
            Else
                returnedString &= String.Format("{0}; ", mailAddress.DisplayName)
            End If
        Next

        ' TrimEnd first removes the trailing space, then every trailing semicolon; an empty
        ' collection gives an empty string.
        Return returnedString.TrimEnd.TrimEnd(New Char() {";"c})
    End Function

    ''' <summary>
    ''' Converts a MailAddressCollection object into a string with the just the email address.
    ''' </summary>
    Public Shared Function MailAddressCleanCollectionToString(ByVal collection As Aspose.Email.MailAddressCollection) As String
        ' Joins only the addresses, without display names, for uses that need plain addresses.
        Dim findLicense As New Aspose.Email.License
        findLicense.SetLicense("Aspose.Total.lic")
        Dim returnedString As String = ""

        For Each mailAddress As Aspose.Email.MailAddress In collection
            ' No space is added after the separator, so "x;y;" becomes "x;y" after trimming.
            returnedString &= mailAddress.Address & ";"
        Next
        ' Trimming whitespace first also removes any whitespace an address may end with before the
        ' final semicolon.
        Return returnedString.TrimEnd.TrimEnd(New Char() {";"c})
    End Function

#End Region

End Class
