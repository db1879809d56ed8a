' Describes the permission functions for templates. LoadAllFunctions enumerates the five template
' functions, and HasPermission hands a user and function check to the provider. Instances come
' from Create, which rejects a Nothing provider.
#Region "Option Statements"

Option Explicit On
Option Strict On

#End Region

#Region "Used Namespaces"

Imports GartaNia.Fundamentals.Enums
Imports Function_Type = GartaNia.Fundamentals.Enums.[Function]

#End Region

Namespace Model.Permission

    Public NotInheritable Class TemplateFunction
        Inherits [Function]

        Friend Sub New(provider As Provider, functionId As Function_Type)

            MyBase.New(provider, functionId)

            Select Case functionId
                Case functionId
            End Select


        End Sub

        ''' <summary>
        ''' Each call returns a fresh list of exactly five functions, in the order Edit, Delete,
        ''' Create, View, Move. Code that shows them in list order therefore sees this order, not
        ''' the order given in the comment.
        ''' </summary>
        Public Shared Shadows Function LoadAllFunctions(provider As Provider) As GartaNiaObjectList(Of [Function])
            Dim value As New GartaNiaObjectList(Of [Function])

            'The View, Edit, Delete, Create and Move Template functions.
            value.Add(New TemplateFunction(provider, Function_Type.Template_Edit))
            value.Add(New TemplateFunction(provider, Function_Type.Template_Delete))
            value.Add(New TemplateFunction(provider, Function_Type.Template_Create))
            value.Add(New TemplateFunction(provider, Function_Type.Template_View))
            value.Add(New TemplateFunction(provider, Function_Type.Template_Move))

            Return value
        End Function

        Public Shared Overloads Function HasPermission(provider As Provider, userId As Integer, functionId As Function_Type) As Boolean
            If provider Is Nothing Then Throw New ArgumentNullException("provider")

            ' The fixed TableId.TemplateRole and record 1 are the same pair the other function
            ' classes pass, and no template id reaches the check.
            Return provider.Function.HasPermission(userId, functionId, TableId.TemplateRole, 1)
        End Function

        Public Shared Shadows Function Create(provider As Provider, functionId As Function_Type) As TemplateFunction
            If provider Is Nothing Then Throw New ArgumentNullException("provider")

            Return New TemplateFunction(provider, functionId)
        End Function
    End Class

End Namespace
