' Stands in for the jobs of the GartaNia application server that the client's forms explorer sends
' (the form designer opened from the administration panel) and its organisation tree sends for form
' folders: the forms of a designer's form folder (a group of the designer's tree, whose nodes the
' data's nodes hold) and the fields of a type are read from the Form and Field records of the data
' file, in the element form the client's model (MetaForms.Form, Field) writes; a new form folder (WFForm.FormFolder) is kept as a record
' and as a node under its parent in the tree, renamed and deleted there (in use while it holds form data or nodes);
' a form is deleted or made the default of its type. The forms a user fills in (the new workflow form button) are
' the Form records of their type, their fields the Field records of the form (formId); filled-in form data
' (WFForm.FormData, its values in customData) is kept as FormData records, listed in the explorer grid under their form folder.
Partial Public Class JobHandler

    ''' <summary>
    ''' The forms explorer's jobs of RunJob's Select.
    ''' </summary>
    Private Function RunFormsJob(ByVal name As String, ByVal p As Dictionary(Of String, String), ByVal caller As CallContext) As String
        Select Case name
            Case "MetaForm_FormLoadByParentId"
                Return ListAnswer(_Data.Records("Form").Where(Function(r) CStr(r.Attribute("parentId")) = Argument(p, "parentId")).
                                  OrderBy(Function(r) CStr(r.Attribute("name")), StringComparer.CurrentCultureIgnoreCase))
            Case "MetaForm_FieldLoadByType"
                Return ListAnswer(_Data.Records("Field").Where(Function(r) CStr(r.Attribute("type")) = Argument(p, "type")))
            Case "MetaForm_InUse"
                ' In use: data filled in on the form is kept.
                Return _Data.Records("FormData").Any(Function(r) CStr(r.Attribute("formId")) = Argument(p, "formId")).ToString()
            Case "FormFolder_Save"
                Return SaveFormFolder(FirstObject(Argument(p, "formFolder")), caller).ToString()
            Case "MetaForm_FormLoadByTypeWithTitle"
                Return ListAnswer(_Data.Records("Form").Where(Function(r) CStr(r.Attribute("type")) = Argument(p, "type")).
                                  OrderBy(Function(r) CStr(r.Attribute("label")), StringComparer.CurrentCultureIgnoreCase))
            Case "MetaForm_FormLoadByFormId"
                Return ObjectAnswer(_Data.FindRecord("Form", "id", Argument(p, "id")))
            Case "MetaForm_FieldLoadFieldsByFormId"
                ' The fields a form's design places, in their order on the form.
                Return ListAnswer(_Data.Records("Field").Where(Function(r) CStr(r.Attribute("formId")) = Argument(p, "id")))
            Case "FormData_Save"
                Dim formData As XElement = FirstObject(Argument(p, "formData"))
                Stamp(formData, caller, CInt(If(CStr(formData.Attribute("formDataId")), "0")) <= 0)
                Return StoreRecord(formData, "formDataId").ToString()
            Case "FormDataLoad"
                Return ObjectAnswer(_Data.FindRecord("FormData", "formDataId", Argument(p, "formDataId")))
            Case "Designer_Model_DeleteForm"
                _Data.FindRecord("Form", "id", Argument(p, "FormId")).Remove()
                _Data.Save()
                Return String.Empty
            Case "MetaForm_SetFormAsDefault"
                ' The one default form of its type and kind.
                For Each record As XElement In _Data.Records("Form").Where(Function(f) CStr(f.Attribute("type")) = Argument(p, "type") AndAlso CStr(f.Attribute("formKind")) = Argument(p, "formKind"))
                    record.SetAttributeValue("isDefault", If(CStr(record.Attribute("id")) = Argument(p, "formId"), "1", "0"))
                Next
                _Data.Save()
                Return String.Empty
            Case "FormFolderLoad"
                Return ObjectAnswer(_Data.FindRecord("FormFolder", "formFolderId", Argument(p, "formFolderId")))
            Case "FormFolder_InUse"
                ' In use: form data is kept in it, or it holds other nodes.
                Return (_Data.Records("FormData").Any(Function(r) CStr(r.Attribute("parentId")) = Argument(p, "formFolderId")) OrElse
                        _Data.Nodes.Any(Function(n) CStr(n.Attribute("parent")) = Argument(p, "formFolderId") AndAlso CStr(n.Attribute("parentNodeType")) = NODETYPE_FORMFOLDER.ToString())).ToString()
            Case "FormFolder_Delete"
                _Data.FindRecord("FormFolder", "formFolderId", Argument(p, "formFolderId")).Remove()
                FindNode(Argument(p, "formFolderId"), NODETYPE_FORMFOLDER.ToString()).Remove()
                _Data.Save()
                Return String.Empty
        End Select
        Return Nothing
    End Function

    Private Const NODETYPE_FORMFOLDER As Integer = 52
    Private Const NODETYPE_FORMDATA As Integer = 55

    ''' <summary>The form data kept in the form folder, as the explorer grid's FormData items (named after their form).</summary>
    Private Function FormDataItems(ByVal parentId As Integer, ByVal parentType As Integer) As IEnumerable(Of XElement)
        If parentType <> NODETYPE_FORMFOLDER Then Return Enumerable.Empty(Of XElement)()
        Return _Data.Records("FormData").Where(Function(r) CStr(r.Attribute("parentId")) = parentId.ToString()).Select(
            Function(r)
                Dim form As XElement = _Data.FindRecord("Form", "id", CStr(r.Attribute("formId")))
                Dim name As String = If(Value(r, "name", ""), "")
                If name.Length = 0 Then name = Value(form, "label", "")
                Return New XElement("FormData", New XAttribute("id", CStr(r.Attribute("formDataId"))), New XAttribute("type", NODETYPE_FORMDATA), New XAttribute("displayName", name),
                    New XAttribute("parentId", parentId), New XAttribute("parentType", parentType),
                    New XAttribute("created", Value(r, "created", NO_DATE)), New XAttribute("createdById", Value(r, "createdBy", "0")), New XAttribute("createdByName", Value(r, "createdByName", "")),
                    New XAttribute("lastEdited", Value(r, "lastEdited", NO_DATE)), New XAttribute("lastEditedById", Value(r, "lastEditedBy", "0")), New XAttribute("lastEditedByName", Value(r, "lastEditedByName", "")),
                    New XAttribute("deletedByName", ""), New XAttribute("customData", Value(r, "customData", "")), New XAttribute("fileId", Value(r, "fileId", "0")),
                    New XAttribute("formName", Value(form, "name", "")))
            End Function)
    End Function

    ''' <summary>Saves the form folder (a new one gets the next id of the tree's form folders and its node); its id.</summary>
    Private Function SaveFormFolder(ByVal folder As XElement, ByVal caller As CallContext) As Integer
        Dim name As String = If(CStr(folder.Attribute("name")), "").Trim()
        If name.Length = 0 Then Throw New ArgumentException("A form folder must have a name.", "formFolder")
        Dim id As Integer = CInt(If(CStr(folder.Attribute("formFolderId")), "0"))
        If id > 0 Then
            FindNode(id.ToString(), NODETYPE_FORMFOLDER.ToString()).SetAttributeValue("name", name)
            Return StoreRecord(folder, "formFolderId")
        End If
        Stamp(folder, caller, True)
        id = NextNodeId(NODETYPE_FORMFOLDER, "FormFolder")
        folder.SetAttributeValue("formFolderId", id)
        _Data.AddRecord(folder)
        _Data.AddNode(New XElement("FormFolder", New XAttribute("id", id), New XAttribute("name", name), New XAttribute("parent", CStr(folder.Attribute("parentId"))),
                                   New XAttribute("parentNodeType", CStr(folder.Attribute("parentType"))), New XAttribute("nodeType", NODETYPE_FORMFOLDER),
                                   New XAttribute("FileID", If(CStr(folder.Attribute("fileId")), "0")), New XAttribute("fileStatusId", "0"), New XAttribute("parentFileIsLocked", "0")))
        Return id
    End Function

End Class
