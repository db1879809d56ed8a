Namespace Model
    ''' <summary>
    ''' The phrase merge settings a document is checked against (merge type, custom field, post
    ''' alias and custom field value). Written from its callers, the document providers.
    ''' </summary>
    Public Class PhraseMergeOptions
        Public Property PhraseMergeType As Integer
        Public Property PhraseMergeCustomFieldId As Integer
        Public Property PhrasePostAlias As String
        Public Property PhraseCustomFieldValueString As String
    End Class
End Namespace
