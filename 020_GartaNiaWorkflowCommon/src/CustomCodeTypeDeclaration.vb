' Builds a CodeDOM class declaration by adding generated fields, properties and
' event-handler-shaped methods to its Members collection. Properties added through
' AddActivityProperty are marked as tags: they get a WorkflowTagAttribute and are also recorded in
' a private collection. TagList reads that collection back as names, and DeleteMember keeps it in
' step with Members. AddActivityProperty returns the members it added, so a caller can later pass
' them to DeleteMemberList to undo the addition. The read-only and write-only variants emit a
' property only when the type is Integer, String, Double, DateTime or Boolean.
Imports System.CodeDom
Imports System.CodeDom.Compiler
Imports System.Workflow.ComponentModel.Compiler

Public Class CustomCodeTypeDeclaration
    Inherits CodeTypeDeclaration

#Region "Private variables"
    ''' <summary>
    ''' Holds the subset of members registered as tags. Only RegisterAsTagProperty adds to it, and
    ''' TagList and DeleteMember read it.
    ''' </summary>
    Dim _TagMemberCollection As CodeTypeMemberCollection
#End Region

#Region "Constructor"
    Public Sub New(ByVal name As String)
        MyBase.New(name)
        ' Created here so RegisterAsTagProperty, DeleteMember and TagList never meet Nothing.
        _TagMemberCollection = New CodeTypeMemberCollection
    End Sub
#End Region

#Region "Functions"

