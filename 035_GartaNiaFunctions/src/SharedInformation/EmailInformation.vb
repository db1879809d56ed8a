' Holds an e-mail subject together with the id and type of the object it belongs to, and persists
' them as one text file. Save writes three NUL-separated fields to StoragePath, and ReadFromFile
' splits the file back into those fields.
Imports GartaNia.Fundamentals.Enums

Namespace SharedInformation

    Public Class EmailInformation
        Public Property StoragePath As String
        Public Property Subject As String
        Public Property ObjectId As Integer
        Public Property ObjectType As GartaNia.Fundamentals.Enums.NodeType

        Public Sub New(storagePath As String,
                       subject As String,
                       objectId As Integer,
                       objectType As GartaNia.Fundamentals.Enums.NodeType)
            Me.StoragePath = storagePath
            Me.Subject = subject
            Me.ObjectId = objectId
            Me.ObjectType = objectType
        End Sub

        Private Sub New()
        End Sub

        Public Sub Save()

            ' NUL characters are stripped from the subject so it cannot shift the split positions.
            ' For example, subject "A", id 7 and type 2 are written as "A", NUL, "7", NUL, "2".
            System.IO.File.WriteAllText(Me.StoragePath,
                                        $"{Me.Subject.Replace(Chr(0), "")}{Chr(0)}{Me.ObjectId}{Chr(0)}{CInt(Me.ObjectType)}")

        End Sub

        Public Shared Function ReadFromFile(storagePath As String) As EmailInformation
            If IO.File.Exists(storagePath) Then

                Dim content As String = System.IO.File.ReadAllText(storagePath)
                Dim values = content.Split(Chr(0))

                ' Uses the private constructor, so StoragePath is not set on the returned object.
                ' If the file does not exist, the function returns Nothing.
                Dim emailInfo = New EmailInformation
                emailInfo.Subject = values(0)
                emailInfo.ObjectId = values(1)
                emailInfo.ObjectType = CType(values(2), GartaNia.Fundamentals.Enums.NodeType)
                Return emailInfo
            End If
        End Function

    End Class
End Namespace
