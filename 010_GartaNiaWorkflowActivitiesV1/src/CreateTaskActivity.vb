' Four workflow activities, each built on AtomicActivity with its own data type, create tasks for
' listed users, send a document as an e-mail attachment, move a document and send an e-mail. Each
' one overrides GetValidationErrors. That method collects a "not set" ValidationError for every
' missing required setting and returns an empty array when nothing is missing. Three of the
' classes also override BeforeExecute. They call the base first, then write run-time values into
' Data before execution continues.
Imports System.Collections.Generic
Imports System.Drawing
Imports System.Workflow.ComponentModel
Imports System.Workflow.ComponentModel.Compiler

Imports GartaNia.Workflow.ActivityDataV1

''' <summary>
''' Task where the task is created for a user, selected in the list. 
''' This activity allows to create multiple tasks at once - one for a user.
''' </summary>
<ToolboxBitmap(GetType(BaseSequenceActivity), "TaskChecked_16x16.png")> _
<ActivityValidator(GetType(GartaniaActivityValidator))> _
Public Class CreateTaskActivity
    Inherits AtomicActivity(Of CreateTaskForUserActivityData)

    ''' <summary>
    ''' The base setup runs first. The subject then has local tags applied, and local publisher data
    ''' is applied to the user list.
    ''' </summary>
    Protected Overrides Sub BeforeExecute()
        MyBase.BeforeExecute()
        ' The tagged result overwrites Subject, so later steps see the resolved text rather than
        ' the pattern.
        Data.Subject = ApplyLocalTags(Data.Subject) 'Dynamical value
        ApplyLocalPublisherData(Data.Users)
    End Sub


    ''' <summary>
    ''' Checks do not stop at the first failure. For example, TaskTypeId 0 together with a missing
    ''' DueDate returns two errors.
    ''' </summary>
    Public Overrides Function GetValidationErrors() As ValidationError()
        Dim errors As New List(Of ValidationError)


        If (Data.StartDate Is Nothing) Then
            errors.Add(ValidationError.GetNotSetValidationError("StartDate"))
        End If

        ' Zero or negative ids count as unset.
        If (Data.TaskTypeId <= 0) Then
            errors.Add(ValidationError.GetNotSetValidationError("TaskType"))
        End If

        If (Data.TaskListId <= 0) Then
            errors.Add(ValidationError.GetNotSetValidationError("TaskList"))
        End If

        If (Data.DueDate Is Nothing) Then
            errors.Add(ValidationError.GetNotSetValidationError("DueDate"))
        End If


        ' An empty subject is rejected the same way as Nothing.
        If String.IsNullOrEmpty(Data.Subject) Then
            errors.Add(ValidationError.GetNotSetValidationError("Subject"))
        End If

        Return errors.ToArray()

    End Function


End Class



