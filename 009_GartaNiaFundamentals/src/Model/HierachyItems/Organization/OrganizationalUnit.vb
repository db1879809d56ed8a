' Two hierarchy item types: organizational units and organizational unit folders. Both take their
' audit time and name from the base class's local-time and name properties, and both implement the
' permission-root interface through overridden auto-properties. Instances come from Create methods
' that reject a Nothing provider. LoadRoot asks the provider's organization hierarchy for the root
' unit. InUse asks the provider's folder service whether a folder is referenced, and it answers
' False straight away for an id of 0.
Namespace Model.HierachyItems.Organization
    Public NotInheritable Class OrganizationalUnit
        Inherits OrganizationItem
        Implements Interfaces.IObjectWithPermissions

        Friend Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Shared Function Create(ByVal provider As Provider) As OrganizationalUnit
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return New OrganizationalUnit(provider)
        End Function

        ''' <summary>
        ''' Starts as an empty string, unlike the folder type's Description, which starts as
        ''' Nothing.
        ''' </summary>
        Public Property Description As String = ""
        ''' <summary>
        ''' An integer holding the unit's ordering value; nothing in this class reads or checks it.
        ''' </summary>
        Public Property Sorting As Integer
        Public Overrides ReadOnly Property Created_Time As Date
            Get
                Return Me.Created_LocalTime
            End Get
        End Property
        Public Overrides ReadOnly Property Created_Name As String
            Get
                Return Me.CreatedBy_Name
            End Get
        End Property
        Public Overrides ReadOnly Property LastEdited_Time As Date
            Get
                Return Me.LastEdited_LocalTime
            End Get
        End Property
        Public Overrides ReadOnly Property LastEdited_Name As String
            Get
                Return Me.LastEditedBy_Name
            End Get
        End Property


        Public Overrides Property PermissionRootRecordId As Integer Implements Interfaces.IObjectWithPermissions.PermissionRootRecordId
        Public Overrides Property PermissionRootTableId As Enums.TableId Implements Interfaces.IObjectWithPermissions.PermissionRootTableId
        Public Overrides Property PermissionsDisconnected As Boolean Implements Interfaces.IObjectWithPermissions.PermissionsDisconnected

        ''' <summary>
        ''' Delegates entirely to the provider's hierarchy service. There is no provider check here,
        ''' so a Nothing provider fails at the member access rather than with ArgumentNullException
        ''' as in Create.
        ''' </summary>
        Public Shared Function LoadRoot(ByVal provider As Provider) As OrganizationalUnit
            Return provider.OrganizationHierachy.LoadOrganizationRoot()
        End Function

    End Class

    ''' <summary>
    ''' Not NotInheritable, unlike the other item types in this folder, so it can be subclassed.
    ''' </summary>
    Public Class OrganizationalUnitFolder
        Inherits OrganizationItem
        Implements Interfaces.IObjectWithPermissions

        Friend Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Shared Function Create(ByVal provider As Provider) As OrganizationalUnitFolder
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return New OrganizationalUnitFolder(provider)
        End Function

        Public Property OUId As Integer
        Public Property Description As String
        Public Overrides ReadOnly Property Created_Time As Date
            Get
                Return Me.Created_LocalTime
            End Get
        End Property
        Public Overrides ReadOnly Property Created_Name As String
            Get
                Return Me.CreatedBy_Name
            End Get
        End Property
        Public Overrides ReadOnly Property LastEdited_Time As Date
            Get
                Return Me.LastEdited_LocalTime
            End Get
        End Property
        Public Overrides ReadOnly Property LastEdited_Name As String
            Get
                Return Me.LastEditedBy_Name
            End Get
        End Property

        Public Overrides Property PermissionRootRecordId As Integer Implements Interfaces.IObjectWithPermissions.PermissionRootRecordId
        Public Overrides Property PermissionRootTableId As Enums.TableId Implements Interfaces.IObjectWithPermissions.PermissionRootTableId
        Public Overrides Property PermissionsDisconnected As Boolean Implements Interfaces.IObjectWithPermissions.PermissionsDisconnected

        ''' <summary>
        ''' Asks the provider whether the folder id is still referenced elsewhere.
        ''' </summary>
        Public Shared Function InUse(provider As Provider, ByVal organizationalUnitFolderId As Integer) As Boolean
            ' Comparing an Integer with Nothing compares it with 0. An id of 0 returns False
            ' before the provider is checked, so InUse(Nothing, 0) returns False instead of
            ' throwing.
            If organizationalUnitFolderId = Nothing Then Return False
            If provider Is Nothing Then Throw New ArgumentNullException("provider")

            Return provider.OrganizationalUnitFolder.InUse(organizationalUnitFolderId)
        End Function
    End Class
End Namespace
