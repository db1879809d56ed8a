' Defines the address-book permission functions. A fixed list of seven Enums.Function values
' drives LoadAllFunctions, which builds one ABFunction per value. HasPermission always checks
' against the Contact table with the View option.
Option Strict On
Option Explicit On

Namespace Model.Permission
    ''' <summary>
    ''' Handles the function that can be linked to permission
    ''' </summary>
    Public NotInheritable Class ABFunction
        Inherits [Function]

        Friend Sub New(provider As Provider, functionId As Enums.Function)
            MyBase.New(provider, functionId)

            'Make sure that we use the param so we can comment out code
            Dim tempInt As Enums.Function = functionId

        End Sub

        ''' <summary>
        ''' Shadows the base Create so that callers naming ABFunction get an ABFunction; a Nothing
        ''' provider is rejected here.
        ''' </summary>
        Public Shared Shadows Function Create(provider As Provider, functionId As Enums.Function) As ABFunction
            If (provider Is Nothing) Then
                Throw New ArgumentNullException("provider")
            End If

            Return New ABFunction(provider, functionId)
        End Function

        Public Shared Shadows Function GetAllEnumsFunctions() As List(Of Enums.Function)
            Dim result As New List(Of Enums.Function)
            result.AddRange({
                Enums.Function.AB_ViewContacts,
                Enums.Function.AB_ViewContactsProperties,
                Enums.Function.AB_ModifyContacts,
                Enums.Function.AB_DeleteContacts,
                Enums.Function.AB_DisableContacts,
                Enums.Function.AB_EnableContacts,
                Enums.Function.AB_ViewDisabledContacts
            })
            Return result
        End Function

        Public Shared Shadows Function LoadAllFunctions(provider As Provider) As GartaNiaObjectList(Of [Function])
            Dim result As New GartaNiaObjectList(Of [Function])

            ' One ABFunction is added per listed value, in list order, all sharing the given
            ' provider.
            For Each currentFunctionId As Enums.Function In ABFunction.GetAllEnumsFunctions()
                result.Add(New ABFunction(provider, currentFunctionId))
            Next

            Return result
        End Function

        ''' <summary>
        ''' Whatever functionId is passed, the check uses TableId.Contact and PermissionOption.View.
        ''' </summary>
        Public Shared Shadows Function HasPermission(provider As Provider, userId As Integer, functionId As Enums.Function) As Boolean
            If (provider Is Nothing) Then
                Throw New ArgumentNullException("provider")
            End If
            Return provider.Function.HasPermission(userId, functionId, Enums.TableId.Contact, Enums.PermissionOption.View)
        End Function
    End Class
End Namespace
