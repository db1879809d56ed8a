' Atomic activity that moves a file either to an explicit parent node or along a relative path.
' Validation reads Data.IsRelativePath to decide which form to check. IsDestinationCorrect checks
' the explicit target.
Imports System.Collections.Generic
Imports System.Drawing
Imports System.Linq
Imports System.Workflow.Activities
Imports System.Workflow.ComponentModel
Imports System.Workflow.ComponentModel.Compiler
Imports System.Workflow.ComponentModel.Design
Imports System.Workflow.ComponentModel.Serialization
Imports System.Workflow.Runtime
Imports System.Workflow.Runtime.Hosting
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Workflow.ActivityDataV1
Imports GartaNia.Workflow.Common

<ToolboxBitmap(GetType(BaseSequenceActivity), "Move_16x16.png")> _
<ActivityValidator(GetType(GartaniaActivityValidator))> _
Public Class MoveFileActivity
    Inherits AtomicActivity(Of MoveFileActivityData)

#Region "Public members"

    ''' <summary>
    ''' True only when the parent is a folder, transmittal, in-box or out-box and its id is
    ''' positive. For example, ParentType Folder with ParentId 0 gives False, and a positive id
    ''' under any other node type also gives False.
    ''' </summary>
    Public Function IsDestinationCorrect() As Boolean
        If Me.Data.ParentType = NodeType.Folder OrElse Me.Data.ParentType = NodeType.Transmittal OrElse Me.Data.ParentType = NodeType.InBox OrElse Me.Data.ParentType = NodeType.OutBox Then
            If Me.Data.ParentId > 0 Then
                Return True
            End If
        End If
        Return False
    End Function

#End Region

#Region "Protected Methods Must Be Overriden"

    Public Overrides Function GetValidationErrors() As ValidationError()
        Dim ValidationErrorCollection As New List(Of ValidationError)
        If Not Data.IsRelativePath Then
            If Not IsDestinationCorrect() Then
                ValidationErrorCollection.Add(ValidationError.GetNotSetValidationError("Destination"))
            End If
        Else
            ' A relative path is reported as not set only when both parts are empty. For example,
            ' LevelsUpCount 0 with no path items fails, while 2 levels up with no items passes.
            If Data.LevelsUpCount = 0 AndAlso Data.PathItemList.Count = 0 Then
                ValidationErrorCollection.Add(ValidationError.GetNotSetValidationError("Relative path"))
            End If
        End If

        Return ValidationErrorCollection.ToArray()
    End Function

#End Region
End Class