''' <summary>
''' Send selected document as an e-mail attachment.
''' </summary>
<ToolboxBitmap(GetType(BaseSequenceActivity), "email_16x16.png")> _
<ActivityValidator(GetType(GartaniaActivityValidator))> _
Public Class SendDocumentByEmailActivity
    Inherits AtomicActivity(Of SendDocumentByEmailActivityData)

    ''' <summary>
    ''' The base runs first, then local information is applied to the e-mail settings before
    ''' sending.
    ''' </summary>
    Protected Overrides Sub BeforeExecute()
        MyBase.BeforeExecute()
        ApplyLocalInformation(Data.GartaNiaEmail)
    End Sub


    Public Overrides Function GetValidationErrors() As ValidationError()
        Dim errors As New List(Of ValidationError)

        ' OrElse keeps Count from being read when To is Nothing. An empty recipient list is
        ' reported under the name "Properties", not "To".
        If (Data.GartaNiaEmail.To Is Nothing OrElse Data.GartaNiaEmail.To.Count = 0) Then
            errors.Add(System.Workflow.ComponentModel.Compiler.ValidationError.GetNotSetValidationError("Properties"))
        End If

        'PDFCopy data
        If (Data.SavePDFCopy) Then
            ' PDF settings are checked only when SavePDFCopy is True; otherwise PDFData is not
            ' inspected.
            If (String.IsNullOrEmpty(Data.PDFData.PDFCopyTitlePattern)) Then
                errors.Add(ValidationError.GetNotSetValidationError("PDFCopyTitlePattern"))
            End If

            ' A document type of 0 is treated as not chosen.
            If (Data.PDFData.PDFCopyDocumentType = 0) Then
                errors.Add(ValidationError.GetNotSetValidationError("PDFCopyDocumentType"))
            End If
        End If

        Return errors.ToArray()
    End Function

End Class


''' <summary>
''' Move document to another location. The document or predecessor is in the list.
''' </summary>
<ToolboxBitmap(GetType(BaseSequenceActivity), "Move_16x16.png")> _
<ActivityValidator(GetType(GartaniaActivityValidator))> _
Public Class MoveDocumentActivity
    Inherits AtomicActivity(Of MoveDocumentActivityData)

    ''' <summary>
    ''' Returns True only for a Folder or Predecessor parent with a positive ParentId. For example,
    ''' Folder with ParentId 0 returns False, and any other node type returns False whatever its id.
    ''' </summary>
    Public Function IsDestinationCorrect() As Boolean


        If Data.ParentType = Fundamentals.Enums.NodeType.Folder OrElse Data.ParentType = Fundamentals.Enums.NodeType.Predecessor Then
            If Data.ParentId > 0 Then
                Return True
            End If
        End If


        Return False
    End Function


    Public Overrides Function GetValidationErrors() As ValidationError()
        Dim errors As New List(Of ValidationError)

        ' Only one branch is checked. An absolute move needs a valid destination, while a relative
        ' move needs at least one path item and ignores ParentType and ParentId.
        If Not Data.IsRelativePath Then

            If IsDestinationCorrect() = False Then
                errors.Add(ValidationError.GetNotSetValidationError("Destination"))
            End If
        Else

            'If relative, the pathitemslist must be filled..
            If Data.PathItemList.Count = 0 Then
                errors.Add(ValidationError.GetNotSetValidationError("Relative path"))
            End If
        End If

        Return errors.ToArray()
    End Function

End Class


''' <summary>
''' Send selected document as an e-mail message.
''' Email could have an attachment, if it is BLOB or create PDFCopy
''' </summary>
<ToolboxBitmap(GetType(BaseSequenceActivity), "email_16x16.png")> _
<ActivityValidator(GetType(GartaniaActivityValidator))> _
Public Class SendEmailActivity
    Inherits AtomicActivity(Of SendEmailActivityData)

    Protected Overrides Sub BeforeExecute()
        MyBase.BeforeExecute()
        ApplyLocalInformation(Data.GartaNiaEmail)
    End Sub


    Public Overrides Function GetValidationErrors() As ValidationError()
        Dim errors As New List(Of ValidationError)

        ' Same recipient rule as the document e-mail activity, with the error reported under
        ' "Properties".
        If (Data.GartaNiaEmail.To Is Nothing OrElse Data.GartaNiaEmail.To.Count = 0) Then
            errors.Add(System.Workflow.ComponentModel.Compiler.ValidationError.GetNotSetValidationError("Properties"))
        End If


        'PDFCopy data
        If (Data.SavePDFCopy) Then
            If (String.IsNullOrEmpty(Data.PDFData.PDFCopyTitlePattern)) Then
                errors.Add(ValidationError.GetNotSetValidationError("PDFCopyTitlePattern"))
            End If

            If (Data.PDFData.PDFCopyDocumentType = 0) Then
                errors.Add(ValidationError.GetNotSetValidationError("PDFCopyDocumentType"))
            End If
        End If

        Return errors.ToArray()
    End Function


End Class
