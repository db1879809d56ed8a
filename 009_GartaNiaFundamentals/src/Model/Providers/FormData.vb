' Abstract persistence contract for form data records: a concrete subclass implements every
' MustOverride member, and this class supplies only construction and XML parsing, both going
' through ProviderBase closed over the model FormData type.
Imports GartaNia.Fundamentals.Model.WFForm
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Part
Imports GartaNia.Fundamentals.Model.Folder
Imports GartaNia.Fundamentals.Model.Workflow

Namespace Model.Providers

    ''' <summary>
    ''' The model type is always written with its full namespace, because inside Model.Providers the
    ''' bare name FormData binds to this provider class.
    ''' </summary>
    Public MustInherit Class FormData
        Inherits ProviderBase(Of GartaNia.Fundamentals.Model.WFForm.FormData)

        Public MustOverride Function Save(formData As GartaNia.Fundamentals.Model.WFForm.FormData) As Integer
        Public MustOverride Sub Move(moveToId As Integer, moveToNodeType As NodeType, formDataId As Integer)
        Public MustOverride Sub Delete(formDataId As Integer)
        ''' <summary>
        ''' candidateName is ByRef, so an implementation can write a name back to the caller as well
        ''' as returning the Boolean.
        ''' </summary>
        Public MustOverride Function CheckName(formDataId As Integer, parentId As Integer, parentType As NodeType, name As String, copyPrompt As String, ByRef candidateName As String) As Boolean
        Public MustOverride Function LoadById(formDataId As Integer, ByVal isLoadParts As Boolean) As GartaNia.Fundamentals.Model.WFForm.FormData
        Public MustOverride Function GetNextFormId(formDataId As Integer, formId As Integer, currentFormId As Integer, customData As String) As Integer

        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As GartaNia.Fundamentals.Model.WFForm.FormData
            Return GartaNia.Fundamentals.Model.WFForm.FormData.FromXml(Me.Provider, currentElement)
        End Function
    End Class

End Namespace
