' Stands in for the permission jobs of the GartaNia application server that the client sends to learn
' what the user may do on a record (a file, a file folder ...): the functions of the roles the data's
' AllowableUserPermission records give that user on that record (tableId, recordId), read from the
' roles' function lists (OrganizationalRole elements, the model's element form); a document without
' permissions of its own has those of its file. A role given with
' allowed="0" takes its functions away again. What the data does not hold is not granted.
Partial Public Class JobHandler

    Private Const TABLE_FILE As String = "5"
    Private Const TABLE_DOCUMENT As String = "10"

    ''' <summary>
    ''' The permission job of RunJob's Select.
    ''' </summary>
    Private Function RunPermissionJob(ByVal name As String, ByVal p As Dictionary(Of String, String), ByVal caller As CallContext) As String
        Select Case name
            Case "LoadPermission"
                Return PermissionAnswer(UserFunctions(Argument(p, "tableId"), Argument(p, "recordId"), Argument(p, "userId")))
            Case "HasPermission"
                ' Without a record (table 0) the function is asked of the general permissions, which
                ' the client loads from table 165, record 1.
                Dim general As Boolean = Argument(p, "tableId") = "0"
                Return UserFunctions(If(general, "165", Argument(p, "tableId")), If(general, "1", Argument(p, "recordId")), Argument(p, "userId")).Contains(CInt(Argument(p, "functionId"))).ToString()
        End Select
        Return Nothing
    End Function

    ''' <summary>
    ''' The function numbers the user's allowed roles on the record grant, less those of the
    ''' roles denied there.
    ''' </summary>
    Private Function UserFunctions(ByVal tableId As String, ByVal recordId As String, ByVal userId As String) As IEnumerable(Of Integer)
        Dim given = _Data.Records("AllowableUserPermission").Where(Function(r) CStr(r.Attribute("tableId")) = tableId AndAlso CStr(r.Attribute("recordId")) = recordId AndAlso CStr(r.Attribute("userId")) = userId).ToList()
        ' A record given no permissions of the user's own has those of its parent in the tree (JobHandler.Documents.vb).
        Dim parent As Tuple(Of String, String) = If(given.Count = 0, PermissionParent(tableId, recordId), Nothing)
        If parent IsNot Nothing Then Return UserFunctions(parent.Item1, parent.Item2, userId)
        Dim allowed = given.Where(Function(r) CStr(r.Attribute("allowed")) <> "0").SelectMany(Function(r) RoleFunctions(CStr(r.Attribute("roleId"))))
        Dim denied = given.Where(Function(r) CStr(r.Attribute("allowed")) = "0").SelectMany(Function(r) RoleFunctions(CStr(r.Attribute("roleId"))))
        Return allowed.Except(denied).Distinct().ToList()
    End Function

    Private Function RoleFunctions(ByVal roleId As String) As IEnumerable(Of Integer)
        Dim role As XElement = _Data.FindRecord("OrganizationalRole", "roleId", roleId)
        If role Is Nothing OrElse role.Element("functions") Is Nothing Then Return Enumerable.Empty(Of Integer)()
        Return role.Element("functions").Elements().Select(Function(f) CInt(f.Attribute("functionId"))).ToList()
    End Function

    ''' <summary>
    ''' The table in the form the client's PermissionHashTable.FromXml reads from the "dictionary"
    ''' element: one PermissionHashTableItem (Key: the function number, Value: True) per function.
    ''' </summary>
    Private Shared Function PermissionAnswer(ByVal functions As IEnumerable(Of Integer)) As String
        Return ObjectAnswer(New XElement("dictionary",
                                         functions.Select(Function(f) New XElement("PermissionHashTableItem", New XElement("Key", f), New XElement("Value", True.ToString())))))
    End Function

End Class
