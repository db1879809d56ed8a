#Region "Option Statements"

Option Explicit On
Option Strict On

#End Region

#Region "Used Namespaces"

Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Functions
Imports GartaNia.Fundamentals.SerializableObject

#End Region

Namespace Model.Permission

    ''' <summary>
    ''' One row of a role-for-item search: one role shared with one user or group on one item, as
    ''' returned by LoadItems.
    ''' </summary>
    Public Class RoleForItemSearchEntry
        Inherits GartaNiaObject

        Public Const CONST_SYSTEM_DATETIME_PATTERN As String = "dd-MM-yyyy HH:mm:ss"
        Public Const CONST_SQL_DATETIME_PATTERN As String = "MM-dd-yyyy HH:mm:ss"
        Public Const CONST_SYSTEM_DATE_PATTERN As String = "dd-MM-yyyy"

        Private _Type_Image As Enums.Images

        Friend Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' The constructor is Friend, so code outside this assembly gets instances only through
        ''' Create, which rejects a Nothing provider. Shadows hides the base Create, so a call
        ''' through a GartaNiaObject reference does not reach this one.
        ''' </summary>
        Public Shared Shadows Function Create(provider As Provider) As RoleForItemSearchEntry
            If provider Is Nothing Then Throw New ArgumentNullException("provider")

            Return New RoleForItemSearchEntry(provider)
        End Function

        ''' <summary>
        ''' The role which permissions are shared.
        ''' </summary>
        ''' <remarks>This property is not saved in the database. It is loaded from a view.</remarks>
        Public Property Role As OrganizationalRole

        ''' <summary>
        ''' Never returns Nothing; without a Role the name is an empty string.
        ''' </summary>
        Public ReadOnly Property RoleName As String
            Get
                If Me.Role IsNot Nothing Then
                    Return Me.Role.DisplayName
                End If
                Return String.Empty
            End Get

        End Property

        ''' <summary>
        ''' The role's image.
        ''' </summary>
        ''' <remarks>This property is not saved in the database. It is loaded from a view.</remarks>
        Public Property Role_Image16x16 As Drawing.Bitmap

        ''' <summary>
        ''' The type of user/group permission.
        ''' </summary>
        ''' <remarks>This property is not saved in the database. It is loaded from a view.</remarks>
        Public Property Type As RoleForItemSearchQueryType

        Public ReadOnly Property Type_DisplayName As String
            Get
                Return EnumValueToLabel.EnumValueToString(Me.Type)
            End Get
        End Property

        ''' <summary>
        ''' Only Group and User have an image. Any other Type value, including an undefined one cast
        ''' in FromXml, gives Images.None.
        ''' </summary>
        Public ReadOnly Property Type_Image As Enums.Images
            Get
                Select Case Me.Type
                    Case RoleForItemSearchQueryType.Group
                        Return Images.Type_Group
                    Case RoleForItemSearchQueryType.User
                        Return Images.Type_User
                End Select

                Return Images.None
            End Get
        End Property

        Public Property Type_Image16x16 As Drawing.Bitmap

        ''' <summary>
        ''' The name of the user/group which permission is shared.
        ''' </summary>
        ''' <remarks>This property is not saved in the database. It is loaded from a view.</remarks>
        Public Property AssignedToName As String

        ''' <summary>
        ''' The Id of the user/group which permission is shared.
        ''' </summary>
        ''' <remarks>This property is not saved in the database. It is loaded from a view.</remarks>
        Public Property AssignedToId As Integer

        ''' <summary>
        ''' The name of the user who shared the permission.
        ''' </summary>
        ''' <remarks>This property is not saved in the database. It is loaded from a view.</remarks>
        Public Property CreatedByName As String

        ''' <summary>
        ''' The Id of the user who shared the permission.
        ''' </summary>
        ''' <remarks>This property is not saved in the database. It is loaded from a view.</remarks>
        Public Property CreatedById As Integer

        ''' <summary>
        ''' The TableId of the item
        ''' </summary>
        ''' <remarks>This property is not saved in the database. It is loaded from a view.</remarks>
        Public Property TableId As TableId

        Public ReadOnly Property TableId_DisplayName As String
            Get
                Return EnumValueToLabel.EnumValueToString(Provider, Me.TableId)
            End Get
        End Property

        Public ReadOnly Property TableId_Image As Enums.Images
            Get
                Return GartaNiaObject.GetDefaultImageByTableId(Me.TableId)
            End Get

        End Property

        Public Property TableId_Image16x16 As Drawing.Bitmap

        ''' <summary>
        ''' The Id of the OuItem.
        ''' </summary>
        ''' <remarks>This property is not saved in the database. It is loaded from a view.</remarks>
        Public Property OuItemId As Integer

        ''' <summary>
        ''' The name of the OuItem.
        ''' </summary>
        ''' <remarks>This property is not saved in the database. It is loaded from a view.</remarks>
        Public Property OuItemName As String

        ''' <summary>
        ''' The Path to the OuItem.
        ''' </summary>
        ''' <remarks>This property is not saved in the database. It is loaded from a view.</remarks>
        Public Property OuItemPath As String

        ''' <summary>
        ''' The number of records the role has the permission for.
        ''' </summary>
        ''' <remarks>This property is not saved in the database. It is loaded from a view.</remarks>
        Public Property RecordsCount As Integer

        ''' <summary>
        ''' Returns a list of RoleForItemSearchEntries based on the provided SearchQuery.
        ''' </summary>
        ''' <param name="provider">A Provider class element.</param>
        ''' <param name="searchQuery">A RoleForItemSearchQuery class element.</param>
        Public Shared Shadows Function LoadItems(provider As Provider, searchQuery As RoleForItemSearchQuery) As GartaNiaObjectList(Of RoleForItemSearchEntry)
            ' Only provider is checked; searchQuery is passed through to the loader unchecked.
            If provider Is Nothing Then Throw New ArgumentNullException("provider")

            Dim items As GartaNiaObjectList(Of RoleForItemSearchEntry) = provider.Role.LoadRolesForItem(searchQuery)

            ' Callers always get a list, never Nothing; an empty list means nothing matched.
            If items Is Nothing Then items = New GartaNiaObjectList(Of RoleForItemSearchEntry)()

            Return items
        End Function


        Public Overrides Function ToXml(parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
            Dim self As System.Xml.XmlElement = MyBase.ToXml(parentElement)

            ' Role is written as a child element only when it is set.
            If Me.Role IsNot Nothing Then
                Me.Role.ToXml(self, "role")
            End If

            ' FromXml reads these same attribute names, so renaming one here needs the same rename
            ' there.
            SetAttribute(self, "type", Me.Type)
            SetAttribute(self, "assignedToName", Me.AssignedToName)
            SetAttribute(self, "assignedToId", Me.AssignedToId)

            SetAttribute(self, "createdByName", Me.CreatedByName)
            SetAttribute(self, "createdById", Me.CreatedById)

            SetAttribute(self, "recordsCount", Me.RecordsCount)
            SetAttribute(self, "tableId", Me.TableId)
            SetAttribute(self, "ouItemName", Me.OuItemName)
            SetAttribute(self, "ouItemPath", Me.OuItemPath)
            SetAttribute(self, "ouItemId", Me.OuItemId)

            Return self
        End Function

        Public Shared Shadows Function FromXml(provider As Provider, currentElement As System.Xml.XmlElement) As RoleForItemSearchEntry

            ' The element name must equal the class name exactly, compared case-sensitively.
            ' Otherwise ArgumentException is thrown before any attribute is read.
            If currentElement.Name <> GetType(RoleForItemSearchEntry).Name Then Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(RoleForItemSearchEntry).Name, currentElement.Name))

            Dim value As New RoleForItemSearchEntry(provider)

            value.AssignedToId = GetInteger(currentElement, "assignedToId")
            ' DirectCast from Integer does not check the value against the enum. An unknown number
            ' becomes an undefined Type instead of raising an error.
            value.Type = DirectCast(GetInteger(currentElement, "type"), RoleForItemSearchQueryType)
            value.AssignedToName = GetString(currentElement, "assignedToName")
            value.CreatedById = GetInteger(currentElement, "createdById")
            value.CreatedByName = GetString(currentElement, "createdByName")
            value.RecordsCount = GetInteger(currentElement, "recordsCount")
            value.TableId = DirectCast(GetInteger(currentElement, "tableId"), TableId)
            value.OuItemName = GetString(currentElement, "ouItemName")
            value.OuItemPath = GetString(currentElement, "ouItemPath")
            value.OuItemId = GetInteger(currentElement, "ouItemId")

            ' The "role" child is always requested, even though ToXml leaves it out when Role is
            ' Nothing.
            value.Role = OrganizationalRole.FromXml(provider, currentElement, "role")

            Return value
        End Function

        ''' <summary>
        ''' Does nothing; an entry keeps its loaded values until LoadItems is run again.
        ''' </summary>
        Public Overrides Sub Reload()

        End Sub
    End Class

End Namespace
