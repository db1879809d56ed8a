' Abstract persistence contract for form folders, shaped like the form data provider but with an
' InUse check and no part-loading flag; subclasses implement the storage members and inherit the
' XML parsing.
Imports GartaNia.Fundamentals.Model.WFForm
Imports GartaNia.Fundamentals.Enums

Namespace Model.Providers

    Public MustInherit Class FormFolder
        Inherits ProviderBase(Of GartaNia.Fundamentals.Model.WFForm.FormFolder)

        Public MustOverride Function InUse(formFolderId As Integer) As Boolean
        Public MustOverride Function Save(formFolder As GartaNia.Fundamentals.Model.WFForm.FormFolder) As Integer
        Public MustOverride Sub Move(moveToId As Integer, moveToNodeType As NodeType, formFolderId As Integer)
        Public MustOverride Sub Delete(formFolderId As Integer)
        ''' <summary>
        ''' As with form data, candidateName is ByRef and can carry a name back to the caller.
        ''' </summary>
        Public MustOverride Function CheckName(formFolderId As Integer, parentId As Integer, parentType As NodeType, name As String, copyPrompt As String, ByRef candidateName As String) As Boolean
        Public MustOverride Function LoadById(formFolderId As Integer) As GartaNia.Fundamentals.Model.WFForm.FormFolder

        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' Parsing is left to the model class's shared FromXml, which receives Me.Provider.
        ''' </summary>
        Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As GartaNia.Fundamentals.Model.WFForm.FormFolder
            Return GartaNia.Fundamentals.Model.WFForm.FormFolder.FromXml(Me.Provider, currentElement)
        End Function
    End Class

End Namespace
