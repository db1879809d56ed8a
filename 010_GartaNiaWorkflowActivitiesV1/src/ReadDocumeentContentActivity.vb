' Activity over ReadDocumentContentActivityData that exposes the server execution result as a
' documentContent String property. AddCode declares that property in the workflow's generated code
' and RemoveCode deletes it again. AfterExecute stores ExecuteOnServerResult into it.
Imports GartaNia.Workflow.Common
Imports System.CodeDom

<System.Drawing.ToolboxBitmap(GetType(BaseSequenceActivity), "document_readcontent_16x16.png")> Public Class ReadDocumeentContentActivity
    Inherits AtomicActivity(Of ReadDocumentContentActivityData)
    Implements ICustomCodeContainer
    Private _CodeTypeMemberCollection As CodeTypeMemberCollection = New CodeTypeMemberCollection


    Public Sub AddCode(ByVal codeTypeDeclaration As CustomCodeTypeDeclaration) Implements ICustomCodeContainer.AddCode
        _CodeTypeMemberCollection.AddRange(codeTypeDeclaration.AddActivityProperty(Me.Name, "documentContent", GetType(String)))
    End Sub


    Public Sub RemoveCode(ByVal codeTypeDeclaration As CustomCodeTypeDeclaration) Implements ICustomCodeContainer.RemoveCode
        codeTypeDeclaration.DeleteMemberList(_CodeTypeMemberCollection)
        _CodeTypeMemberCollection.Clear()
    End Sub


    ''' <summary>
    ''' Passes the server result on as it is, without parsing or checking it.
    ''' </summary>
    Protected Overrides Sub AfterExecute()
        SetActivitySystemProperty("documentContent", ExecuteOnServerResult)
    End Sub

End Class
