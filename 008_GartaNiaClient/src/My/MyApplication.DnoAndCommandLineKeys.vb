' Turns a shortcut file into a Document and declares the keys the application accepts on its
' command line. The function reads the file's attributes through DocumentByDNO_GetDNOAttributes
' and accepts only entries typed as a document. It then reuses the shared DocumentByDNO when its
' Id or Number matches, and otherwise loads the document through Provider.
Imports System
Imports GartaNia.Fundamentals.Model
Imports Microsoft.WindowsAPICodePack.Shell
Imports GartaNia.Fundamentals.Model.Log
Namespace My
Partial Friend Class MyApplication

#Region "Extension"

    Friend Shared Function DocumentByDNO_GetByDNOShortcut(ByVal pathToDNOFile As String) As Document
        If String.IsNullOrEmpty(pathToDNOFile) OrElse Not IO.File.Exists(pathToDNOFile) Then Return Nothing

        Dim id As Int32 = 0
        Dim number As String = String.Empty
        Dim [case] As String = String.Empty
        Dim parentId As Int32 = 0
        Dim type As String = String.Empty

        If Not DocumentByDNO_GetDNOAttributes(pathToDNOFile, id, number, [case], parentId, type) Then Return Nothing
        ' The type check ignores case, so "Document" or "DOCUMENT" also passes.
        If String.IsNullOrEmpty(type) OrElse Not type.ToLower() = "document" Then Return Nothing

        Dim doc As Document = Nothing
        ' A positive id takes precedence over the number. With no id and an empty number, Nothing
        ' is returned.
        If id > 0 Then
            If DocumentByDNO IsNot Nothing AndAlso DocumentByDNO.Id = id Then
                ' The matching cached instance is reused with its conversation items emptied,
                ' rather than reloaded.
                doc = DocumentByDNO
                If doc.ConversationItems IsNot Nothing Then doc.ConversationItems.Clear()
            Else
                doc = Document.LoadById(Provider, id, False, False, False, False, False, False, False)
            End If
        ElseIf Not String.IsNullOrEmpty(number) Then
            If DocumentByDNO IsNot Nothing AndAlso DocumentByDNO.Number = number Then
                doc = DocumentByDNO
                If doc.ConversationItems IsNot Nothing Then doc.ConversationItems.Clear()
            Else
                doc = Document.LoadDocumentsByNumber(Provider, number, True)
            End If
        End If

        Return doc
    End Function

#End Region


#Region "Attributes"

    ''' <summary>
    ''' Values skip 3, 5 and 13, so the keys can't be treated as a contiguous range.
    ''' </summary>
    Public Enum CommandLineKeys
        SendTo = 0
        Server = 1
        Admin = 2
        ScanNote = 4
        DebugMode = 6
        LogMode = 7
        NoSplash = 8
        Hidden = 9
        Show = 10
        AutomationFileCreation = 11
        Conversion = 12
        Login = 14
        CaseNumber = 15
        LocateCaseNumber = 16
        LocateFolderId = 17
        IgnoreUpdate = 18
        Style = 19
        LocateDocumentNumber = 20
        ShowPropertiesDocumentNumber = 21
        OpenDocumentNumber = 22
        ShowPropertiesCaseNumber = 23
        DebugExtendedMode = 24
        SearchCaseIdentifier = 25
    End Enum

#End Region

#Region "Functions"
#End Region

End Class
End Namespace
