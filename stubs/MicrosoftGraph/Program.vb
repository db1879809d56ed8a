' Stands in for Microsoft Graph's OneDrive thumbnail content, which cannot be had here. It listens
' on 127.0.0.1 and answers
'   GET /v1.0/drives/{drive-id}/items/{item-id}/thumbnails/{set}/{size}/content
' (also /me/drive/items/{item-id}/...) with a PNG of the size the path asks for: small (96x96),
' medium (176x176), large (800x800) or c{width}x{height}, filled with a colour taken from the
' item id and labelled with it, so each item has its own picture.
'
'   mono MicrosoftGraph.exe [port]
'
' Stop it with Enter or by ending its process.
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Net
Imports System.Text

Module Program

    Function Main(ByVal args As String()) As Integer
        Dim port As Integer = If(args.Length > 0, CInt(args(0)), 8767)
        Dim listener As New HttpListener()
        listener.Prefixes.Add(String.Format("http://127.0.0.1:{0}/", port))
        listener.Start()
        Console.WriteLine("Microsoft Graph thumbnail stand-in on http://127.0.0.1:{0}/v1.0/", port)

        Dim worker As New Threading.Thread(Sub() Serve(listener))
        worker.IsBackground = True
        worker.Start()
        If Console.IsInputRedirected Then
            worker.Join()
        Else
            Console.ReadLine()
        End If
        listener.Stop()
        Return 0
    End Function

    Private Sub Serve(listener As HttpListener)
        Do While listener.IsListening
            Dim context As HttpListenerContext
            Try
                context = listener.GetContext()
            Catch ex As HttpListenerException
                Exit Do
            End Try
            Dim status As Integer = 200
            Dim contentType As String = "image/png"
            Dim body As Byte()
            Try
                body = Thumbnail(context.Request.Url.AbsolutePath)
                If body Is Nothing Then
                    status = 404
                    contentType = "application/json"
                    body = Encoding.UTF8.GetBytes("{""error"":{""code"":""itemNotFound"",""message"":""No thumbnail at " & context.Request.Url.AbsolutePath & """}}")
                End If
            Catch ex As Exception
                status = 500
                contentType = "text/plain"
                body = Encoding.UTF8.GetBytes(ex.Message)
            End Try
            Console.WriteLine("{0} {1} -> {2}", context.Request.HttpMethod, context.Request.Url.AbsolutePath, status)
            Try
                context.Response.StatusCode = status
                context.Response.ContentType = contentType
                context.Response.ContentLength64 = body.Length
                context.Response.OutputStream.Write(body, 0, body.Length)
                context.Response.OutputStream.Close()
            Catch ex As Exception
                ' The client went away.
            End Try
        Loop
    End Sub

    ''' <summary>The PNG for a thumbnail content path, or Nothing when the path is not one.</summary>
    Private Function Thumbnail(path As String) As Byte()
        Dim segments As String() = path.Trim("/"c).Split("/"c)
        Dim items As Integer = Array.IndexOf(segments, "items")
        Dim thumbnails As Integer = Array.IndexOf(segments, "thumbnails")
        If items < 0 OrElse thumbnails <> items + 2 OrElse segments.Length <> thumbnails + 4 OrElse segments(segments.Length - 1) <> "content" Then Return Nothing
        Dim itemId As String = Uri.UnescapeDataString(segments(items + 1))
        Dim size As Size = ThumbnailSize(segments(thumbnails + 2))
        If size.IsEmpty Then Return Nothing

        Dim hash As Integer = itemId.Aggregate(17, Function(h, c) (h * 31 + AscW(c)) And &HFFFFFF)
        Using picture As New Bitmap(size.Width, size.Height)
            Using g As Graphics = Graphics.FromImage(picture)
                g.Clear(Color.FromArgb(255, (hash >> 16) And &HFF, (hash >> 8) And &HFF, hash And &HFF))
                Using font As New Font(FontFamily.GenericSansSerif, Math.Max(6, size.Height \ 8), GraphicsUnit.Pixel)
                    g.DrawString(itemId, font, Brushes.White, New RectangleF(0, 0, size.Width, size.Height))
                End Using
            End Using
            Using stream As New MemoryStream()
                picture.Save(stream, ImageFormat.Png)
                Return stream.ToArray()
            End Using
        End Using
    End Function

    Private Function ThumbnailSize(name As String) As Size
        Select Case name.ToLowerInvariant()
            Case "small"
                Return New Size(96, 96)
            Case "medium"
                Return New Size(176, 176)
            Case "large"
                Return New Size(800, 800)
        End Select
        ' Custom sizes: c{width}x{height}, e.g. c32x32.
        Dim match = System.Text.RegularExpressions.Regex.Match(name, "^c(\d{1,4})x(\d{1,4})$")
        If match.Success Then Return New Size(CInt(match.Groups(1).Value), CInt(match.Groups(2).Value))
        Return Size.Empty
    End Function

End Module
