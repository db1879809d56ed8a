' Describes the permission functions for search result views. LoadAllFunctions returns the single
' view function, and HasPermission passes a user and function check to the provider.
#Region "Option Statements"

Option Explicit On
Option Strict On

#End Region

#Region "Used Namespaces"

Imports GartaNia.Fundamentals.Enums
Imports Function_Type = GartaNia.Fundamentals.Enums.[Function]

#End Region

Namespace Model.Permission

    Public NotInheritable Class SearchResultViewFunction
        Inherits [Function]

        Friend Sub New(provider As Provider, functionId As Function_Type)

            MyBase.New(provider, functionId)

            Select Case functionId
                Case functionId
            End Select


        End Sub

        ''' <summary>
        ''' A fresh list is built on each call and holds only SearchResultView_View. Because of
        ''' Shadows, a call through the base [Function] type runs the base method, not this one.
        ''' </summary>
        Public Shared Shadows Function LoadAllFunctions(provider As Provider) As GartaNiaObjectList(Of [Function])
            Dim value As New GartaNiaObjectList(Of [Function])

            'The View SearchResultView function
            value.Add(New SearchResultViewFunction(provider, Function_Type.SearchResultView_View))

            Return value
        End Function

        Public Shared Overloads Function HasPermission(provider As Provider, userId As Integer, functionId As Function_Type) As Boolean
            If provider Is Nothing Then Throw New ArgumentNullException("provider")

            ' TableId.TemplateRole and record 1 are passed unchanged for every call, so no
            ' particular search result view takes part in the check.
            Return provider.Function.HasPermission(userId, functionId, TableId.TemplateRole, 1)
        End Function

        Public Shared Shadows Function Create(provider As Provider, functionId As Function_Type) As SearchResultViewFunction
            If provider Is Nothing Then Throw New ArgumentNullException("provider")

            Return New SearchResultViewFunction(provider, functionId)
        End Function
    End Class

End Namespace
