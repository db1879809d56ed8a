' Builds a taxonomy XML string from a folder tree on disk, turning each subfolder whose name
' starts with a digit and contains a space into a group element. GetXmlString creates the document
' and its root element ttt, then hands the root folder to ConvertFolderStructureToList. That
' method walks subfolders depth-first, calling FillXmlRecursive to append one group per accepted
' folder, and recurses into that folder with the new group as the parent. A counter passed by
' reference through the recursion totals accepted folders at every depth, and an empty string is
' returned when it stays at zero.
Imports System.IO
Imports System.Xml

Public Class ConvertFileSystemToTaxonomyXml

    Private _rootFolderPath As String
    Private _firstLevelIndexLength As Integer = 0
    Private _firstLevelIndexLengthDetected As Boolean = False

    ''' <summary>
    ''' Only stores the path; the folder itself is read when GetXmlString runs.
    ''' </summary>
    Public Sub New(rootFolderPath As String)
        _rootFolderPath = rootFolderPath
    End Sub

    Public Function GetXmlString() As String
        Try
            Dim allFolders As New List(Of TaxonomyItem)

            Dim rootDirectory As DirectoryInfo = New DirectoryInfo(_rootFolderPath)
            Dim counter As Integer = 0

            If rootDirectory IsNot Nothing Then

                Dim xmldoc As XmlDocument = New XmlDocument()
                Dim rootNode As XmlElement = xmldoc.CreateElement("ttt")

                ' counter is passed ByRef, so it totals accepted folders across every level of the
                ' recursion, not just the top level.
                ConvertFolderStructureToList(rootDirectory, rootNode, counter)

                xmldoc.AppendChild(rootNode)

                ' Zero means no folder matched, so callers get an empty string rather than an XML
                ' document holding only an empty root element.
                If counter = 0 Then
                    Return ""
                End If

                Return xmldoc.OuterXml

            End If
        Catch ex As Exception
            ' Any failure, such as a missing or unreadable folder, surfaces here with the original
            ' exception kept as the inner exception.
            Throw New Exception("Error converting file system to taxonomy XML", ex)
        End Try

    End Function

    Private Sub ConvertFolderStructureToList(rootDir As DirectoryInfo, groupElement As XmlElement, ByRef counter As Integer)
        Dim newItem As TaxonomyItem = Nothing

        If rootDir IsNot Nothing Then

            For Each diPath As DirectoryInfo In rootDir.GetDirectories
                Dim resultGroup As XmlElement

                ' Folders that fail this test are skipped together with everything beneath them,
                ' because recursion happens only for accepted folders.
                If StartsWithDigit(diPath.Name) AndAlso diPath.Name.Trim.Contains(" ") Then

                    ' Splitting into at most two parts keeps later spaces in the label: "01 Sales
                    ' and Marketing" gives Id "01" and Value "Sales and Marketing".
                    Dim parts As String() = diPath.Name.Split(New Char() {" "c}, 2)

                    If parts.Length = 2 Then
                        newItem = New TaxonomyItem
                        newItem.Id = parts.GetValue(0)
                        newItem.Value = parts.GetValue(1)

                        resultGroup = FillXmlRecursive(newItem, groupElement)
                        counter += 1
                        ' The new group becomes the parent, so subfolders nest as child group
                        ' elements inside it.
                        ConvertFolderStructureToList(diPath, resultGroup, counter)

                    End If
                End If

            Next

        End If

    End Sub

    ''' <summary>
    ''' Appends a group holding a groupName (id attribute plus label text) and an empty groupNote,
    ''' e.g. group &gt; groupName id="01" "Sales" + groupNote, and returns the group so children can
    ''' be added beneath it.
    ''' </summary>
    Private Function FillXmlRecursive(taxonomyItem As TaxonomyItem, groupElement As XmlElement) As XmlElement

        Dim parentElement As XmlElement = groupElement.OwnerDocument.CreateElement("group")
        Dim groupNameElement As XmlElement = groupElement.OwnerDocument.CreateElement("groupName")
        Dim groupNoteElement As XmlElement = groupElement.OwnerDocument.CreateElement("groupNote")

        groupNameElement.Attributes.Append(groupElement.OwnerDocument.CreateAttribute("id")).Value = taxonomyItem.Id
        groupNameElement.InnerText = taxonomyItem.Value
        parentElement.AppendChild(groupNameElement)
        parentElement.AppendChild(groupNoteElement)
        groupElement.AppendChild(parentElement)

        Return parentElement

    End Function

    ''' <summary>
    ''' Accepts only the ASCII digits 0 to 9 as the first character, after leading and trailing
    ''' whitespace is trimmed.
    ''' </summary>
    Private Function StartsWithDigit(strSource As String) As Boolean
        Return strSource.Trim.StartsWith("0") OrElse
               strSource.Trim.StartsWith("1") OrElse
               strSource.Trim.StartsWith("2") OrElse
               strSource.Trim.StartsWith("3") OrElse
               strSource.Trim.StartsWith("4") OrElse
               strSource.Trim.StartsWith("5") OrElse
               strSource.Trim.StartsWith("6") OrElse
               strSource.Trim.StartsWith("7") OrElse
               strSource.Trim.StartsWith("8") OrElse
               strSource.Trim.StartsWith("9")
    End Function

    Private Class TaxonomyItem
        Public Property Id As String
        Public Property Value As String
    End Class

End Class
