' Loads, saves, deletes and name-checks SQL views through the provider's Execute. Views are
' handled one at a time by id, or as the list attached to a parent given by a TableId and a record
' id. Single views are parsed from the reply's XML element and lists from its text. Null replies
' give Nothing, 0 or False depending on the return type. SaveList sends a whole list for a parent
' in one request, and neither it nor Delete reads the reply.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Providers

Namespace Model.Providers.WebService

Public Class SQLView
    Inherits GartaNia.Fundamentals.Model.Providers.SQLView

    Public Sub New(ByVal provider As Provider)
        MyBase.New(provider)
    End Sub

    Public ReadOnly Property WebServiceProvider As Provider
        Get
            Return Me.Provider
        End Get
    End Property

    Public Overrides Function LoadByParent(tableId As TableId, recordId As Integer) As GartaNiaObjectList(Of Model.SQLView)
        Dim request As New Provider.Request
        ' tableId is added as the TableId value itself; tableId and recordId together name the
        ' parent.
        request.Parameters.Add("tableId", tableId)
        request.Parameters.Add("recordId", recordId)

        Dim response As Provider.Response = WebServiceProvider.Execute(Job.LoadSQLViewByParent, request)
        If response.ServerReturnedNull Then
            Return Nothing
        Else
            ' The parsed list is returned directly, without an intermediate variable.
            Return GartaNiaObjectList(Of Model.SQLView).FromXmlString(Provider.SQLView, response.ToString)
        End If
    End Function

    Public Overrides Function LoadById(SQLViewId As Integer) As Model.SQLView
        Dim request As New Provider.Request
        request.Parameters.Add("SQLViewId", SQLViewId)

        Dim response As Provider.Response = WebServiceProvider.Execute(Job.LoadSQLViewById, request)
        If response.ServerReturnedNull Then
            Return Nothing
        Else
            ' A single view comes from the reply's XML element rather than its text.
            Return Model.SQLView.FromXml(Me.Provider, response.ToXmlElement)
        End If

    End Function

    Public Overrides Function LoadAll() As GartaNiaObjectList(Of Model.SQLView)
        Dim req As New Provider.Request

        ' An empty request is sent, so no filter is applied on this side.
        Dim response As Provider.Response = WebServiceProvider.Execute(Job.LoadSQLViewAll, req)
        If response.ServerReturnedNull Then
            Return Nothing
        Else
            Dim sqlViewList As New GartaNiaObjectList(Of Model.SQLView)
            sqlViewList = GartaNiaObjectList(Of Model.SQLView).FromXmlString(Provider.SQLView, response.ToString)
            Return sqlViewList
        End If
    End Function

    Public Overrides Function Save(SQLView As Model.SQLView) As Integer
        Dim request As New Provider.Request
        request.Parameters.Add("SQLView", SQLView.ToXmlString)

        Dim response As Provider.Response = WebServiceProvider.Execute(Job.SaveSQLView, request)
        ' A null reply yields 0; otherwise CInt reads the reply text and throws
        ' InvalidCastException if it is not numeric.
        If response.ServerReturnedNull Then
            Return 0
        Else
            Return CInt(response.ToString)
        End If
    End Function

    Public Overrides Sub Delete(ByVal SQLViewId As Integer)
        Dim req As New Provider.Request
        ' The id is sent as its string form here and in CheckName, while LoadById sends it as an
        ' Integer.
        req.Parameters.Add("SQLViewId", SQLViewId.ToString)

        WebServiceProvider.Execute(Job.DeleteSQLView, req)
    End Sub

    Public Overrides Function CheckName(SQLViewId As Integer, Name As String) As Boolean
        Dim request As New Provider.Request
        request.Parameters.Add("SQLViewId", SQLViewId.ToString)
        request.Parameters.Add("Name", Name)

        Dim response As Provider.Response = WebServiceProvider.Execute(Job.CheckNameSQLView, request)
        ' A null reply counts as False; otherwise CBool reads the reply text.
        If response.ServerReturnedNull Then
            Return False
        Else
            Return CBool(response.ToString)
        End If
    End Function

    Public Overrides Sub SaveList(sqlViewList As GartaNiaObjectList(Of Model.SQLView), tableId As TableId, recordId As Integer)
        Dim request As New Provider.Request
        request.Parameters.Add("tableId", tableId)
        request.Parameters.Add("recordId", recordId)
        ' The whole list goes as one XML string together with the parent's tableId and recordId,
        ' so all views travel in a single call.
        request.Parameters.Add("sqlViewList", sqlViewList.ToXmlString)

        WebServiceProvider.Execute(Job.SaveSQLViewList, request)
    End Sub
End Class

End Namespace
