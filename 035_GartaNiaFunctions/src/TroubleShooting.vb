''' <summary>
''' Appends a timestamped line to functions_track.txt in the executing assembly's folder, but only
''' when that file already exists, so tracking is switched on by creating the file; any error is
''' ignored.
''' </summary>
Public Class TroubleShooting
    Private Shared TrackPath As String = ""
    Public Shared Sub Track(message As String)
        Try
            TrackPath = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().GetName().CodeBase.Replace("file:///", "").Replace("\", "/")), "functions_track.txt")
            If System.IO.File.Exists(TrackPath) Then
                System.IO.File.AppendAllText(TrackPath, DateTime.Now.ToShortDateString & " " & DateTime.Now.ToLongTimeString & " : " & message & vbNewLine)
            End If
        Catch ex As Exception
        End Try
    End Sub
End Class
