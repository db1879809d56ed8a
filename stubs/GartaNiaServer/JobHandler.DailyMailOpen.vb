' Stands in for the job of the GartaNia application server that the client sends before it shows a
' document of the daily mail (one of JobHandler.DailyMail.vb's DailyMailDocuments), opened from the
' daily mail list or located by a .dno link: whether the user may see it. The daily mail is the
' licence's DailyMail module's: without it no document of it may be seen. A document moved from the
' daily mail into a file (WebServiceDocumentMove, JobHandler.Move.vb) lies in that file and is no
' longer one of the daily mail's.
Partial Public Class JobHandler

    ''' <summary>The daily mail document job of RunJob's Select.</summary>
    Private Function RunDailyMailOpenJob(ByVal name As String, ByVal p As Dictionary(Of String, String)) As String
        Select Case name
            Case "CanViewDailyMailDocument"
                Dim document As XElement = _Data.FindRecord("Document", "id", Argument(p, "documentid"))
                Return (HasModule(GartaNia.Fundamentals.Model.License.LicenseType.DailyMail) AndAlso _Data.FindUser("userId", Argument(p, "userId")) IsNot Nothing AndAlso
                        document IsNot Nothing AndAlso CStr(document.Attribute("deleted")) <> "1" AndAlso
                        DailyMailDocuments().Any(Function(n) CStr(n.Attribute("id")) = CStr(document.Attribute("id")))).ToString()
        End Select
        Return Nothing
    End Function

End Class
