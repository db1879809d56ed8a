Namespace Model.WFForm

    ''' <summary>
    ''' A field of a workflow form, as far as the parts use it: the ids of the system fields. A
    ''' part's FormFieldId holds the id of the form field it was picked in; the system fields, which
    ''' no form design holds, take negative ids so that they never meet an id of a designed field.
    ''' </summary>
    Public Class FormField

        Public Enum SystemFieldNameId
            Identity = -1
            OrganizationalUnit = -2
            Email = -3
        End Enum

    End Class

End Namespace
