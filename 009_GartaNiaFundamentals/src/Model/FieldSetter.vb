' Applies field values carried by MetaFieldValues items to a business record (document, file,
' person, company, notification or workflow form) and then writes the record back. A FieldSetter
' is bound either to a record id and table id, in which case the first SetField loads the object
' and snapshots its custom data and part list, or to an object the caller already holds, through
' the second constructor. SetField routes each item either to system-field handling (status, type,
' direction, discarding code, lock, assignee, conversation) or to metafield handling. Metafield
' handling merges a one-element customdata XML fragment into the object, or edits its part list
' for picker fields. Save compares the live custom data and parts with the snapshots and, together
' with the _ObjectChanged flag, decides whether to call the object's own Save. The shared SetValue
' runs this construct, SetField, Save sequence for a single item.
Imports GartaNia.Fundamentals.Model.Part
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Enums.Designer
Imports GartaNia.Fundamentals.Interfaces.Designer
Imports GartaNia.Fundamentals.Model.Providers

Namespace Model
    ''' <summary>
    ''' One instance holds state for one record across calls: the loaded CurrentObject, the initial
    ''' snapshots and the change flags. Save reads what the SetField calls left behind, so the
    ''' SetField calls come first and Save last.
    ''' </summary>
    Public Class FieldSetter


        ''' <summary>
        ''' Use this function to set filed value on an object (Document, File, ...)
        ''' </summary>
        ''' <param name="provider"></param>
        ''' <param name="recordId"></param>
        ''' <param name="tableId"></param>
        ''' <param name="item"></param>
        ''' <remarks></remarks>
        Public Shared Sub SetValue(ByVal provider As Provider, recordId As Integer, tableId As Enums.TableId, item As SomeTempClasses.MetaFieldValues, applicationName As String, sourceId As Integer)
            ' Items that neither set nor clear a value are skipped entirely, so no object is
            ' loaded and nothing is saved.
            If item.IsValueSet OrElse item.IsSetToClear Then
                ' The record-bound constructor leaves CurrentObject empty, so the SetField call
                ' below is what loads the record and takes the snapshots Save compares against.
                Dim setter As New Fundamentals.Model.FieldSetter(provider, recordId, tableId)
                ' dummy receives the loaded object through SetField's ByRef parameter, which lets
                ' the log arguments be set on the same instance that Save later writes.
                Dim dummy As GartaNiaObject = Nothing
                setter.SetField(item, dummy)
                ' The application name and source id can only be set after SetField, because the
                ' object does not exist until SetField loads it; objects without
                ' IAddigionalLogArgumentsSupport are saved without them.
                If dummy IsNot Nothing AndAlso TypeOf (dummy) Is Fundamentals.Interfaces.IAddigionalLogArgumentsSupport Then
                    DirectCast(dummy, Fundamentals.Interfaces.IAddigionalLogArgumentsSupport).ApplicationName = applicationName
                    DirectCast(dummy, Fundamentals.Interfaces.IAddigionalLogArgumentsSupport).SourceId = sourceId
                End If
                ' -2 is the same value as Save's default userId; Save passes it on only for
                ' document, person and company records.
                setter.Save(-2)
            End If
        End Sub

        ''' <summary>
        ''' Writes a value for a list field. Only the first field definition with this name is used;
        ''' if none is found, nothing is written. Each option's cpe is compared with FieldValue as
        ''' an integer, so FieldValue must parse as an Int32 whenever the field has options, or
        ''' System.Convert.ToInt32 throws. The text stored is FieldValue itself, not the option text.
        ''' </summary>
        Private Sub SetComboboxValue(ByVal provider As Provider, fieldValues As SomeTempClasses.MetaFieldValues, currentObject As ICustomData, newObject As ICustomData)
            Dim selectedText As String
            Dim f1 As New MetaForms.Field(provider)

            Dim flist As GartaNiaObjectList(Of MetaForms.Field) = MetaForms.Field.LoadByNameList(provider, fieldValues.FieldName, Nothing)

            If flist IsNot Nothing And flist.Count > 0 Then
                f1 = flist(0)
                ' The loop stops at the first option whose cpe equals the parsed value; e.g.
                ' FieldValue "3" matches an option with cpe 3. An empty option list skips the
                ' loop, and the value is still written below.
                For i As Integer = 0 To f1.Values.Count - 1
                    If f1.Values(i).cpe = System.Convert.ToInt32(fieldValues.FieldValue) Then
                        selectedText = f1.Values(i).Text
                        Exit For
                    End If
                Next

                ' The fragment has the shape <customdata><fieldname>value</fieldname></customdata>
                ' with the element name lowercased; e.g. field "Priority" with value "3" gives
                ' <customdata><priority>3</priority></customdata>. CreateElement throws if the
                ' lowercased name is not a valid XML name, such as one containing a space.
                Dim newEdoc As New System.Xml.XmlDocument
                Dim xmlDocPartNode As System.Xml.XmlElement = newEdoc.CreateElement("customdata")
                newEdoc.AppendChild(xmlDocPartNode)
                Dim newNode As System.Xml.XmlElement = newEdoc.CreateElement(fieldValues.FieldName.ToLower)
                newNode.InnerText = fieldValues.FieldValue
                xmlDocPartNode.AppendChild(newNode)
                ' newObject is a freshly created Document that only carries the fragment into
                ' MergeCustomData alongside currentObject; each value setter in this class calls
                ' the merge with this same pair of roles and the same True, Nothing, False flags.
                newObject.CustomData = newEdoc.InnerXml
                GartaNiaObject.MergeCustomData(newObject, currentObject, True, Nothing, False)
            End If
        End Sub

        ''' <summary>
        ''' Writes a decimal field with every '.' replaced by ',', so "12.5" is stored as "12,5"
        ''' whichever separator the caller used; the text is otherwise written as given and is not
        ''' parsed as a number.
        ''' </summary>
        Private Sub SetDoubleValue(fieldValues As SomeTempClasses.MetaFieldValues, currentObject As ICustomData, newObject As ICustomData)
            Dim newEdoc As New System.Xml.XmlDocument
            Dim xmlDocPartNode As System.Xml.XmlElement = newEdoc.CreateElement("customdata")
            newEdoc.AppendChild(xmlDocPartNode)
            Dim newNode As System.Xml.XmlElement = newEdoc.CreateElement(fieldValues.FieldName.ToLower)
            newNode.InnerText = fieldValues.FieldValue.Replace(".", ",")
            xmlDocPartNode.AppendChild(newNode)
            newObject.CustomData = newEdoc.InnerXml
            GartaNiaObject.MergeCustomData(newObject, currentObject, True, Nothing, False)
        End Sub

        ''' <summary>
        ''' Writes the text returned by the item's GetItemSelectorValue rather than FieldValue, in
        ''' the same single-element fragment shape as the other setters.
        ''' </summary>
        Private Sub SetItemSelectorValue(fieldValues As SomeTempClasses.MetaFieldValues, currentObject As ICustomData, newObject As ICustomData)
            Dim newEdoc As New System.Xml.XmlDocument
            Dim xmlDocPartNode As System.Xml.XmlElement = newEdoc.CreateElement("customdata")
            newEdoc.AppendChild(xmlDocPartNode)
            Dim newNode As System.Xml.XmlElement = newEdoc.CreateElement(fieldValues.FieldName.ToLower)
            newNode.InnerText = fieldValues.GetItemSelectorValue
            xmlDocPartNode.AppendChild(newNode)
            newObject.CustomData = newEdoc.InnerXml
            GartaNiaObject.MergeCustomData(newObject, currentObject, True, Nothing, False)
        End Sub

        ''' <summary>
        ''' Replaces a link field while keeping the link type already stored on the object. The old
        ''' field element is looked up under the first node by lowercased name, and its text is
        ''' parsed as XML. The type attribute of that XML's root is reused for the new link; e.g. a
        ''' stored link of type "url" holding "old", with FieldValue "new", becomes a "url" link
        ''' holding "new". When the object has no such element, nothing is written.
        ''' currentObject.CustomData and the stored field text must both parse as XML, or LoadXml
        ''' throws.
        ''' </summary>
        Private Sub SetLinkValue(fieldValues As SomeTempClasses.MetaFieldValues, currentObject As ICustomData, NewObject As ICustomData)
            Dim xmlDoc As New System.Xml.XmlDocument
            xmlDoc.LoadXml(currentObject.CustomData)
            ' Indexing a node by name returns its first child element with that name, or Nothing
            ' when there is none.
            Dim fldName As System.Xml.XmlNode = xmlDoc.FirstChild()(fieldValues.FieldName.ToLower)
            Dim xmlDoc1 As System.Xml.XmlDocument
            Dim xmlElement As System.Xml.XmlElement
            Dim xmlDocElement As System.Xml.XmlElement
            Dim fldElement As System.Xml.XmlElement
            ' strType stays Nothing when the stored link root has no type attribute.
            Dim strType As String
            Dim newEdoc As System.Xml.XmlDocument
            Dim newXmlElement As System.Xml.XmlElement
            If fldName IsNot Nothing Then
                xmlDoc1 = New System.Xml.XmlDocument
                xmlDoc1.LoadXml(fldName.InnerText)
                xmlElement = xmlDoc1.DocumentElement
                If xmlElement IsNot Nothing Then
                    If xmlElement.Attributes("type") IsNot Nothing Then
                        strType = xmlElement.Attributes("type").Value
                    End If
                End If
                ' The result stores the link XML as escaped text inside the field element, not as
                ' child elements: <customdata><FieldName>&lt;link
                ' type="…"&gt;value&lt;/link&gt;</FieldName></customdata>.
                newEdoc = New System.Xml.XmlDocument

                xmlDocElement = newEdoc.CreateElement("customdata")
                newEdoc.AppendChild(xmlDocElement)
                Dim newxmlDoc As New System.Xml.XmlDocument
                fldElement = newxmlDoc.CreateElement("link")
                fldElement.InnerText = fieldValues.FieldValue
                fldElement.SetAttribute("type", strType)
                newxmlDoc.AppendChild(fldElement)
                ' The element is created with FieldName's original casing, whereas the lookup
                ' above used the lowercased name.
                newXmlElement = newEdoc.CreateElement(fieldValues.FieldName)
                newXmlElement.InnerText = newxmlDoc.InnerXml
                xmlDocElement.AppendChild(newXmlElement)
                NewObject.CustomData = newEdoc.InnerXml
                GartaNiaObject.MergeCustomData(NewObject, currentObject, True, Nothing, False)
            End If
        End Sub

        ''' <summary>
        ''' Writes FieldValue verbatim as element text; XmlElement.InnerText escapes characters such
        ''' as &lt; and &amp;, so arbitrary strings can be stored.
        ''' </summary>
        Private Sub SetTextValue(fieldValues As SomeTempClasses.MetaFieldValues, currentObject As ICustomData, newObject As ICustomData)
            Dim newEdoc As New System.Xml.XmlDocument
            Dim xmlDocPartNode As System.Xml.XmlElement = newEdoc.CreateElement("customdata")
            newEdoc.AppendChild(xmlDocPartNode)
            Dim newNode As System.Xml.XmlElement = newEdoc.CreateElement(fieldValues.FieldName.ToLower)
            newNode.InnerText = fieldValues.FieldValue
            xmlDocPartNode.AppendChild(newNode)
            newObject.CustomData = newEdoc.InnerXml

            GartaNiaObject.MergeCustomData(newObject, currentObject, True, Nothing, False)
        End Sub

        ''' <summary>
        ''' Clears a field by merging an element with the field's lowercased name and empty text,
        ''' rather than removing the element from the custom data.
        ''' </summary>
        Private Sub ClearValue(fieldValues As SomeTempClasses.MetaFieldValues, currentObject As ICustomData, newObject As ICustomData)
            Dim newEdoc As New System.Xml.XmlDocument
            Dim xmlDocPartNode As System.Xml.XmlElement = newEdoc.CreateElement("customdata")
            newEdoc.AppendChild(xmlDocPartNode)
            Dim newNode As System.Xml.XmlElement = newEdoc.CreateElement(fieldValues.FieldName.ToLower)
            newNode.InnerText = ""
            xmlDocPartNode.AppendChild(newNode)
            newObject.CustomData = newEdoc.InnerXml

            GartaNiaObject.MergeCustomData(newObject, currentObject, True, Nothing, False)
        End Sub
        ''' <summary>
        ''' Writes FieldValue exactly as given, with no integer parsing or formatting;
        ''' SetMetafieldValue also routes bit, money and percentage fields through it.
        ''' </summary>
        Private Sub SetIntegerValue(fieldValues As SomeTempClasses.MetaFieldValues, currentObject As ICustomData, newObject As ICustomData)
            Dim newEdoc As New System.Xml.XmlDocument
            Dim xmlDocPartNode As System.Xml.XmlElement = newEdoc.CreateElement("customdata")
            newEdoc.AppendChild(xmlDocPartNode)
            Dim newNode As System.Xml.XmlElement = newEdoc.CreateElement(fieldValues.FieldName.ToLower)
            newNode.InnerText = fieldValues.FieldValue
            xmlDocPartNode.AppendChild(newNode)
            newObject.CustomData = newEdoc.InnerXml
            GartaNiaObject.MergeCustomData(newObject, currentObject, True, Nothing, False)
        End Sub
        ''' <summary>
        ''' These three flags belong to each FieldSetter instance, so instances do not share their
        ''' values. SetField resets them only when it loads the record itself. Save
        ''' recomputes the custom-data and part flags from the snapshots, so only _ObjectChanged
        ''' keeps what the system-field setters wrote until Save reads it.
        ''' </summary>
        Private _CustomDataChanged As Boolean = False
        Private _PartsChanged As Boolean = False
        Private _ObjectChanged As Boolean = False
        ''' <summary>
        ''' Replaces the parts bound to a picker field in the given list, which is edited in place.
        ''' Parts whose FormFieldId equals the field's id are removed first, and then one part per
        ''' PickerData entry is appended through CreatePart. A custom-data element for the field is
        ''' written only when no part was removed: its text is "0" for file fields and empty
        ''' otherwise.
        ''' </summary>
        Private Sub SetPickerValue(provider As Provider, recordId As Integer, tableId As Enums.TableId, fieldValues As SomeTempClasses.MetaFieldValues, currentObject As ICustomData, newObject As ICustomData, field As MetaForms.Field, ByVal partList As GartaNiaObjectList(Of Part.Part))
            'delete pickers by formfieldid

            Dim flag As Boolean = False
            ' The loop walks backwards so that RemoveAt does not shift entries that have not been
            ' checked yet.
            For i As Integer = partList.Count - 1 To 0 Step -1
                If partList(i).FormFieldId = field.FieldId Then
                    partList.RemoveAt(i)
                    flag = True
                End If
            Next
            ' Parts are appended in PickerDataList order, one per entry; an empty list leaves the
            ' field with no parts.
            For Each onePickerData As SomeTempClasses.MetaFieldValues.PickerData In fieldValues.PickerDataList
                Dim pickerPart As Part.Part = CreatePart(provider, recordId, tableId, fieldValues.FieldName, onePickerData)
                partList.Add(pickerPart)
            Next
            ' flag is True once at least one existing part was removed. E.g. a first assignment to
            ' a file field with no prior parts merges <fieldname>0</fieldname>, while a
            ' reassignment that removed old parts writes no custom data.
            If flag = False Then
                Dim oXmlDoc As New System.Xml.XmlDocument
                Dim newXmlDocumentMetadataNode As System.Xml.XmlElement = oXmlDoc.CreateElement("customdata")
                oXmlDoc.AppendChild(newXmlDocumentMetadataNode)
                Dim newGartaNiaMetaDataNode As System.Xml.XmlElement = oXmlDoc.CreateElement(fieldValues.FieldName.ToLower)
                If field.Type = BaseFieldType.File Then
                    newGartaNiaMetaDataNode.InnerText = "0"
                End If
                newXmlDocumentMetadataNode.AppendChild(newGartaNiaMetaDataNode)
                newObject.CustomData = oXmlDoc.InnerXml
                GartaNiaObject.MergeCustomData(newObject, currentObject, True, Nothing, False)
            End If
        End Sub

        ''' <summary>
        ''' Writes a system field straight to storage instead of onto CurrentObject. It loads the
        ''' document, file or notification by recordId, then either saves it at once or calls the
        ''' type-change routine, tagging the write with applicationName and sourceId where the
        ''' called routine accepts them. It returns False only when a document status is rejected;
        ''' other handled cases return True, and unsupported fields or tables throw
        ''' NotImplementedException.
        ''' </summary>
        Private Function SetSystemFieldValue(provider As Provider, recordId As Integer, tableId As Enums.TableId, fieldValues As SomeTempClasses.MetaFieldValues, applicationName As String, sourceId As Integer, ByRef realCurrentObject As ICustomData) As Boolean
            ' Enum.IsDefined with a string is case-sensitive while the Parse below ignores case,
            ' so the name must match the member's casing exactly to get this far; e.g. "statusid"
            ' fails this test when the member is StatusId.
            If [Enum].IsDefined(GetType(MicrosoftOfficeProperty.GartaniaBuiltInField), fieldValues.FieldName) Then
                Dim builtfield As MicrosoftOfficeProperty.GartaniaBuiltInField = [Enum].Parse(GetType(MicrosoftOfficeProperty.GartaniaBuiltInField), fieldValues.FieldName, True)
                If builtfield = MicrosoftOfficeProperty.GartaniaBuiltInField.ConversationField Then
                    SetConversationField(provider, fieldValues, applicationName, sourceId)
                Else
                    Select Case tableId
                        Case Enums.TableId.Document
                            Select Case builtfield
                                Case MicrosoftOfficeProperty.GartaniaBuiltInField.DocumentTypeId_DocumentType
                                    Dim cd As Document = Document.LoadById(provider, recordId, False, False, False, False, False, False, False)
                                    ' CInt throws on non-numeric text before any lookup. When the
                                    ' type id yields no DocumentType, the type is left unchanged
                                    ' and the function still returns True.
                                    Dim dt As DocumentType = DocumentType.LoadById(provider, CInt(fieldValues.FieldValue))
                                    If dt IsNot Nothing Then
                                        ' A database provider gets the internal variant, which
                                        ' carries applicationName and sourceId; any other provider
                                        ' goes through the generic ChangeDocumentType without
                                        ' them.
                                        If TypeOf (provider) Is Fundamentals.Model.Providers.Database.Provider Then
                                            DirectCast(provider.Document, Fundamentals.Model.Providers.Database.Document).ChangeDocumentTypInternal(cd.DocumentTypeId, dt.DocumentTypeId, cd.Id, applicationName, sourceId)
                                        Else
                                            provider.Document.ChangeDocumentType(cd.DocumentTypeId, dt.DocumentTypeId, cd.Id, Enums.CallerSource.General)
                                        End If

                                    End If
                                Case MicrosoftOfficeProperty.GartaniaBuiltInField.StatusId
                                    Dim cd As Document = Document.LoadById(provider, recordId, False, False, False, False, False, False, False)
                                    cd.ApplicationName = applicationName
                                    cd.SourceId = sourceId
                                    ' Only statuses in the list loaded for this document are
                                    ' accepted, and status 0 is accepted even when absent. E.g.
                                    ' with available {5, 7}: 7 is saved, 0 is saved, and 6 returns
                                    ' False with nothing written.
                                    Dim availableStatusList As GartaNiaObjectList(Of DocumentStatus) = DocumentStatus.LoadAvailableStatusList(provider, cd)
                                    Dim newStatus As Integer = CInt(fieldValues.FieldValue)
                                    Dim exist As Boolean = False
                                    If availableStatusList IsNot Nothing AndAlso availableStatusList.Count > 0 Then
                                        For Each ds As DocumentStatus In availableStatusList
                                            If ds.DocumentStatusId = newStatus Then
                                                exist = True
                                                Exit For
                                            End If
                                        Next
                                    End If
                                    If Not exist AndAlso newStatus <> 0 Then
                                        'the proposed status could not be set. Skipp
                                        Return False
                                    Else
                                        cd.Status = CInt(fieldValues.FieldValue)
                                        ' The document is saved immediately with this call's
                                        ' flags, without any comparison against earlier state.
                                        cd.Save(False, False, False, True, False, False, True, True, False, False, Part.Part.CopyPartsFromDocumentToParentFile.NoCopy, False, Integer.MinValue, Enums.CallerSource.General)
                                    End If

                                Case Else
                                    Throw New NotImplementedException(String.Format("SetSystemFieldValue method does not support {0} system field under {1} type", tableId.ToString, tableId.ToString))
                            End Select
                        Case Enums.TableId.File
                            Select Case builtfield
                                Case MicrosoftOfficeProperty.GartaniaBuiltInField.FileTypeId
                                    ' As with document types, a file type id that yields no
                                    ' FileType leaves the file unchanged.
                                    Dim cf As File = File.LoadById(provider, recordId, False, False, True, True, False, False)
                                    Dim ft As FileType = FileType.LoadById(provider, CInt(fieldValues.FieldValue))
                                    If ft IsNot Nothing Then
                                        If TypeOf (provider) Is Fundamentals.Model.Providers.Database.Provider Then
                                            DirectCast(provider.File, Fundamentals.Model.Providers.Database.File).ChangeFileTypeInternal(cf.TypeId, CInt(fieldValues.FieldValue), cf.Id, applicationName, sourceId, Nothing)
                                        Else
                                            File.ChangeFileType(provider, cf.TypeId, CInt(fieldValues.FieldValue), cf.Id)
                                        End If
                                    End If
                                Case MicrosoftOfficeProperty.GartaniaBuiltInField.FileStatusId
                                    Dim cf As File = File.LoadById(provider, recordId, False, False, True, True, False, False)
                                    ' File status is stored without being checked against any list
                                    ' of allowed values, unlike document status above.
                                    cf.Status = CInt(fieldValues.FieldValue)
                                    cf.ApplicationName = applicationName
                                    cf.SourceId = sourceId
                                    cf.Save(False, False, True, False, False, False, "", Enums.CallerSource.General)
                                Case Else
                                    Throw New NotImplementedException(String.Format("SetSystemFieldValue method does not support {0} system field under {1} type", tableId.ToString, tableId.ToString))

                            End Select
                        Case Enums.TableId.Notification
                            If builtfield = MicrosoftOfficeProperty.GartaniaBuiltInField.TaskAssignedTo Then
                                ' The loaded notification is cast to TaskNotification. The
                                ' assignee becomes the RecordId of the last PickerData entry, so
                                ' entries for users 4 and 9 assign the task to 9.
                                Dim tNotif As Notification.TaskNotification = Notification.Notification.LoadById(provider, recordId, False, False, False)
                                If fieldValues.IsValueSet AndAlso fieldValues.PickerDataList.Count > 0 Then
                                    tNotif.AssignedToId = fieldValues.PickerDataList(fieldValues.PickerDataList.Count - 1).RecordId
                                    tNotif.ApplicationName = applicationName
                                    tNotif.SourceId = sourceId
                                    tNotif.Save(True)
                                ElseIf fieldValues.IsSetToClear Then
                                    ' Clearing sets the assignee to 0 and saves without setting
                                    ' applicationName or sourceId.
                                    tNotif.AssignedToId = 0
                                    tNotif.Save(True)
                                End If
                            Else
                                Throw New NotImplementedException(String.Format("SetSystemFieldValue method does not support {0} system field under {1} type", tableId.ToString, tableId.ToString))

                            End If
                        Case Else
                            Throw New NotImplementedException(String.Format("SetSystemFieldValue method does not support {0} type yet", tableId.ToString))
                    End Select
                End If
                ' Reached for every handled case, including when a type lookup found nothing and
                ' no change was made.
                Return True
            Else
                ' Names outside GartaniaBuiltInField throw here rather than being treated as
                ' metafields.
                Throw New NotImplementedException(String.Format("{0} is an invalide system field", fieldValues.FieldName))
            End If
        End Function
        ''' <summary>
        ''' Maintains the conversation list kept in custom data. The existing list is read through
        ''' FieldExtractor as XML, and each child of the first element under /object becomes a
        ''' Conversation. A new entry with the current user, UTC time and FieldValue is then
        ''' appended, while an empty FieldValue instead clears the list. The result is serialised
        ''' and written as a text field named "conversation" via SetTextValue onto
        ''' realCurrentObject, or onto a freshly loaded record when realCurrentObject is Nothing;
        ''' the object is not saved here.
        ''' </summary>
        Private Sub SetTask_Conversation(provider As Provider, recordId As Integer, tableId As Enums.TableId, fieldValues As SomeTempClasses.MetaFieldValues, applicationName As String, sourceId As Integer, ByRef realCurrentObject As ICustomData)
            Dim convCollection As New GartaNiaObjectList(Of Fundamentals.Model.Notification.Conversation)
            Dim oldXmlCOnv As String = New Fundamentals.Model.FieldExtractor(provider, recordId, tableId, System.Globalization.CultureInfo.CurrentCulture.Name, True, True, Nothing).GetSystemFieldValue(Fundamentals.Model.MicrosoftOfficeProperty.GartaniaBuiltInField.ConversationField)
            If Not String.IsNullOrEmpty(oldXmlCOnv) Then
                ' Any parse failure is swallowed, leaving convCollection with whatever entries
                ' were read before the failure, which is none if the XML could not be loaded at
                ' all.
                Try
                    Dim xmlDoc As New System.Xml.XmlDocument
                    xmlDoc.LoadXml(oldXmlCOnv)
                    ' TryCast yields Nothing when /object has no element child; the For Each then
                    ' throws, and the Catch absorbs it.
                    Dim nodeCustomData As System.Xml.XmlElement = TryCast(xmlDoc.SelectSingleNode("/object/*"), System.Xml.XmlElement)
                    For Each nodeRec As System.Xml.XmlElement In nodeCustomData.ChildNodes
                        convCollection.Add(Fundamentals.Model.Notification.Conversation.FromXml(provider, nodeRec))
                    Next
                Catch ex As Exception

                End Try

            End If
            Dim user As Users.User = Users.User.LoadById(provider, provider.UserId, False, False)
            Dim newConv As Notification.Conversation = Notification.Conversation.Create(provider)
            newConv.UserId = provider.UserId
            newConv.Date = DateTime.UtcNow
            If user IsNot Nothing Then
                ' User id -2 is named "Task runner" here; a user without a name, or no user found,
                ' becomes "Unknown User".
                If user.UserId = -2 Then
                    newConv.UserName = "Task runner"
                ElseIf Not String.IsNullOrEmpty(user.UserName) Then
                    newConv.UserName = user.UserName
                Else
                    newConv.UserName = "Unknown User"
                End If
            Else
                newConv.UserName = "Unknown User"
            End If
            ' An empty value wipes all earlier entries rather than adding an empty one; newConv is
            ' then discarded.
            If String.IsNullOrEmpty(fieldValues.FieldValue) Then
                convCollection.Clear()
            Else
                newConv.Text = fieldValues.FieldValue
                convCollection.Add(newConv)
            End If


            ' The serialised list is written as plain text, so the conversation XML ends up
            ' escaped inside the conversation element.
            Dim newMetFVale As New SomeTempClasses.MetaFieldValues(BaseFieldType.Text)
            newMetFVale.FieldValue = convCollection.ToXmlString
            newMetFVale.FieldName = "conversation"

            Dim targetObject As ICustomData
            If realCurrentObject IsNot Nothing Then
                targetObject = realCurrentObject

            Else
                targetObject = GartaNiaObject.LoadICustomDataObjectById(provider, recordId, tableId)
            End If

            ' newObject only carries the fragment into SetTextValue's merge; it is a Document
            ' whatever tableId is.
            Dim newObject As ICustomData = Document.Create(provider)
            If targetObject IsNot Nothing Then
                If TypeOf (targetObject) Is Fundamentals.Interfaces.IAddigionalLogArgumentsSupport Then
                    DirectCast(targetObject, Fundamentals.Interfaces.IAddigionalLogArgumentsSupport).ApplicationName = applicationName
                    DirectCast(targetObject, Fundamentals.Interfaces.IAddigionalLogArgumentsSupport).SourceId = sourceId
                End If
            End If

            SetTextValue(newMetFVale, targetObject, newObject)


        End Sub
        ''' <summary>
        ''' Edits the conversation items of CurrentObject instead of its custom data. An empty
        ''' FieldValue marks every existing item Deleted. Otherwise a new item is added in state New
        ''' with the body, the setter's record and table ids, the current user's display name and
        ''' the UTC time. Objects that do not implement IObjectWithConversations are left untouched.
        ''' </summary>
        Private Sub SetConversationField(provider As Provider, fieldValues As SomeTempClasses.MetaFieldValues, applicationName As String, sourceId As Integer)

            If TypeOf (CurrentObject) Is Interfaces.IObjectWithConversations Then
                If String.IsNullOrEmpty(fieldValues.FieldValue) Then
                    For Each one As Fundamentals.Model.ConversationV2.Conversation In DirectCast(CurrentObject, Interfaces.IObjectWithConversations).ConversationItems
                        one.CreationState = Fundamentals.Model.ConversationV2.Conversation.CreationStateEnum.Deleted
                    Next
                Else
                    Dim newConv As Model.ConversationV2.Conversation = Model.ConversationV2.Conversation.Create(provider)
                    newConv.Body = fieldValues.FieldValue
                    newConv.RecordId = Me.RecordId
                    newConv.TableId = Me.TableId
                    newConv.CreationState = Fundamentals.Model.ConversationV2.Conversation.CreationStateEnum.New
                    newConv.CreatedBy = provider.UserId
                    Dim userName As String = String.Empty
                    Dim user As Users.User = Users.User.LoadById(provider, provider.UserId, False, False)
                    If user IsNot Nothing Then
                        ' User id -2 is shown as "GartaNia", with the same fallbacks as above.
                        If user.UserId = -2 Then
                            userName = "GartaNia"
                        ElseIf Not String.IsNullOrEmpty(user.UserName) Then
                            userName = user.UserName
                        Else
                            userName = "Unknown User"
                        End If
                    Else
                        userName = "Unknown User"
                    End If
                    newConv.CreatedBy_DisplayName = userName
                    newConv.Created = DateTime.UtcNow
                    DirectCast(CurrentObject, Interfaces.IObjectWithConversations).ConversationItems.Add(newConv)
                End If
                ' _ObjectChanged is raised both for additions and for deletions, so Save writes
                ' the object even when its custom data and parts are unchanged.
                _ObjectChanged = True
            End If

        End Sub
        ''' <summary>
        ''' Empties the first element whose tag equals FieldName as given, searching at any depth,
        ''' or its lowercased form when the exact name has no match. It then writes the document
        ''' back and saves the object at once through CustomDataObjectSave, outside Save's change
        ''' comparison. Empty custom data, or no matching element, leaves the object unchanged.
        ''' </summary>
        Private Sub DeleteMetaFielddefenitionFromCustomData(fieldValues As SomeTempClasses.MetaFieldValues, iCustomDataObject As ICustomData)

            If Not String.IsNullOrEmpty(iCustomDataObject.CustomData) Then
                Dim xmlDoc As New System.Xml.XmlDocument
                xmlDoc.LoadXml(iCustomDataObject.CustomData)
                Dim nodeList As System.Xml.XmlNodeList = xmlDoc.GetElementsByTagName(fieldValues.FieldName)
                If nodeList.Count = 0 Then
                    nodeList = xmlDoc.GetElementsByTagName(fieldValues.FieldName.ToLower)
                End If

                ' The body runs at most once: it changes the first match and returns.
                For Each node As System.Xml.XmlElement In nodeList
                    node.InnerText = ""
                    iCustomDataObject.CustomData = xmlDoc.OuterXml
                    iCustomDataObject.CustomDataObjectSave()
                    Exit Sub
                Next
            End If
        End Sub

        ''' <summary>
        ''' Removes every part whose FieldName equals fieldName, walking backwards so that removals
        ''' do not skip entries.
        ''' </summary>
        Private Sub DeleteMetaFieldPartsFromPartList(fieldName As String, partList As GartaNiaObjectList(Of Part.Part))
            For i As Integer = partList.Count - 1 To 0 Step -1
                If partList(i).FieldName = fieldName Then
                    partList.RemoveAt(i)
                End If
            Next
        End Sub
        ''' <summary>
        ''' Builds a part that links the owner record (tableId, recordId) to the picked record
        ''' (pickerData.TableId, RecordId) under fieldName. For company, person, user and tree picks
        ''' it loads the picked record, copies its display name and hands the loaded object to the
        ''' typed part. Picks from other tables get only the ids. Returns Nothing when
        ''' Part.CreatePart produces no part for the picked table.
        ''' </summary>
        Public Shared Function CreatePart(provider As Provider, recordId As Integer, tableId As Enums.TableId, fieldName As String, pickerData As SomeTempClasses.MetaFieldValues.PickerData) As Part.Part
            Dim newPart As Part.Part = Part.Part.CreatePart(provider, pickerData.TableId)
            If newPart IsNot Nothing Then
                newPart.TableId = tableId
                newPart.RecordId = recordId
                newPart.PartTableId = pickerData.TableId
                newPart.PartRecordId = pickerData.RecordId
                newPart.FieldName = fieldName

                If pickerData.TableId = Enums.TableId.Company Then
                    ' Precondition: the picked record loads, and CreatePart produced the matching
                    ' typed part for its table; otherwise the DisplayName read or the casts throw.
                    ' The same holds for the person, user and group branches below.
                    Dim contact As AddressBook.Contact = AddressBook.Contact.LoadById(provider, pickerData.RecordId, False, False)
                    newPart.DisplayName = contact.DisplayName
                    CType(newPart, Part.CompanyPart)(True) = CType(contact, AddressBook.Company)
                End If
                If pickerData.TableId = Enums.TableId.Person Then
                    Dim contact As AddressBook.Contact = AddressBook.Contact.LoadById(provider, pickerData.RecordId, False, False)
                    newPart.DisplayName = contact.DisplayName
                    CType(newPart, Part.PersonPart)(True) = CType(contact, AddressBook.Person)
                End If
                If pickerData.TableId = Enums.TableId.User Then
                    Dim user As Users.User = Users.User.LoadById(provider, pickerData.RecordId, False, False)
                    newPart.DisplayName = user.UserName
                    CType(newPart, Part.UserPart)(True) = user
                End If
                ' Tree picks are loaded as groups, and the group's Name becomes the part's display
                ' name.
                If pickerData.TableId = Enums.TableId.Tree Then
                    Dim group As Users.Group = Users.Group.LoadById(provider, pickerData.RecordId)
                    newPart.DisplayName = group.Name
                    CType(newPart, Part.GroupPart).Group = group
                End If
                Return newPart
            Else
                Return Nothing
            End If
        End Function

        Private _DatabaseProvider As Provider
        ''' <summary>
        ''' _RecordId is assigned only by the record-bound constructor; the object-bound constructor
        ''' leaves it 0, while both constructors set _TableId.
        ''' </summary>
        Private _RecordId As Integer
        Private _TableId As Enums.TableId

        Private ReadOnly Property DatabaseProvider As Provider
            Get
                Return _DatabaseProvider
            End Get
        End Property

        Private ReadOnly Property RecordId As Integer
            Get
                Return _RecordId
            End Get
        End Property

        Private ReadOnly Property TableId As Enums.TableId
            Get
                Return _TableId
            End Get
        End Property

        ''' <summary>
        ''' Record-bound constructor: nothing is loaded here. The first SetField call loads the
        ''' object from these three values and takes the snapshots.
        ''' </summary>
        Public Sub New(databaseProvider As Provider, recordId As Integer, tableId As Enums.TableId)
            _DatabaseProvider = databaseProvider
            _RecordId = recordId
            _TableId = tableId
        End Sub

        ''' <summary>
        ''' The object being edited. It is Nothing until SetField loads it in record-bound mode, and
        ''' it is replaced by a freshly loaded instance after a document or file type change.
        ''' </summary>
        Private Property CurrentObject As ICustomData

        ''' <summary>
        ''' Set when a type change has saved and reloaded CurrentObject; Save returns it when it
        ''' finds nothing else to write.
        ''' </summary>
        Private _DocOrFileTypeChanged As Boolean = False

        ''' <summary>
        ''' Snapshots of the state before the first change; Save compares the live custom data and
        ''' part list with them to decide whether to write.
        ''' </summary>
        Private Property InitialCustomData As String
        Private Property InitialPartList As GartaNiaObjectList(Of Part.Part)

        Private _DirtyFields As GartaNiaDictionary(Of String, Object)

        ''' <summary>
        ''' The getter creates an empty dictionary on first read, and again after Nothing was
        ''' assigned, so it never returns Nothing. Its entries are merged into CurrentObject's
        ''' custom data before each metafield write in SetMetafieldValue.
        ''' </summary>
        Public Property DirtyFields As GartaNiaDictionary(Of String, Object)
            Get
                If _DirtyFields Is Nothing Then
                    _DirtyFields = New GartaNiaDictionary(Of String, Object)
                End If
                Return _DirtyFields
            End Get
            Set(value As GartaNiaDictionary(Of String, Object))
                _DirtyFields = value
            End Set
        End Property

        ''' <summary>
        ''' Object-bound constructor for an object the caller already holds. The table id comes from
        ''' the object's runtime type, checked in sequence, and the object's current parts are
        ''' copied into InitialPartList. A type not listed leaves _TableId at its default and
        ''' InitialPartList empty. setValueToOriginalObject makes SetMetafieldValue assign the
        ''' edited part list back to the object for picker fields.
        ''' </summary>
        Public Sub New(provider As Provider, currentObject As ICustomData, setValueToOriginalObject As Boolean)
            _DatabaseProvider = provider
            _CurrentObject = currentObject
            _SetValueToOriginalObject = setValueToOriginalObject

            InitialPartList = New GartaNiaObjectList(Of Part.Part)
            Dim partList As GartaNiaObjectList(Of Part.Part) = Nothing
            If TypeOf (currentObject) Is Document Then
                _TableId = TableId.Document
                partList = DirectCast(currentObject, Document).PartList
            End If
            If TypeOf (currentObject) Is File Then
                _TableId = TableId.File
                partList = DirectCast(currentObject, File).PartList
            End If
            If TypeOf (currentObject) Is AddressBook.Person Then
                _TableId = TableId.Person
                partList = DirectCast(currentObject, AddressBook.Person).PartList
            End If
            If TypeOf (currentObject) Is AddressBook.Company Then
                _TableId = TableId.Company
                partList = DirectCast(currentObject, AddressBook.Company).PartList
            End If
            If TypeOf (currentObject) Is Notification.Notification Then
                _TableId = TableId.Notification
                partList = DirectCast(currentObject, Notification.Notification).PartList
            End If

            If TypeOf (currentObject) Is WFForm.FormData Then
                _TableId = TableId.WFForm
                partList = DirectCast(currentObject, WFForm.FormData).PartList
            End If

            If partList IsNot Nothing Then
                For Each onePart As Part.Part In partList
                    InitialPartList.Add(onePart)
                Next
            End If

        End Sub
        Private _SetValueToOriginalObject As Boolean = False
        ''' <summary>
        ''' Use this function to set filed value on an object (Document, File, ...), you can set more than one property by this function
        ''' </summary>
        ''' <param name="item"></param>
        Public Sub SetField(item As SomeTempClasses.MetaFieldValues, ByRef outputGartaniaObject As GartaNiaObject)
            ' Only the first call on a record-bound setter loads the object; later calls reuse
            ' CurrentObject, so the snapshots reflect the state before any change. On an
            ' object-bound setter this block is skipped.
            If Me.CurrentObject Is Nothing Then
                Me.CurrentObject = GartaNiaObject.LoadICustomDataObjectById(Me.DatabaseProvider, Me.RecordId, Me.TableId)
                _CustomDataChanged = False
                _PartsChanged = False
                _ObjectChanged = False
                ' Precondition: the record exists. A failed load leaves CurrentObject Nothing, and
                ' reading its CustomData throws.
                InitialCustomData = Me.CurrentObject.CustomData
                InitialPartList = New GartaNiaObjectList(Of Part.Part)
                Dim partList As GartaNiaObjectList(Of Part.Part) = Nothing

                If TableId = TableId.Document Then
                    partList = DirectCast(CurrentObject, Document).PartList
                End If
                If TableId = TableId.File Then
                    partList = DirectCast(CurrentObject, File).PartList
                End If
                If TableId = TableId.Person Then
                    partList = DirectCast(CurrentObject, AddressBook.Person).PartList
                End If
                If TableId = TableId.Company Then
                    partList = DirectCast(CurrentObject, AddressBook.Company).PartList
                End If
                If TableId = TableId.Notification Then
                    partList = DirectCast(CurrentObject, Notification.Notification).PartList
                End If

                If TableId = TableId.WFForm Then
                    partList = DirectCast(CurrentObject, WFForm.FormData).PartList
                End If

                ' partList stays Nothing for a table id not listed above, and the loop then
                ' throws.
                For Each onePart As Part.Part In partList
                    InitialPartList.Add(onePart)
                Next

            End If
            ' Items with neither flag still hand back the current object through
            ' outputGartaniaObject.
            If item.IsValueSet OrElse item.IsSetToClear Then
                If item.BaseFieldType = BaseFieldType.SystemField Then
                    SetSystemFieldValue(item)
                Else
                    SetMetafieldValue(item)
                End If
            End If
            ' DirectCast requires the current object to derive from GartaNiaObject.
            outputGartaniaObject = DirectCast(Me.CurrentObject, GartaNiaObject)
        End Sub

        ''' <summary>
        ''' Copies the log arguments onto the current object when it supports them. An empty
        ''' applicationName or a not-yet-loaded object makes this a no-op, so on a record-bound
        ''' setter it has an effect only after the first SetField.
        ''' </summary>
        Public Sub SetLogArguments(applicationName As String, sourceId As Integer)
            If Not String.IsNullOrEmpty(applicationName) Then
                If CurrentObject IsNot Nothing Then
                    If TypeOf (Me.CurrentObject) Is Fundamentals.Interfaces.IAddigionalLogArgumentsSupport Then
                        DirectCast(CurrentObject, Fundamentals.Interfaces.IAddigionalLogArgumentsSupport).ApplicationName = applicationName
                        DirectCast(CurrentObject, Fundamentals.Interfaces.IAddigionalLogArgumentsSupport).SourceId = sourceId
                    End If
                End If
            End If
        End Sub
        ''' <summary>
        ''' save the current object with all changes. returns True and updates returns object if document or file type changed
        ''' </summary>
        ''' <returns></returns>
        Public Function Save(Optional userId As Integer = -2) As Boolean


            ' The live part list is chosen by table id. For any other id it stays Nothing, and
            ' PartDataChanged below throws when it reads its Count.
            Dim partList As GartaNiaObjectList(Of Part.Part) = Nothing
            If Me.TableId = TableId.Document Then
                partList = DirectCast(Me.CurrentObject, Document).PartList
            End If
            If Me.TableId = TableId.File Then
                partList = DirectCast(Me.CurrentObject, File).PartList
            End If
            If Me.TableId = TableId.Person Then
                partList = DirectCast(Me.CurrentObject, AddressBook.Person).PartList
            End If
            If Me.TableId = TableId.Company Then
                partList = DirectCast(Me.CurrentObject, AddressBook.Company).PartList
            End If
            If Me.TableId = TableId.Notification Then
                partList = DirectCast(Me.CurrentObject, Notification.Notification).PartList
            End If
            If Me.TableId = TableId.WFForm Then
                partList = DirectCast(Me.CurrentObject, WFForm.FormData).PartList
            End If

            ' E.g. a field changed from "A" to "B" and back to "A" compares equal to the snapshot,
            ' so with no part or object change nothing is written.
            _CustomDataChanged = Not CompareCustomData(_InitialCustomData, CurrentObject.CustomData)
            _PartsChanged = PartDataChanged(_InitialPartList, partList)

            ' Any of the three flags leads to the save branch for the current table, and each
            ' branch returns True. Only the document and file saves are told whether parts
            ' changed.
            If _PartsChanged Or _ObjectChanged Or _CustomDataChanged Then
                If Me.TableId = TableId.Document Then
                    DirectCast(Me.CurrentObject, Document).Save(_PartsChanged, False, False, False, False, False, True, True, False, False, Part.Part.CopyPartsFromDocumentToParentFile.NoCopy, False, userId, Enums.CallerSource.General)
                    Return True
                End If
                If Me.TableId = TableId.File Then
                    DirectCast(Me.CurrentObject, File).Save(_PartsChanged, False, False, False, False, False, String.Empty, Enums.CallerSource.General)
                    Return True
                End If
                If Me.TableId = TableId.Person Then
                    DirectCast(Me.CurrentObject, AddressBook.Person).Save(False, True, String.Empty, userId, Enums.CallerSource.General)
                    Return True
                End If
                If Me.TableId = TableId.Company Then
                    DirectCast(Me.CurrentObject, AddressBook.Company).Save(False, True, String.Empty, userId, Enums.CallerSource.General)
                    Return True
                End If


                If Me.TableId = TableId.WFForm Then
                    DirectCast(Me.CurrentObject, WFForm.FormData).Save()
                    Return True
                End If
                If Me.TableId = TableId.Notification Then
                    DirectCast(Me.CurrentObject, Notification.Notification).Save(False)
                    Return True
                End If
            End If
            ' Reached when nothing changed or the table id has no save branch. It returns True
            ' only if a type change already called Save and reloaded the object.
            Return _DocOrFileTypeChanged
        End Function

        ''' <summary>
        ''' Writes one non-system field. The definition comes from item.Tag when it holds a
        ''' MetaForms.Field, and is otherwise loaded by name; a missing definition makes the call a
        ''' no-op. DirtyFields entries are merged into CurrentObject first. The field's base type
        ''' then picks the writer: scalar types merge a fragment through the setters above, picker
        ''' types edit the object's part list, and links rewrite or clear the stored link.
        ''' </summary>
        Private Sub SetMetafieldValue(fieldValues As SomeTempClasses.MetaFieldValues)
            Dim partList As GartaNiaObjectList(Of Part.Part)
            If CurrentObject IsNot Nothing Then
                Dim field As MetaForms.Field
                If Not fieldValues.Tag Is Nothing AndAlso TypeOf (fieldValues.Tag) Is MetaForms.Field Then
                    field = DirectCast(fieldValues.Tag, MetaForms.Field)
                Else
                    field = MetaForms.Field.LoadByName(Me.DatabaseProvider, fieldValues.FieldName)

                End If
                If field IsNot Nothing Then

                    Dim newObject As ICustomData = Document.Create(DatabaseProvider)
                    If Me.DirtyFields IsNot Nothing AndAlso Me.DirtyFields.Count > 0 Then
                        Dim tmp As ICustomData = Document.Create(DatabaseProvider)
                        Dim xmlDoc As New System.Xml.XmlDocument
                        Dim newXmlDocumentMetadataNode As System.Xml.XmlElement = xmlDoc.CreateElement("customdata")
                        xmlDoc.AppendChild(newXmlDocumentMetadataNode)
                        For Each de As KeyValuePair(Of String, Object) In Me.DirtyFields
                            ' Keys may carry square brackets, which are stripped before
                            ' lowercasing; e.g. "[Amount]" with value 12 becomes
                            ' <amount>12</amount>. Each value goes through ToString, so a Nothing
                            ' value throws.
                            Dim name As String = de.Key.TrimStart("[").TrimEnd("]").ToLower
                            Dim appendChid As System.Xml.XmlElement = xmlDoc.CreateElement(name)
                            appendChid.InnerText = de.Value.ToString
                            newXmlDocumentMetadataNode.AppendChild(appendChid)
                        Next
                        tmp.CustomData = xmlDoc.InnerXml
                        GartaNiaObject.MergeCustomData(tmp, Me.CurrentObject, True, Nothing, False)
                    End If
                    Select Case field.Type
                        Case Enums.Designer.BaseFieldType.List
                            ' For most types a clear is applied only when no value is set at the
                            ' same time; when both flags are set, the value wins.
                            If fieldValues.IsSetToClear AndAlso Not fieldValues.IsValueSet Then
                                ClearValue(fieldValues, CurrentObject, newObject)
                            End If
                            If fieldValues.IsValueSet Then
                                SetComboboxValue(DatabaseProvider, fieldValues, CurrentObject, newObject)
                            End If
                        Case Enums.Designer.BaseFieldType.Double
                            If fieldValues.IsSetToClear AndAlso Not fieldValues.IsValueSet Then
                                ClearValue(fieldValues, CurrentObject, newObject)
                            End If
                            If fieldValues.IsValueSet Then
                                SetDoubleValue(fieldValues, CurrentObject, newObject)
                            End If
                        Case Enums.Designer.BaseFieldType.[Integer]
                            If fieldValues.IsSetToClear AndAlso Not fieldValues.IsValueSet Then
                                ' Integer and money fields are cleared by writing "0" rather than
                                ' empty text, and the item's FieldValue is overwritten with "0", a
                                ' change the caller can see.
                                fieldValues.FieldValue = "0"
                                SetIntegerValue(fieldValues, CurrentObject, newObject)
                            End If
                            If fieldValues.IsValueSet Then
                                SetIntegerValue(fieldValues, CurrentObject, newObject)
                            End If
                        ' Bit fields clear to empty text but take values through SetIntegerValue,
                        ' so the text is stored as given, e.g. "1" or "True".
                        Case Enums.Designer.BaseFieldType.Bit
                            If fieldValues.IsSetToClear AndAlso Not fieldValues.IsValueSet Then
                                ClearValue(fieldValues, CurrentObject, newObject)
                            End If
                            If fieldValues.IsValueSet Then
                                SetIntegerValue(fieldValues, CurrentObject, newObject)
                            End If
                        Case Enums.Designer.BaseFieldType.Money
                            If fieldValues.IsSetToClear AndAlso Not fieldValues.IsValueSet Then
                                fieldValues.FieldValue = "0"
                                SetIntegerValue(fieldValues, CurrentObject, newObject)
                            End If
                            If fieldValues.IsValueSet Then
                                SetIntegerValue(fieldValues, CurrentObject, newObject)
                            End If
                        Case Enums.Designer.BaseFieldType.Percentage
                            If fieldValues.IsSetToClear AndAlso Not fieldValues.IsValueSet Then
                                ClearValue(fieldValues, CurrentObject, newObject)
                            End If
                            If fieldValues.IsValueSet Then
                                SetIntegerValue(fieldValues, CurrentObject, newObject)
                            End If
                        Case Enums.Designer.BaseFieldType.String, Enums.Designer.BaseFieldType.Text 'base type
                            If fieldValues.IsSetToClear AndAlso Not fieldValues.IsValueSet Then
                                ClearValue(fieldValues, CurrentObject, newObject)
                            End If
                            If fieldValues.IsValueSet Then
                                SetTextValue(fieldValues, CurrentObject, newObject)
                            End If
                        ' For each supported table the same steps run. The parts are snapshotted
                        ' as XML, and this field's parts are removed on clear. SetPickerValue then
                        ' runs unless CheckPartExist finds every pick already bound. _PartsChanged
                        ' is raised when the XML differs from the snapshot.
                        Case Enums.Designer.BaseFieldType.File, Enums.Designer.BaseFieldType.Picker, Enums.Designer.BaseFieldType.FormPicker 'base type
                            Select Case Me.TableId
                                ' Person, Pickers and Company ids are all handled as
                                ' AddressBook.Contact, so the current object must be a Contact for
                                ' these ids.
                                Case TableId.Person, TableId.Pickers, TableId.Company
                                    Dim contact As AddressBook.Contact = CType(CurrentObject, AddressBook.Contact)
                                    partList = contact.PartList
                                    Dim backupPartList As String = partList.ToXmlString
                                    If fieldValues.IsSetToClear Then
                                        DeleteMetaFieldPartsFromPartList(field.Name, partList)
                                    End If
                                    ' CheckPartExist returning True means there is nothing to do;
                                    ' e.g. picking users 4 and 9 when both are already bound to
                                    ' this field skips SetPickerValue.
                                    If fieldValues.IsValueSet AndAlso Not CheckPartExist(RecordId, CInt(TableId), field.FieldId, fieldValues, partList) Then
                                        SetPickerValue(DatabaseProvider, RecordId, TableId, fieldValues, CurrentObject, newObject, field, partList)
                                    End If
                                    _PartsChanged = _PartsChanged Or Not (contact.PartList.ToXmlString = backupPartList)
                                Case TableId.Document
                                    Dim doc As Document = CType(CurrentObject, Document)
                                    partList = doc.PartList
                                    Dim backupPartList As String = partList.ToXmlString
                                    If fieldValues.IsSetToClear Then
                                        DeleteMetaFieldPartsFromPartList(field.Name, partList)
                                    End If
                                    If fieldValues.IsValueSet AndAlso Not CheckPartExist(RecordId, CInt(TableId), field.FieldId, fieldValues, partList) Then
                                        SetPickerValue(DatabaseProvider, RecordId, TableId, fieldValues, CurrentObject, newObject, field, partList)

                                    End If
                                    _PartsChanged = _PartsChanged Or Not (doc.PartList.ToXmlString = backupPartList)
                                Case TableId.File
                                    Dim fil As File = CType(CurrentObject, File)
                                    partList = fil.PartList
                                    Dim backupPartList As String = partList.ToXmlString
                                    If fieldValues.IsSetToClear Then
                                        DeleteMetaFieldPartsFromPartList(field.Name, partList)
                                    End If
                                    If fieldValues.IsValueSet AndAlso Not CheckPartExist(RecordId, CInt(TableId), field.FieldId, fieldValues, partList) Then
                                        SetPickerValue(DatabaseProvider, RecordId, TableId, fieldValues, CurrentObject, newObject, field, partList)
                                    End If
                                    _PartsChanged = _PartsChanged Or Not (fil.PartList.ToXmlString = backupPartList)
                                Case TableId.WFForm
                                    Dim formData As WFForm.FormData = CType(CurrentObject, WFForm.FormData)
                                    partList = formData.PartList
                                    Dim backupPartList As String = partList.ToXmlString
                                    If fieldValues.IsSetToClear Then
                                        DeleteMetaFieldPartsFromPartList(field.Name, partList)
                                    End If
                                    If fieldValues.IsValueSet AndAlso Not CheckPartExist(RecordId, CInt(TableId), field.FieldId, fieldValues, partList) Then
                                        SetPickerValue(DatabaseProvider, RecordId, TableId, fieldValues, CurrentObject, newObject, field, partList)
                                        ' For forms and notifications, _PartsChanged is updated
                                        ' only when SetPickerValue ran; a clear-only change is
                                        ' left to Save's own comparison.
                                        _PartsChanged = _PartsChanged Or Not (formData.PartList.ToXmlString = backupPartList)
                                    End If

                                Case TableId.Notification
                                    If field IsNot Nothing Then
                                        Dim notify As Notification.Notification = CType(CurrentObject, Notification.Notification)
                                        partList = notify.PartList
                                        Dim backupPartList As String = partList.ToXmlString
                                        If fieldValues.IsSetToClear Then
                                            DeleteMetaFieldPartsFromPartList(field.Name, partList)
                                        End If
                                        If fieldValues.IsValueSet AndAlso Not CheckPartExist(RecordId, CInt(TableId), field.FieldId, fieldValues, partList) Then
                                            SetPickerValue(DatabaseProvider, RecordId, TableId, fieldValues, CurrentObject, newObject, field, partList)
                                            _PartsChanged = _PartsChanged Or Not (notify.PartList.ToXmlString = backupPartList)
                                        End If
                                    End If
                                Case Else
                                    ' Any other table id with a picker-type field throws.
                                    Throw New NotImplementedException(String.Format("{0} system field is not supported under {1} type", field.Type.ToString, Me.TableId.ToString))
                            End Select
                        Case Enums.Designer.BaseFieldType.Link
                            If fieldValues.IsSetToClear AndAlso Not fieldValues.IsValueSet Then
                                ' Clearing a link empties the stored element and saves the object
                                ' immediately, outside Save.
                                DeleteMetaFielddefenitionFromCustomData(fieldValues, CurrentObject)
                            End If
                            If fieldValues.IsValueSet Then
                                SetLinkValue(fieldValues, CurrentObject, newObject)
                            End If
                        Case Enums.Designer.BaseFieldType.ItemSelector
                            ' Item selectors apply the clear even when a value is set too, so the
                            ' clear fragment is merged first and the value fragment after it.
                            If fieldValues.IsSetToClear Then
                                ClearValue(fieldValues, CurrentObject, newObject)
                            End If
                            If fieldValues.IsValueSet Then
                                SetItemSelectorValue(fieldValues, CurrentObject, newObject)
                            End If

                    End Select
                    ' With setValueToOriginalObject, the edited list is assigned back through
                    ' IObjectWithParts, so the current object must implement that interface.
                    If _SetValueToOriginalObject Then
                        Select Case field.Type
                            Case BaseFieldType.File, BaseFieldType.Picker, BaseFieldType.FormPicker
                                DirectCast(CurrentObject, Interfaces.IObjectWithParts).PartList = partList
                        End Select
                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' Instance path for system fields. Changes are made on CurrentObject and recorded in
        ''' _ObjectChanged for Save, except type changes and file locks, which reach storage at
        ''' once. Values that fail validation, such as a status outside the available list or an
        ''' unknown or disabled discarding code, are ignored without error, while unsupported fields
        ''' or tables throw NotImplementedException.
        ''' </summary>
        Private Sub SetSystemFieldValue(fieldValues As SomeTempClasses.MetaFieldValues)
            ' This is the same case-sensitive IsDefined test as in the function above, so the
            ' field name must match the member's casing.
            If [Enum].IsDefined(GetType(MicrosoftOfficeProperty.GartaniaBuiltInField), fieldValues.FieldName) Then
                Dim builtfield As MicrosoftOfficeProperty.GartaniaBuiltInField = [Enum].Parse(GetType(MicrosoftOfficeProperty.GartaniaBuiltInField), fieldValues.FieldName, True)

                If builtfield = MicrosoftOfficeProperty.GartaniaBuiltInField.ConversationField Then
                    ' Nothing passed for the Integer sourceId becomes 0.
                    SetConversationField(DatabaseProvider, fieldValues, "", Nothing)
                Else
                    Select Case TableId
                        Case Enums.TableId.Document
                            Select Case builtfield
                                Case MicrosoftOfficeProperty.GartaniaBuiltInField.StatusId
                                    Dim currentDocumentObject As Document = DirectCast(CurrentObject, Document)
                                    Dim availableStatusList As GartaNiaObjectList(Of DocumentStatus) = DocumentStatus.LoadAvailableStatusList(DatabaseProvider, currentDocumentObject)
                                    Dim newStatus As Integer = CInt(fieldValues.FieldValue)
                                    Dim exist As Boolean = False
                                    If availableStatusList IsNot Nothing AndAlso availableStatusList.Count > 0 Then
                                        For Each ds As DocumentStatus In availableStatusList
                                            If ds.DocumentStatusId = newStatus Then
                                                exist = True
                                                Exit For
                                            End If
                                        Next
                                    End If
                                    ' The flag is raised only when the status actually differs;
                                    ' e.g. setting 7 on a document already at 7 leaves
                                    ' _ObjectChanged as it was.
                                    If exist OrElse newStatus = 0 Then
                                        _ObjectChanged = _ObjectChanged Or Not currentDocumentObject.Status = newStatus
                                        currentDocumentObject.Status = newStatus

                                    End If

                                Case MicrosoftOfficeProperty.GartaniaBuiltInField.DocumentTypeId_DocumentType
                                    Dim currentDocumentObject As Document = DirectCast(CurrentObject, Document)
                                    Dim dt As DocumentType = DocumentType.LoadById(DatabaseProvider, CInt(fieldValues.FieldValue))
                                    If dt IsNot Nothing AndAlso currentDocumentObject.DocumentTypeId <> dt.DocumentTypeId Then
                                        ' Pending changes are saved first, because CurrentObject
                                        ' is replaced by a reloaded instance below and edits held
                                        ' only by the old instance would not reach storage.
                                        Save()
                                        Document.ChangeDocumentType(DatabaseProvider, currentDocumentObject.DocumentTypeId, dt.DocumentTypeId, currentDocumentObject.Id, Enums.CallerSource.General)
                                        ' After the reload, InitialCustomData and InitialPartList
                                        ' still describe the object as it was before the change,
                                        ' and the next Save compares the new instance against
                                        ' them.
                                        CurrentObject = Document.LoadById(DatabaseProvider, currentDocumentObject.Id, True, False, False, False, False, False, False)
                                        _DocOrFileTypeChanged = True
                                    End If
                                Case MicrosoftOfficeProperty.GartaniaBuiltInField.DocumentDirection
                                    ' Direction is written without validation and always marks the
                                    ' object changed, even when the value is the same.
                                    DirectCast(Me.CurrentObject, Document).DocumentDirectionInt = CInt(fieldValues.FieldValue)
                                    _ObjectChanged = True
                                Case MicrosoftOfficeProperty.GartaniaBuiltInField.AutomaticDiscardingCode
                                    Dim currentDocumentObject As Document = DirectCast(CurrentObject, Document)
                                    Dim activeCodes As GartaNiaObjectList(Of AutomaticDiscardingCode) = AutomaticDiscardingCode.LoadAll(DatabaseProvider)
                                    Dim newCode As Integer = CInt(fieldValues.FieldValue)
                                    ' A document code must appear in the loaded list and be
                                    ' enabled; 0 is not treated as a clear here, unlike the file
                                    ' branch below.
                                    If activeCodes.Where(Function(x) x.Enabled AndAlso x.AutomaticDiscardingCodeId = newCode).Count > 0 Then
                                        _ObjectChanged = _ObjectChanged Or Not currentDocumentObject.AutomaticDiscardingCodeId = newCode
                                        currentDocumentObject.AutomaticDiscardingCodeId = newCode

                                    End If
                                Case Else
                                    Throw New NotImplementedException(String.Format("SetSystemFieldValue method does not support {0} system field under {1} type", TableId.ToString, TableId.ToString))
                            End Select

                        Case Enums.TableId.File
                            Select Case builtfield
                                Case MicrosoftOfficeProperty.GartaniaBuiltInField.FileStatusId
                                    Dim f As File = DirectCast(CurrentObject, File)
                                    _ObjectChanged = _ObjectChanged Or Not f.Status = CInt(fieldValues.FieldValue)
                                    f.Status = CInt(fieldValues.FieldValue)
                                Case MicrosoftOfficeProperty.GartaniaBuiltInField.FileTypeId
                                    Dim fi As File = DirectCast(CurrentObject, File)
                                    Dim ft As FileType = FileType.LoadById(DatabaseProvider, CInt(fieldValues.FieldValue))
                                    If ft IsNot Nothing AndAlso fi.TypeId <> ft.FileTypeId Then
                                        ' As with document types, pending changes are saved before
                                        ' the type changes and the file is reloaded.
                                        Save()
                                        _ObjectChanged = _ObjectChanged Or Not fi.TypeId = ft.FileTypeId
                                        File.ChangeFileType(DatabaseProvider, fi.TypeId, CInt(fieldValues.FieldValue), fi.Id)
                                        CurrentObject = File.LoadById(DatabaseProvider, fi.Id, True, False, True, True, False, False)
                                        _DocOrFileTypeChanged = True
                                    End If
                                Case MicrosoftOfficeProperty.GartaniaBuiltInField.AutomaticDiscardingCode
                                    Dim currentFileObject As File = DirectCast(CurrentObject, File)
                                    Dim activeCodes As GartaNiaObjectList(Of AutomaticDiscardingCode) = AutomaticDiscardingCode.LoadAll(DatabaseProvider)
                                    Dim newCode As Integer = CInt(fieldValues.FieldValue)
                                    ' 0 clears the code without consulting the list. Any other
                                    ' value must be an enabled code in it; e.g. 3 is stored only
                                    ' if code 3 is present and Enabled.
                                    If newCode = 0 Then
                                        _ObjectChanged = _ObjectChanged Or Not currentFileObject.AutomaticDiscardingCodeId = newCode
                                        currentFileObject.AutomaticDiscardingCodeId = 0
                                    ElseIf activeCodes.Where(Function(x) x.Enabled AndAlso x.AutomaticDiscardingCodeId = newCode).Count > 0 Then
                                        _ObjectChanged = _ObjectChanged Or Not currentFileObject.AutomaticDiscardingCodeId = newCode
                                        currentFileObject.AutomaticDiscardingCodeId = newCode
                                    End If


                                Case MicrosoftOfficeProperty.GartaniaBuiltInField.Locked
                                    Dim fi As File = DirectCast(CurrentObject, File)
                                    ' CBool accepts "True"/"False" and numeric strings, with
                                    ' nonzero meaning True. Lock or Unlock is called only when the
                                    ' state differs, and it acts on storage directly without
                                    ' touching _ObjectChanged.
                                    Dim newLockStatus As Boolean = CBool(fieldValues.FieldValue)
                                    If newLockStatus AndAlso Not fi.Locked Then
                                        File.Lock(DatabaseProvider, fi.Id)
                                    ElseIf Not newLockStatus AndAlso fi.Locked Then
                                        File.Unlock(DatabaseProvider, fi.Id)
                                    End If

                                Case Else
                                    Throw New NotImplementedException(String.Format("SetSystemFieldValue method does not support {0} system field under {1} type", TableId.ToString, TableId.ToString))
                            End Select
                        Case Enums.TableId.Notification

                            If builtfield = MicrosoftOfficeProperty.GartaniaBuiltInField.TaskAssignedTo Then
                                ' Requires CurrentObject to be a TaskNotification. As in the
                                ' function above, the last PickerData entry's RecordId becomes the
                                ' assignee.
                                Dim tNotif As Notification.TaskNotification = DirectCast(CurrentObject, Notification.TaskNotification)
                                If fieldValues.IsValueSet AndAlso fieldValues.PickerDataList.Count > 0 Then
                                    tNotif.AssignedToId = fieldValues.PickerDataList(fieldValues.PickerDataList.Count - 1).RecordId
                                    _ObjectChanged = True
                                ElseIf fieldValues.IsSetToClear Then
                                    tNotif.AssignedToId = 0
                                    _ObjectChanged = True
                                End If
                            Else
                                Throw New NotImplementedException(String.Format("SetSystemFieldValue method does not support {0} system field under {1} type", TableId.ToString, TableId.ToString))
                            End If
                        Case Else
                            Throw New NotImplementedException(String.Format("SetSystemFieldValue method does not support {0} type yet", TableId.ToString))
                    End Select
                End If
            Else
                Throw New NotImplementedException(String.Format("{0} is an invalide system field", fieldValues.FieldName))
            End If
        End Sub


        Private Property SourceId As Integer = 0
        Private Property ApplicationName As String = String.Empty

        ''' <summary>
        ''' Counts matches between parts already bound to this record and field and the picked
        ''' records, returning True when the count equals the number of picks. E.g. picks {user 4,
        ''' user 9} with both bound gives 2 = 2 and True; with only user 4 bound, 1 ≠ 2 gives False.
        ''' An empty pick list gives 0 = 0 and True.
        ''' </summary>
        Private Function CheckPartExist(recordId As Integer, tableId As Integer, fieldId As Integer, fieldValues As SomeTempClasses.MetaFieldValues, partList As GartaNiaObjectList(Of Part.Part)) As Boolean
            Dim count As Integer = 0
            For Each onePart As Part.Part In partList
                If onePart.RecordId = recordId AndAlso CInt(onePart.TableId) = tableId AndAlso onePart.FormFieldId = fieldId Then
                    For Each onePickerData As SomeTempClasses.MetaFieldValues.PickerData In fieldValues.PickerDataList
                        If onePart.PartRecordId = onePickerData.RecordId AndAlso onePart.PartTableId = onePickerData.TableId Then
                            count += 1
                        End If
                    Next

                End If
            Next
            If fieldValues.PickerDataList.Count = count Then
                'The part exist
                Return True
            Else
                'The part doesn't exist
                Return False
            End If
        End Function

        ''' <summary>
        ''' Two custom-data strings count as equal when both are empty, or when their roots have the
        ''' same number of children and each child of the first has a child in the second with the
        ''' same name and text, in any order. E.g.
        ''' &lt;customdata&gt;&lt;a&gt;1&lt;/a&gt;&lt;b&gt;2&lt;/b&gt;&lt;/customdata&gt; equals
        ''' &lt;customdata&gt;&lt;b&gt;2&lt;/b&gt;&lt;a&gt;1&lt;/a&gt;&lt;/customdata&gt;. One empty
        ''' and one not counts as different. Both strings must contain a customdata element, or the
        ''' indexing below throws.
        ''' </summary>
        Private Function CompareCustomData(ByVal first As String, ByVal second As String) As Boolean
            If String.IsNullOrEmpty(first) AndAlso String.IsNullOrEmpty(second) Then
                Return True
            ElseIf String.IsNullOrEmpty(first) Or String.IsNullOrEmpty(second) Then
                Return False
            End If

            Dim firstDom As New System.Xml.XmlDocument
            firstDom.InnerXml = first
            Dim secondDom As New System.Xml.XmlDocument
            secondDom.InnerXml = second
            ' Without the count check, a second string with extra elements would pass, because the
            ' loop below only looks up the children of the first string in the second.
            If firstDom.GetElementsByTagName("customdata")(0).ChildNodes.Count <> secondDom.GetElementsByTagName("customdata")(0).ChildNodes.Count Then
                Return False
            End If
            Dim found As Boolean = False

            Dim f As System.Xml.XmlElement = DirectCast(firstDom.ChildNodes(0), System.Xml.XmlElement)
            Dim s As System.Xml.XmlElement = DirectCast(secondDom.ChildNodes(0), System.Xml.XmlElement)
            For Each node As System.Xml.XmlElement In f
                found = False
                For Each node1 As System.Xml.XmlElement In s
                    If node.Name = node1.Name And node.InnerText = node1.InnerText Then
                        found = True
                    End If
                Next
                If found = False Then
                    Return False
                End If
            Next
            Return True
        End Function

        ''' <summary>
        ''' Parts are matched on FormFieldId, RecordId, PartTableId and PartRecordId only. A different count is
        ''' reported as a change.
        ''' </summary>
        Private Function PartDataChanged(ByVal first As GartaNiaObjectList(Of Part.Part), ByVal second As GartaNiaObjectList(Of Part.Part)) As Boolean
            ' Precondition: both lists are non-Nothing, since Count is read on each.
            If Not first.Count = second.Count Then Return True

            Dim p1Found As Boolean = False
            ' Order is ignored: each part of first only needs some match in second, so [A, B]
            ' against [B, A] is reported unchanged.
            For Each p1 In first
                p1Found = False
                For Each p2 In second
                    If p1.FormFieldId = p2.FormFieldId AndAlso p1.RecordId = p2.RecordId AndAlso p1.PartTableId = p2.PartTableId AndAlso p1.PartRecordId = p2.PartRecordId Then
                        p1Found = True
                    End If
                Next
                If p1Found = False Then
                    Return True
                End If
            Next
            Return False
        End Function

    End Class
End Namespace
