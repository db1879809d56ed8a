' The picture of an opened document as the client's list of opened documents (008) asks for it.

Namespace Global.GartaNia.Client.Icons
    Partial Public NotInheritable Class DocumentImages

        ''' <summary>
        ''' The picture of document in the given size, from its image and extension; with
        ''' withLockState a document checked out to someone is shown locked.
        ''' </summary>
        Public Shared Function GetBitmapForDocument_ByDocument(document As Global.GartaNia.Fundamentals.Model.Document, resolution As Global.GartaNia.Fundamentals.Enums.ImageResolution,
                                                               image As Global.GartaNia.Fundamentals.Enums.Images, extension As String, withLockState As Boolean, source As Object) As System.Drawing.Bitmap
            Dim parameters As New DocumentImageParams() With {.ImageEnum = image, .Extension = If(extension, String.Empty), .ImageResolution = resolution,
                .IsLocked = withLockState AndAlso document IsNot Nothing AndAlso document.CheckOutToId > 0}
            Return GetBitmapForDocument(parameters, source)
        End Function
    End Class
End Namespace
