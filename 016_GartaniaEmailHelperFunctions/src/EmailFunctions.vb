Option Strict On
Option Explicit On

Public Class EmailFunctions
    Public Shared Function FixTagsInHtmlBody(ByVal body As String) As String
        'html codes toevoegen die van origine niet aanwezig zijn, bijv Enters worden niet meegegeven, dus <br> toevoegen.
        If String.IsNullOrEmpty(body) Then Return String.Empty

        ' CRLF must be replaced first; otherwise the LF pass would leave a stray CR before
        ' each break.
        body = body.Replace(vbCrLf, "<br>")
        body = body.Replace(vbLf, "<br>")

        ' Only the exact lowercase "<html>" counts as already wrapped; anything else gets the
        ' full document shell.
        If Not body.Contains("<html>") Then
            'Body vanuit Outlook bevatten geen <html code>
            body = "<p>" & body & "</p>"
            body = "<html>" & vbCrLf & "<head></head>" & vbCrLf & "<body link=blue vlink=purple>" & vbCrLf & body
            body = body & vbCrLf & "</body>" & vbCrLf & "</html>"
        End If

        Return body
    End Function
End Class
