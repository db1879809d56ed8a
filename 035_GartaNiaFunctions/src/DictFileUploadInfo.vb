' Holds upload results keyed by string, one FileUploadInfo per file, and derives summaries from
' them. These are the document IDs and file paths of successful uploads, counts by upload result
' or file kind, and the longest common leading text of the files' directory names. Every member
' only reads the stored values and leaves the dictionary unchanged.
Imports GartaNia.Fundamentals
Imports GartaNia.Fundamentals.Model
Imports System.Text

Public Class DictFileUploadInfo(Of TKey, TValue)
    Inherits GartaNiaDictionary(Of String, FileUploadInfo)

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Collects Document.Id for each item whose ResultUpload is True, in the order Values yields
    ''' them.
    ''' </summary>
    Public ReadOnly Property GetDocumentIDs() As ArrayList
        Get
            Dim resultCollection As New ArrayList

            For Each item As FileUploadInfo In Me.Values
                If item.ResultUpload Then
                    resultCollection.Add(item.Document.Id)
                End If
            Next

            Return resultCollection
        End Get
    End Property

    ''' <summary>
    ''' Uses the same filter as GetDocumentIDs but returns the FileFullPath of each successfully
    ''' uploaded file.
    ''' </summary>
    Public Function GetListFilePathsForDelete() As List(Of String)
        Dim resultCollection As New List(Of String)

        For Each item As FileUploadInfo In Me.Values
            If item.ResultUpload Then
                resultCollection.Add(item.FileFullPath)
            End If
        Next

        Return resultCollection
    End Function

    Public ReadOnly Property CountSuccessfulUpload As Integer
        Get
            Return GetInfoCount(TypeInfoCount.SuccessfulUpload)
        End Get
    End Property

    Public ReadOnly Property CountNotMediaFiles As Integer
        Get
            If Me.Values IsNot Nothing Then
                ' Counts items whose IsDocumentMedia is False.
                Return Me.Values.Where(Function(o) Not o.IsDocumentMedia).Count
            Else
                Return 0
            End If
        End Get
    End Property

    Public ReadOnly Property CountNotEmailFiles As Integer
        Get
            Return GetInfoCount(TypeInfoCount.EmailFile)
        End Get
    End Property

    ''' <summary>
    ''' The function name acts as the result variable, starting at 0 and rising once per matching
    ''' item. SuccessfulUpload counts successful items, while ImageFile, VideoFile and EmailFile
    ''' count items that are not of that kind.
    ''' </summary>
    Private Function GetInfoCount(tpInfoCount As TypeInfoCount) As Integer
        For Each item As FileUploadInfo In Me.Values
            Select Case tpInfoCount
                Case TypeInfoCount.SuccessfulUpload
                    If item.ResultUpload Then
                        GetInfoCount += 1
                    End If
                Case TypeInfoCount.ImageFile
                    If Not item.IsDocumentImage Then
                        GetInfoCount += 1
                    End If
                Case TypeInfoCount.VideoFile
                    If Not item.IsDocumentVideo Then
                        GetInfoCount += 1
                    End If
                Case TypeInfoCount.EmailFile
                    If Not item.IsDocumentEmail Then
                        GetInfoCount += 1
                    End If
            End Select
        Next
    End Function

    ''' <summary>
    ''' Returns Nothing for an empty dictionary; otherwise it starts from the first directory name
    ''' and shortens a running prefix to match each later one in turn.
    ''' </summary>
    Public Function GetCommonBasePath() As String
        If Me.Count = 0 Then
            Return Nothing
        End If

        Dim sbPrefix As StringBuilder = Nothing

        For Each fileUploadInfoItem In Me.Values
            If sbPrefix Is Nothing Then
                sbPrefix = New StringBuilder(fileUploadInfoItem.DirectoryName)
            Else
                'shorten the prefix to the length of the current path
                Dim iLen As Integer = System.Math.Min(sbPrefix.Length, fileUploadInfoItem.DirectoryName.Length)

                Dim i As Integer = 0
                ' Characters are compared ordinally and case-sensitively, without regard to path
                ' separators, so "C:\Up\Alpha" and "C:\Up\Abc" give "C:\Up\A".
                While i < iLen AndAlso sbPrefix(i) = fileUploadInfoItem.DirectoryName(i)
                    i += 1
                End While
                'i is now at the index of the diff, or the length of the shortest string
                'i is also the length of the largest common prefix of sbPrefix and path

                'truncate sbPrefix to the common prefix of sbPrefix and path 
                sbPrefix.Remove(i, sbPrefix.Length - i)
            End If
        Next

        Return sbPrefix.ToString

    End Function

    Private Enum TypeInfoCount
        SuccessfulUpload
        ImageFile
        VideoFile
        EmailFile
    End Enum
End Class
