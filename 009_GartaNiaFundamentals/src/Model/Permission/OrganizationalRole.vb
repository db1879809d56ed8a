' Represents a role whose RoleType is always Organizational. Its shared members create one, load
' all roles or one by id, build a placeholder, read one from XML, and read the configured role id
' for responsibles from global settings.
Imports System.Xml
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Setting

Namespace Model.Permission
Public NotInheritable Class OrganizationalRole
    Inherits Role


    Friend Sub New(currentProvider As Provider)
        MyBase.New(currentProvider)
    End Sub


    Public Overrides ReadOnly Property RoleType As RoleType
        Get
            Return RoleType.Organizational
        End Get
    End Property

    Public Shared Function Create(currentProvider As Provider) As OrganizationalRole
        If currentProvider Is Nothing Then _
           Throw New ArgumentNullException("provider")
        Return New OrganizationalRole(currentProvider)
    End Function
    ''' <summary>
    ''' Returns -1 while Settings.SharedProvider is not set. Otherwise it returns the user-setting
    ''' value of the Related_role_for_responsible setting.
    ''' </summary>
    Public Shared ReadOnly Property Related_role_for_responsible_Id() As Integer
        Get
            If Global.GartaNia.Fundamentals.Model.Settings.SharedProvider Is Nothing Then Return -1

            Return Global.GartaNia.Fundamentals.Model.Settings.AllSettings(SettingEnum.Related_role_for_responsible).Value(TypeSetting.UserSetting)
        End Get
    End Property
    Public Shared Function LoadAll(currentProvider As Provider) As GartaNiaObjectList(Of OrganizationalRole)
        Return currentProvider.Role.LoadAllOrganizationalRoles()
    End Function
    ''' <summary>
    ''' Loads through the generic Role loader and returns Nothing both when no role exists and when
    ''' the id belongs to another role type.
    ''' </summary>
    Public Shared Function LoadById(currentProvider As Provider, id As Integer) As OrganizationalRole
        Dim loadedRole As Role = Role.LoadByRoleId(currentProvider, id, False)
        If loadedRole IsNot Nothing AndAlso TypeOf loadedRole Is OrganizationalRole Then
            Return CType(loadedRole, OrganizationalRole)
        Else
            Return Nothing
        End If
    End Function
    Public Shared Function CreateDummyRole(currentProvider As Provider) As OrganizationalRole
        Dim dummyRole As OrganizationalRole = OrganizationalRole.Create(currentProvider)
        dummyRole.RoleId = -1
        dummyRole.DisplayName = Label.GetLabel("@custom_none", currentProvider)
        Return dummyRole
    End Function
    ''' <summary>
    ''' Searches the direct children named name, then their OrganizationalRole children. Each match
    ''' is parsed into a new role, so with several matches the last one wins, and with none the
    ''' result is Nothing.
    ''' </summary>
    Public Shared Function FromXml(currentProvider As Provider, parentElement As XmlElement, name As String) As OrganizationalRole
        Dim result As OrganizationalRole = Nothing
        If parentElement.HasChildNodes Then
            For Each node As XmlNode In parentElement.ChildNodes
                If node.Name = name Then
                    For Each subNode As XmlNode In node.ChildNodes
                        If subNode.Name = GetType(OrganizationalRole).Name Then
                            Dim roleElement As XmlElement = TryCast(subNode, XmlElement)
                            If roleElement IsNot Nothing Then
                                result = New OrganizationalRole(currentProvider)
                                Role.ParseXmlElement(currentProvider, roleElement, result)
                            End If
                        End If
                    Next
                End If
            Next
        End If
        Return result
    End Function
End Class
End Namespace
