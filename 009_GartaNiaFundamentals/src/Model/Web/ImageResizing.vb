' Names three resizing modes, implicitly numbered 0, 1 and 2 by declaration order.
Namespace Model.Web
    Public Enum ImageResizing As Integer
        Fit
        Crop
        Cover
    End Enum
End Namespace
