''' <summary>
''' Declares a public comparer class with no members.
''' </summary>
Public Class OneDriveItemComparer
End Class
