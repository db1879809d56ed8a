' Written from its callers in this part (CustomLabelForm, LabelItemEditFieldNew): remembers that
' label texts were edited in this session.

''' <summary>
''' Remembers that label texts were changed (saved) in this session; Changed tells who listens.
''' </summary>
Public NotInheritable Class LabelEditChangeTracker
    Private Sub New()
    End Sub

    Public Shared Event Changed As EventHandler

    ''' <summary>True once a label text was changed in this session.</summary>
    Public Shared ReadOnly Property HasChanges As Boolean

    ''' <summary>Records that a label text was changed.</summary>
    Public Shared Sub MarkChanged()
        _HasChanges = True
        RaiseEvent Changed(Nothing, EventArgs.Empty)
    End Sub
End Class
