' Implements the user-defined menu provider by forwarding each call to a remote web service. Every
' method builds a Provider.Request, adds named parameters, and passes it to Execute with a Job
' value that names the server operation. The Provider.Response is then turned into a typed result:
' CBool or CInt on its text for flags and ids, FromXml on its XML element for one menu, and
' FromXmlString for a list. When the server reports a null result, most methods return a default
' (False, 0 or Nothing) instead of parsing.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Interfaces
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Menu

Namespace Model.Providers.WebService.Menu
Public Class UserDefinedMenu
    Inherits GartaNia.Fundamentals.Model.Providers.Menu.UserDefinedMenu

    Public Sub New(provider As Provider)
        MyBase.New(provider)
    End Sub

#Region " Private Properties "

    ''' <summary>
    ''' Casts the base class's Provider back to the Provider type the constructor accepts, so
    ''' Execute can be called on it.
    ''' </summary>
    Private ReadOnly Property WebServiceProvider() As Provider
        Get
            Return CType(Provider, Provider)
        End Get
    End Property

#End Region


    ''' <summary>
    ''' Sends both the id and the name so the server can judge the name against a given menu. A null
    ''' reply counts as False; otherwise the text must parse as a Boolean such as True or False, or
    ''' CBool throws.
    ''' </summary>
    Public Overrides Function CheckName(id As Integer, name As String) As Boolean
        Dim request As New Provider.Request
        request.Parameters.Add("id", id)
        request.Parameters.Add("name", name)
        Dim response As Provider.Response = WebServiceProvider.Execute(Job.UserDefinedMenu__CheckName, request)
        If response.ServerReturnedNull Then Return False

        Return CBool(response.ToString)
    End Function
    Public Overrides Function InUse(userDefinedMenuId As Integer) As Boolean
        Dim request As New Provider.Request
        request.Parameters.Add("userDefinedMenuId", userDefinedMenuId)
        Dim response As Provider.Response = WebServiceProvider.Execute(Job.UserDefinedMenu__InUse, request)
        ' Nothing returned from a Boolean function becomes False, so a null reply reads as not in
        ' use.
        If response.ServerReturnedNull Then Return Nothing

        Return CBool(response.ToString)
    End Function
    Public Overrides Function LoadById(userDefinedMenuId As Integer) As Model.Menu.UserDefinedMenu
        Dim request As New Provider.Request
        request.Parameters.Add("userDefinedMenuId", userDefinedMenuId)
        Dim response As Provider.Response = WebServiceProvider.Execute(Job.UserDefinedMenu_LoadById, request)
        If response.ServerReturnedNull Then Return Nothing

        ' The menu is rebuilt from the reply's XML element and given the same provider instance
        ' this object holds.
        Return Model.Menu.UserDefinedMenu.FromXml(Me.Provider, response.ToXmlElement)
    End Function
    Public Overrides Function LoadByTypeIdAndType(typeId As Integer, nodeType As NodeType, menuStyle As UserDefinedMenuStyle) As Model.Menu.UserDefinedMenu
        Dim request As New Provider.Request
        request.Parameters.Add("typeId", typeId)
        request.Parameters.Add("nodeType", nodeType)
        request.Parameters.Add("menuStyle", CInt(menuStyle))
        Dim response As Provider.Response = WebServiceProvider.Execute(Job.UserDefinedMenu_LoadByTypeIdAndType, request)
        If response.ServerReturnedNull Then Return Nothing

        Return Model.Menu.UserDefinedMenu.FromXml(Me.Provider, response.ToXmlElement)
    End Function
    Public Overrides Function LoadByType(type As UserDefinedMenuType) As GartaNiaObjectList(Of Model.Menu.UserDefinedMenu)
        Dim request As New Provider.Request
        request.Parameters.Add("type", CInt(type))
        Dim response As Provider.Response = WebServiceProvider.Execute(Job.UserDefinedMenu_LoadByType, request)
        If response.ServerReturnedNull Then Return Nothing

        Dim data As New GartaNiaObjectList(Of Model.Menu.UserDefinedMenu)
        ' Unlike the single-menu loads, the list is parsed from the reply's text rather than from
        ' its XML element.
        Return GartaNiaObjectList(Of Model.Menu.UserDefinedMenu).FromXmlString(Me.Provider.UserDefinedMenu, response.ToString)
    End Function
    Public Overrides Function Save(userDefinedMenu As Model.Menu.UserDefinedMenu) As Integer
        Dim request As New Provider.Request
        ' The whole menu is serialized to one XML string parameter. The reply text is taken as the
        ' saved menu's id, and 0 is returned on a null reply.
        request.Parameters.Add("userDefinedMenu", userDefinedMenu.ToXmlString)
        Dim response As Provider.Response = WebServiceProvider.Execute(Job.UserDefinedMenu_Save, request)
        If response.ServerReturnedNull Then Return 0

        Return CInt(response.ToString)
    End Function
    Public Overrides Sub Delete(userDefinedMenuId As Integer)
        Dim request As New Provider.Request
        request.Parameters.Add("userDefinedMenuId", userDefinedMenuId)
        ' The response is discarded, so the caller gets no sign of whether anything was deleted.
        WebServiceProvider.Execute(Job.UserDefinedMenu_Delete, request)
    End Sub
    Public Overrides Function ReplaceTagsWithCustomDataValues(stringWithTags As String, nodeType As NodeType, id As Integer) As String
        Dim request As New Provider.Request
        request.Parameters.Add("stringWithTags", stringWithTags)
        request.Parameters.Add("nodeType", CInt(nodeType))
        request.Parameters.Add("id", id)
        Dim response As Provider.Response = WebServiceProvider.Execute(Job.UserDefinedMenu__ReplaceTagsWithCustomDataValues, request)
        ' The tag replacement is done by the server, and its reply text is returned directly.
        Return response.ToString
    End Function

    Public Overrides Function GlobalMenuExists() As Boolean
        Dim request As New Provider.Request
        ' Both global-menu calls send a request with no parameters.
        Dim response As Provider.Response = WebServiceProvider.Execute(Job.UserDefinedMenu_GlobalMenuExists, request)
        If response.ServerReturnedNull Then Return Nothing

        Return CBool(response.ToString)
    End Function
    Public Overrides Function LoadGlobalMenu() As Model.Menu.UserDefinedMenu
        Dim request As New Provider.Request
        Dim response As Provider.Response = WebServiceProvider.Execute(Job.UserDefinedMenu_LoadGlobalMenu, request)
        If response.ServerReturnedNull Then Return Nothing

        Return Model.Menu.UserDefinedMenu.FromXml(Me.Provider, response.ToXmlElement)
    End Function

End Class
End Namespace
