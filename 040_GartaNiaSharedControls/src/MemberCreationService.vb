' Implements the Windows Workflow Foundation designer interface IMemberCreationService with
' methods that return at once without reading their arguments. The class holds no fields, so calls
' share no state and may come in any order or be repeated with the same result. Null, empty or
' duplicate arguments follow the same path as valid ones and raise nothing from this code.
Imports System.Workflow.ComponentModel.Design
Imports System.CodeDom
''' <summary>
''' Every member has an empty body. Designer requests to create, update, remove or rename members,
''' or to change the base type, are accepted and ignored. No code is generated and no error is
''' raised.
''' </summary>
Public Class MemberCreationService
    Implements IMemberCreationService

#Region "IMemberCreationService Members"

    ''' <summary>
    ''' None of className, eventName, eventType, attributes or emitDependencyProperty is read.
    ''' Adding an event with a name that already exists therefore passes without a conflict, and no
    ''' event or dependency property member is added.
    ''' </summary>
    Public Sub CreateEvent(ByVal className As String,
                           ByVal eventName As String,
                           ByVal eventType As System.Type,
                           ByVal attributes() As System.Workflow.ComponentModel.Compiler.AttributeInfo,
                           ByVal emitDependencyProperty As Boolean) Implements System.Workflow.ComponentModel.Design.IMemberCreationService.CreateEvent
    End Sub

    ''' <summary>
    ''' Because nothing is written, overwriteExisting has no effect. The snippet in
    ''' initializationExpression is never parsed, so malformed code is not detected here.
    ''' </summary>
    Public Sub CreateField(ByVal className As String,
                           ByVal fieldName As String,
                           ByVal fieldType As System.Type,
                           ByVal genericParameterTypes() As System.Type,
                           ByVal attributes As System.CodeDom.MemberAttributes,
                           ByVal initializationExpression As System.CodeDom.CodeSnippetExpression,
                           ByVal overwriteExisting As Boolean) Implements System.Workflow.ComponentModel.Design.IMemberCreationService.CreateField
    End Sub

    ''' <summary>
    ''' The property flags are not checked against each other. For example, isAttached set to True
    ''' with ownerType as Nothing is accepted in the same way as an ordinary property.
    ''' </summary>
    Public Sub CreateProperty(ByVal className As String,
                              ByVal propertyName As String,
                              ByVal propertyType As System.Type,
                              ByVal attributes() As System.Workflow.ComponentModel.Compiler.AttributeInfo,
                              ByVal emitDependencyProperty As Boolean,
                              ByVal isMetaProperty As Boolean,
                              ByVal isAttached As Boolean,
                              ByVal ownerType As System.Type,
                              ByVal isReadOnly As Boolean) Implements System.Workflow.ComponentModel.Design.IMemberCreationService.CreateProperty
    End Sub

    ''' <summary>
    ''' Removing an event that was never created is not an error, since the create methods record
    ''' nothing that this method could look up.
    ''' </summary>
    Public Sub RemoveEvent(ByVal className As String,
                           ByVal eventName As String,
                           ByVal eventType As System.Type) Implements System.Workflow.ComponentModel.Design.IMemberCreationService.RemoveEvent
    End Sub

    ''' <summary>
    ''' As with RemoveEvent, a missing property name or a mismatched propertyType produces no
    ''' failure.
    ''' </summary>
    Public Sub RemoveProperty(ByVal className As String,
                              ByVal propertyName As String,
                              ByVal propertyType As System.Type) Implements System.Workflow.ComponentModel.Design.IMemberCreationService.RemoveProperty
    End Sub

    ''' <summary>
    ''' Both ShowCode overloads do nothing, so asking the designer to show code has no visible
    ''' effect.
    ''' </summary>
    Sub ShowCode() Implements System.Workflow.ComponentModel.Design.IMemberCreationService.ShowCode
    End Sub

    ''' <summary>
    ''' Neither methodName nor delegateType is resolved, so asking for a handler that does not exist
    ''' goes unreported.
    ''' </summary>
    Sub ShowCode(ByVal activity As System.Workflow.ComponentModel.Activity,
                 ByVal methodName As String,
                 ByVal delegateType As System.Type) Implements System.Workflow.ComponentModel.Design.IMemberCreationService.ShowCode
    End Sub

    ''' <summary>
    ''' baseType is not validated, so Nothing or a sealed type is accepted without complaint.
    ''' </summary>
    Public Sub UpdateBaseType(ByVal className As String,
                              ByVal baseType As System.Type) Implements System.Workflow.ComponentModel.Design.IMemberCreationService.UpdateBaseType
    End Sub

    ''' <summary>
    ''' The old and new name and type pairs are never compared, so a real rename and an identical
    ''' pair reach the same empty body.
    ''' </summary>
    Public Sub UpdateEvent(ByVal className As String,
                           ByVal oldEventName As String,
                           ByVal oldEventType As System.Type,
                           ByVal newEventName As String,
                           ByVal newEventType As System.Type,
                           ByVal attributes() As System.Workflow.ComponentModel.Compiler.AttributeInfo,
                           ByVal emitDependencyProperty As Boolean,
                           ByVal isMetaProperty As Boolean) Implements System.Workflow.ComponentModel.Design.IMemberCreationService.UpdateEvent
    End Sub

    ''' <summary>
    ''' Like UpdateEvent, the old and new values are never compared, and isMetaProperty is not read.
    ''' </summary>
    Public Sub UpdateProperty(ByVal className As String,
                              ByVal oldPropertyName As String,
                              ByVal oldPropertyType As System.Type,
                              ByVal newPropertyName As String,
                              ByVal newPropertyType As System.Type,
                              ByVal attributes() As System.Workflow.ComponentModel.Compiler.AttributeInfo,
                              ByVal emitDependencyProperty As Boolean,
                              ByVal isMetaProperty As Boolean) Implements System.Workflow.ComponentModel.Design.IMemberCreationService.UpdateProperty
    End Sub

    ''' <summary>
    ''' No state is keyed by class name, so later calls that pass either the old or the new name
    ''' behave the same.
    ''' </summary>
    Public Sub UpdateTypeName(ByVal oldClassName As String, ByVal newClassName As String) Implements System.Workflow.ComponentModel.Design.IMemberCreationService.UpdateTypeName

    End Sub

#End Region

End Class
