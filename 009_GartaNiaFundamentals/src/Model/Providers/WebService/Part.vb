' Each part operation becomes one web service job: save, merge, delete, load by parent, search,
' load by id or e-mail list, reset address-merge properties and replace responsible users.
' Arguments are put into a Provider.Request under named keys, and WebServiceProvider.Execute runs
' the job. The list methods parse the reply text into a GartaNiaObjectList, with Me.Provider.Part
' as context. They return Nothing when the response reports ServerReturnedNull. Save and
' ReplaceResponsible read the reply text directly.
Imports GartaNia.Fundamentals.Enums

Namespace Model.Providers.WebService
Public Class Part
    Inherits Model.Providers.Part

    Public Sub New(provider As WebService.Provider)
        MyBase.New(provider)
    End Sub

    Public ReadOnly Property WebServiceProvider As Provider
        Get
            Return DirectCast(Me.Provider, Provider)
        End Get
    End Property
    Public Overrides Function Save(ByVal Part As Model.Part.Part) As Integer
        Dim request As New Provider.Request
        request.Parameters.Add("part", Part.ToXmlString())
        Dim response As Provider.Response = WebServiceProvider.Execute(Job.SavePart, request)
        ' The reply must convert with CInt, or CInt throws. It is not checked for
        ' ServerReturnedNull first.
        Return CInt(response.ToString())
    End Function
    ''' <summary>
    ''' Source and destination are each given as a record id paired with a table id. The TableId
    ''' values are added as enum values, unlike the integer casts used in other providers.
    ''' </summary>
    Public Overrides Sub Merge(sourceRecordId As Integer, sourceTableId As TableId, destinationRecordId As Integer, destinationTableId As TableId)
        Dim request As New Provider.Request
        request.Parameters.Add("sourceRecordId", sourceRecordId)
        request.Parameters.Add("sourceTableId", sourceTableId)
        request.Parameters.Add("destinationRecordId", destinationRecordId)
        request.Parameters.Add("destinationTableId", destinationTableId)
        WebServiceProvider.Execute(Job.MergePart, request)
    End Sub
    Public Overrides Sub Delete(partId As Integer)
        Dim request As New Provider.Request
        ' The id is sent as its string form here and in ResetAddressMergeProperties, while other
        ' methods add raw integers.
        request.Parameters.Add("partId", partId.ToString())
        WebServiceProvider.Execute(Job.DeletePart, request)
    End Sub
    ''' <summary>
    ''' The parent is the record with recordId in the table tableId. Both flags default to False and
    ''' are passed on unchanged to the server job.
    ''' </summary>
    Public Overrides Function LoadByParent(recordId As Integer, tableId As TableId, Optional loadAllData As Boolean = False, Optional loadContactData As Boolean = False) As GartaNiaObjectList(Of Model.Part.Part)
        Dim request As New Provider.Request
        request.Parameters.Add("recordId", recordId)
        request.Parameters.Add("tableId", tableId)
        request.Parameters.Add("loadAllData", loadAllData)
        request.Parameters.Add("loadContactData", loadContactData)

        Dim response As Provider.Response = WebServiceProvider.Execute(Job.GetPartsByParent, request)
        If response.ServerReturnedNull Then Return Nothing
        Dim parts As New GartaNiaObjectList(Of Model.Part.Part)
        parts = GartaNiaObjectList(Of Model.Part.Part).FromXmlString(Me.Provider.Part, response.ToString())
        Return parts
    End Function
    ''' <summary>
    ''' The searchUsingCPRService flag is passed straight to the server, which decides how the
    ''' search string is matched.
    ''' </summary>
    Public Overrides Function SearchAll(searchString As String, searchUsingCPRService As Boolean) As GartaNiaObjectList(Of Model.Part.Part)
        Dim request As New Provider.Request
        request.Parameters.Add("searchString", searchString)
        request.Parameters.Add("searchUsingCPRService", searchUsingCPRService)
        Dim response As Provider.Response = WebServiceProvider.Execute(Job.SearchAllPart, request)
        If response.ServerReturnedNull Then Return Nothing
        Dim parts As New GartaNiaObjectList(Of Model.Part.Part)
        parts = GartaNiaObjectList(Of Model.Part.Part).FromXmlString(Me.Provider.Part, response.ToString())
        Return parts
    End Function
    Public Overrides Sub ResetAddressMergeProperties(partId As Integer)
        Dim request As New Provider.Request
        request.Parameters.Add("partId", partId.ToString())
        WebServiceProvider.Execute(Job.ResetAddressMergeProperties, request)
    End Sub
    ''' <summary>
    ''' idList and fieldList are plain strings sent as they are. Their format must match what the
    ''' LoadByIdListFieldNameList job expects, because nothing here splits or checks them.
    ''' </summary>
    Public Overrides Function LoadByIdListFieldNameList(tableId As TableId, idList As String, fieldList As String) As GartaNiaObjectList(Of Model.Part.Part)
        Dim request As New Provider.Request
        request.Parameters.Add("tableId", tableId)
        request.Parameters.Add("idList", idList)
        request.Parameters.Add("fieldList", fieldList)
        Dim response As Provider.Response = WebServiceProvider.Execute(Job.LoadByIdListFieldNameList, request)
        If response.ServerReturnedNull Then Return Nothing
        Dim parts As New GartaNiaObjectList(Of Model.Part.Part)
        parts = GartaNiaObjectList(Of Model.Part.Part).FromXmlString(Me.Provider.Part, response.ToString())
        Return parts
    End Function
    Public Overrides Function LoadByEmailList(emailList As String) As GartaNiaObjectList(Of Model.Part.Part)
        Dim request As New Provider.Request
        request.Parameters.Add("emailList", emailList)
        Dim response As Provider.Response = WebServiceProvider.Execute(Job.LoadByEmailList, request)
        If response.ServerReturnedNull Then Return Nothing
        Dim parts As New GartaNiaObjectList(Of Model.Part.Part)
        parts = GartaNiaObjectList(Of Model.Part.Part).FromXmlString(Me.Provider.Part, response.ToString())
        Return parts
    End Function
    ''' <summary>
    ''' All five arguments are sent as strings, and the Boolean is sent as its ToString form. The
    ''' server's reply text is returned unchanged, with no check for ServerReturnedNull.
    ''' </summary>
    Public Overrides Function ReplaceResponsible(CasePickerId As Integer, DocumentPickerId As Integer, FoldersUpdate As Boolean, UserIdToChange As Integer, UserIdToChangeWith As Integer) As String
        Dim request As New Provider.Request()
        request.Parameters.Add("casePickerId", CasePickerId.ToString())
        request.Parameters.Add("documentPickerId", DocumentPickerId.ToString())
        request.Parameters.Add("foldersUpdate", FoldersUpdate.ToString())
        request.Parameters.Add("userIdToChange", UserIdToChange.ToString())
        request.Parameters.Add("userIdToChangeWith", UserIdToChangeWith.ToString())

        Dim response As Provider.Response = WebServiceProvider.Execute(Job.ReplaceResponsible, request)
        Return response.ToString()
    End Function
End Class
End Namespace