#Region "AddActivityProperty"
    ''' <summary>
    ''' Emits a private backing field and a public get/set property over it, with both names taken
    ''' from GartaNiaField for the activity/property pair. Returns the two members so the caller can
    ''' remove exactly this pair later.
    ''' </summary>
    Public Function AddActivityProperty(ByVal activityName As String, ByVal propertyName As String, ByVal type As Type) As CodeTypeMemberCollection
        Dim memberCollection As New CodeTypeMemberCollection
        Dim fld As New CodeMemberField(type, GartaNiaField.GetActivityCodeMemberFieldName(activityName, propertyName))
        fld.Attributes = MemberAttributes.Private
        memberCollection.Add(fld)
        Dim prop As New CodeMemberProperty
        With prop
            .Name = GartaNiaField.GetActivityPropertyName(activityName, propertyName)
            .HasGet = True
            .HasSet = True
            .Type = New CodeTypeReference(type)
            .Attributes = MemberAttributes.Public
            ' Called inside the With block on the same object, so the getter and setter added
            ' below still end up on the registered property.
            RegisterAsTagProperty(prop)
            .GetStatements.Add(New CodeMethodReturnStatement(New CodeFieldReferenceExpression(New CodeThisReferenceExpression, fld.Name)))
            .SetStatements.Add(New CodeAssignStatement( _
            New CodeFieldReferenceExpression(New CodeThisReferenceExpression, fld.Name), _
            New CodePropertySetValueReferenceExpression))
        End With
        memberCollection.Add(prop)
        ' The returned collection is separate from Members but holds the same member objects,
        ' which is what lets DeleteMemberList find and remove them.
        Members.AddRange(memberCollection)
        Return memberCollection
    End Function
#End Region

#Region "AddWriteOnlyProperty"
    Public Sub AddWriteOnlyProperty(ByVal name As String, ByVal type As Type)

        ' The field is public and prefixed "Gopa_". It is added even when the type match below
        ' fails and no property follows.
        Dim fld As New CodeMemberField(type, "Gopa_" & name)
        fld.Attributes = MemberAttributes.Public
        Members.Add(fld)
        ' Declare the property.
        Dim prop As New CodeMemberProperty
        With prop
            .Name = name
            .HasGet = False
            .HasSet = True
            .Type = New CodeTypeReference(type)
            .Attributes = MemberAttributes.Public

            Dim getTagName As String = Nothing
            ' Types are compared by full name, e.g. Integer gives "System.Int32". Here the getter
            ' name serves only as a match flag, because the setter just assigns the field.
            Select Case type.ToString
                Case GetType(Integer).ToString : getTagName = "GetInteger"
                Case GetType(String).ToString : getTagName = "GetString"
                Case GetType(Double).ToString : getTagName = "GetDouble"
                Case GetType(DateTime).ToString : getTagName = "GetDate"
                Case GetType(Boolean).ToString : getTagName = "GetBoolean"
            End Select

            ' A type such as Decimal matches no case, so getTagName stays Nothing and only the
            ' field is added.
            If Not String.IsNullOrEmpty(getTagName) Then
                .SetStatements.Add(New CodeAssignStatement( _
                New CodeFieldReferenceExpression(New CodeThisReferenceExpression, fld.Name), _
                New CodePropertySetValueReferenceExpression))
                Members.Add(prop)
            End If
        End With
    End Sub
#End Region

#Region "AddProperty"
    ''' <summary>
    ''' Same field/property pair as AddActivityProperty, but with a public "Gopa_" field, no tag
    ''' attribute and no return value.
    ''' </summary>
    Public Sub AddProperty(ByVal name As String, ByVal type As Type)
        Dim fld As New CodeMemberField(type, "Gopa_" & name)
        fld.Attributes = MemberAttributes.Public
        Members.Add(fld)
        ' Declare the property.
        Dim prop As New CodeMemberProperty
        With prop
            .Name = name
            .HasGet = True
            .HasSet = True
            .Type = New CodeTypeReference(type)
            .Attributes = MemberAttributes.Public
            .GetStatements.Add(New CodeMethodReturnStatement(New CodeFieldReferenceExpression(New CodeThisReferenceExpression, fld.Name)))
            .SetStatements.Add(New CodeAssignStatement( _
            New CodeFieldReferenceExpression(New CodeThisReferenceExpression, fld.Name), _
            New CodePropertySetValueReferenceExpression))
        End With
        Members.Add(prop)

    End Sub
#End Region

#Region "AddReadOnlyProperty"
    ''' <summary>
    ''' No backing field is created. The getter delegates to a typed getter on the generated class.
    ''' </summary>
    Public Sub AddReadOnlyProperty(ByVal name As String, ByVal type As Type)
        Dim prop As New CodeMemberProperty
        With prop
            .Name = name
            .HasGet = True
            .HasSet = False
            .Type = New CodeTypeReference(type)
            .Attributes = MemberAttributes.Public

            Dim codeMethodReturnStatement As New CodeMethodReturnStatement
            Dim tagGetterName As String = Nothing

            Select Case type.ToString
                Case GetType(Integer).ToString : tagGetterName = "GetInteger"
                Case GetType(String).ToString : tagGetterName = "GetString"
                Case GetType(Double).ToString : tagGetterName = "GetDouble"
                Case GetType(DateTime).ToString : tagGetterName = "GetDate"
                Case GetType(Boolean).ToString : tagGetterName = "GetBoolean"
            End Select

            ' Example: type Double with name "Price" generates a getter of return
            ' Me.GetDouble("Price"). The generated class must supply that method or its code will
            ' not compile. Unmatched types add nothing at all.
            If Not String.IsNullOrEmpty(tagGetterName) Then
                Dim codeMethodInvoke As New CodeMethodInvokeExpression
                Dim codeMethodReference As New CodeMethodReferenceExpression(New CodeThisReferenceExpression, tagGetterName)
                codeMethodInvoke.Method = codeMethodReference
                codeMethodInvoke.Parameters.Add(New CodePrimitiveExpression(name))
                codeMethodReturnStatement.Expression = codeMethodInvoke
                .GetStatements.Add(codeMethodReturnStatement)
                Members.Add(prop)
            End If
        End With
    End Sub
#End Region

