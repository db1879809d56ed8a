Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports [Function] = GartaNia.Fundamentals.Enums.Function

Namespace ModelExtensions.Permission
    'This functions can only be used with function of TableId administration
    Friend Class AdministrativeFunction
        ''' <summary> 
        ''' provider as shared property needed for permission 
        ''' </summary>
        Public Shared ReadOnly Property Provider As Provider
            Get
                ' Read from the application on every access rather than held here, so a provider
                ' set later is used by the next check.
                Return My.Application.Provider
            End Get
        End Property

        ''' <summary> 
        ''' Checks the permissions 
        ''' </summary> 
        ''' <param name="userId">User Id</param>
        ''' <param name="functionId">Function to check as Fundamentals.Enums.Function</param>
        ''' <returns>True = user has permission / False = user has no permission</returns>

        Public Shared Function HasPermission(userId As Integer, functionId As Fundamentals.Enums.Function) As Boolean
            ' Throws instead of returning False when no provider is set, so a missing provider is
            ' never read as a denied permission.
            If Provider Is Nothing Then Throw New ArgumentNullException("provider")
            ' Administrative functions are always checked against TableId.Administration with the
            ' record id fixed at 1, so callers cannot choose a table or record.
            Return (Provider.Function.HasPermission(userId, functionId, TableId.Administration, 1))
        End Function

        ''' <summary> 
        ''' Checks the permissions 
        ''' </summary> 
        ''' <param name="functionId">Function to check as Fundamentals.Enums.Function</param>
        ''' <returns>True = user has permission / False = user has no permission</returns>
        Public Shared Function HasPermission(functionId As Fundamentals.Enums.Function) As Boolean
            If Provider Is Nothing Then Throw New ArgumentNullException("provider")
            ' Checks the provider's current user; use the overload above to check another user.
            Return (Provider.Function.HasPermission(Provider.UserId, functionId, TableId.Administration, 1))
        End Function

    End Class

    'This functions can be used with functions of all TableIdo that can be added to an organisation
    Friend Class OrganizationalFunction

        ''' <summary> 
        ''' provider as shared property needed for permission 
        ''' </summary>
        Public Shared ReadOnly Property Provider As Provider
            Get
                Return My.Application.Provider
            End Get
        End Property

        ''' <summary> 
        ''' Checks the permissions 
        ''' </summary> 
        ''' <param name="userId">User Id</param>
        ''' <param name="functionId">Function to check as Fundamentals.Enums.Function</param>
        ''' <param name="tableId">Current table of this function (Fundamentals.enums.tableId)</param>
        ''' <param name="recordId">ID of current record (contact Id, Invoice Id...)</param> 
        ''' <returns>True = user has permission / False = user has no permission</returns>
        Public Shared Function HasPermission(userId As Integer, functionId As Fundamentals.Enums.Function, tableId As Fundamentals.Enums.TableId, recordId As Integer) As Boolean
            If Provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return Provider.Function.HasPermission(userId, functionId, tableId, recordId)
        End Function


        ''' <summary> 
        ''' Checks the permissions 
        ''' </summary> 
        ''' <param name="functionId">Function to check as Fundamentals.Enums.Function</param>
        ''' <param name="tableId">Current table of this function (Fundamentals.enums.tableId)</param>
        ''' <param name="recordId">ID of current record (contact Id, Invoice Id...)</param> 
        ''' <returns>True = user has permission / False = user has no permission</returns>
        Public Shared Function HasPermission(functionId As Fundamentals.Enums.Function, tableId As Fundamentals.Enums.TableId, recordId As Integer) As Boolean
            If Provider Is Nothing Then Throw New ArgumentNullException("provider")
            ' Table and record are passed through unchanged, so the check applies to that record
            ' only.
            Return Provider.Function.HasPermission(Provider.UserId, functionId, tableId, recordId)
        End Function

    End Class

End Namespace
