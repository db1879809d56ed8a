' Forwards user-defined menu item operations to a remote web service in the same way as the menu
' provider. Each method fills a Provider.Request with named parameters, calls Execute with the
' matching Job, and converts the Provider.Response into an id, an item or an item list. A null
' server reply yields Nothing, which becomes 0 for the Integer result of Save.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Interfaces
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Menu

Namespace Model.Providers.WebService.Menu
Public Class UserDefinedMenuItem
    Inherits GartaNia.Fundamentals.Model.Providers.Menu.UserDefinedMenuItem

    Public Sub New(provider As Provider)
        MyBase.New(provider)
    End Sub

#Region " Private Properties "

    ''' <summary>
    ''' Casts the base class's Provider to the web-service Provider so that Execute is reachable.
    ''' </summary>
    Private ReadOnly Property WebServiceProvider() As Provider
        Get
            Return CType(Provider, Provider)
        End Get
    End Property

#End Region

    Public Overrides Sub Delete(userDefinedMenuItemId As Integer)
        Dim request As New Provider.Request
        request.Parameters.Add("userDefinedMenuItemId", userDefinedMenuItemId)
        ' The reply is ignored, so a delete returns no result to the caller.
        WebServiceProvider.Execute(Job.UserDefinedMenuItem_Delete, request)
    End Sub
    Public Overrides Function LoadById(userDefinedMenuItemId As Integer) As Model.Menu.UserDefinedMenuItem
        Dim request As New Provider.Request
        request.Parameters.Add("userDefinedMenuItemId", userDefinedMenuItemId)
        Dim response As Provider.Response = WebServiceProvider.Execute(Job.UserDefinedMenuItem_LoadById, request)
        If response.ServerReturnedNull Then Return Nothing

        ' A single item is rebuilt from the reply's XML element using the same provider instance.
        Return Model.Menu.UserDefinedMenuItem.FromXml(Me.Provider, response.ToXmlElement)
    End Function
    Public Overrides Function LoadByParent(parentMenuId As Integer) As GartaNiaObjectList(Of Model.Menu.UserDefinedMenuItem)
        Dim request As New Provider.Request
        request.Parameters.Add("parentMenuId", parentMenuId)
        Dim response As Provider.Response = WebServiceProvider.Execute(Job.UserDefinedMenuItem_LoadByParent, request)
        If response.ServerReturnedNull Then Return Nothing

        Dim data As New GartaNiaObjectList(Of Model.Menu.UserDefinedMenuItem)
        ' The items under the given parent menu id arrive as one XML string and are parsed into a
        ' list in a single step.
        Return GartaNiaObjectList(Of Model.Menu.UserDefinedMenuItem).FromXmlString(Me.Provider.UserDefinedMenuItem, response.ToString)
    End Function
    Public Overrides Function Save(userDefinedMenuItem As Model.Menu.UserDefinedMenuItem) As Integer
        Dim request As New Provider.Request
        request.Parameters.Add("userDefinedMenuItem", userDefinedMenuItem.ToXmlString)
        Dim response As Provider.Response = WebServiceProvider.Execute(Job.UserDefinedMenuItem_Save, request)
        ' Nothing in an Integer return is 0, so a null reply reads as id 0. Otherwise the reply
        ' text is parsed with CInt.
        If response.ServerReturnedNull Then Return Nothing

        Return CInt(response.ToString)
    End Function
    Public Overrides Function LoadAllWithHotKey() As GartaNiaObjectList(Of Model.Menu.UserDefinedMenuItem)
        Dim request As New Provider.Request
        ' The request carries no parameters, so selecting the items that have a hot key is left to
        ' the server.
        Dim response As Provider.Response = WebServiceProvider.Execute(Job.UserDefinedMenuItem_LoadAllWithHotKey, request)
        If response.ServerReturnedNull Then Return Nothing

        Dim data As New GartaNiaObjectList(Of Model.Menu.UserDefinedMenuItem)
        Return GartaNiaObjectList(Of Model.Menu.UserDefinedMenuItem).FromXmlString(Me.Provider.UserDefinedMenuItem, response.ToString)
    End Function

End Class
End Namespace