#Region "AddProperty"
    ''' <summary>
    ''' Both types are resolved by name through Type.GetType, so dataTypeName must resolve that way.
    ''' A core type such as "System.Int32" works by its plain full name.
    ''' </summary>
    Public Sub AddProperty(ByVal dataTypeName As String, ByVal fieldName As String, ByVal propertyName As String)
        Dim fld As New CodeMemberField(Type.GetType(dataTypeName), fieldName)
        fld.Attributes = MemberAttributes.Private
        ' Declare the property.
        Dim prop As New CodeMemberProperty
        With prop
            .Name = propertyName
            .HasGet = True
            .HasSet = True
            .Type = New CodeTypeReference(Type.GetType(dataTypeName))
            .Attributes = MemberAttributes.Public
            ' Carries WorkflowPropertyAttribute rather than the tag attribute, so this property
            ' never appears in TagList.
            .CustomAttributes.Add(New CodeAttributeDeclaration("GartaNia.Workflow.Common.Attributes.WorkflowPropertyAttribute"))
            .GetStatements.Add(New CodeMethodReturnStatement(New CodeFieldReferenceExpression(New CodeThisReferenceExpression, fld.Name)))
            .SetStatements.Add(New CodeAssignStatement( _
            New CodeFieldReferenceExpression(New CodeThisReferenceExpression, fld.Name), _
            New CodePropertySetValueReferenceExpression))
        End With
        ' The field is added only now, after the property is built, and stays private, unlike in
        ' the other AddProperty overload.
        Members.Add(fld)
        Members.Add(prop)
    End Sub
#End Region

#Region "DeleteMemberList"
    ''' <summary>
    ''' Removes each member in turn, so AddActivityProperty's returned pair can be undone in one
    ''' call.
    ''' </summary>
    Public Sub DeleteMemberList(ByVal memberList As CodeTypeMemberCollection)
        For Each member As CodeTypeMember In memberList
            DeleteMember(member)
        Next
    End Sub
#End Region

#Region "DeleteMember"
    Public Sub DeleteMember(ByVal member As CodeTypeMember)
        ' Each member must currently be in Members, because the collection's Remove rejects an
        ' object it does not hold.
        Members.Remove(member)
        ' Only tag properties were recorded, so plain fields and non-tag properties skip this
        ' removal.
        If _TagMemberCollection.Contains(member) Then
            _TagMemberCollection.Remove(member)
        End If
    End Sub
#End Region

#Region "RegisterAsTagProperty"
    Private Sub RegisterAsTagProperty(ByVal codeMemberProperty As CodeMemberProperty)
        codeMemberProperty.CustomAttributes.Add(New CodeAttributeDeclaration("GartaNia.Workflow.Common.Attributes.WorkflowTagAttribute"))
        _TagMemberCollection.Add(codeMemberProperty)
    End Sub
#End Region

#End Region

#Region "Properties"

#Region "TagList"
    ''' <summary>
    ''' Builds a new list on each call, in registration order. Changing the returned list does not
    ''' affect the tracked tags.
    ''' </summary>
    Public ReadOnly Property TagList() As List(Of String)
        Get
            Dim tags As New List(Of String)
            For Each tag As CodeTypeMember In _TagMemberCollection
                tags.Add(tag.Name)
            Next
            Return tags
        End Get
    End Property
#End Region

#End Region

#Region "Functions to create new members"

#Region "CreateMethod"
    Public Function CreateMethod(methodName As String) As CodeMemberMethod
        Dim method As New CodeMemberMethod()
        method.Name = methodName
        ' CodeDOM reads a Nothing return type as void, so this produces a Sub-style handler.
        method.ReturnType = Nothing
        method.Parameters.Add(New CodeParameterDeclarationExpression(Type.GetType("System.Object"), "sender"))
        method.Parameters.Add(New CodeParameterDeclarationExpression(Type.GetType("System.EventArgs"), "e"))
        ' The method is already in Members when returned, so the caller only needs to add
        ' statements to its body.
        Members.Add(method)
        Return method
    End Function
#End Region

#End Region

End Class
