' Check-out in OneDrive, which the add-in calls and the first commit lacks: a document that is
' checked out for editing may be put into the user's OneDrive folder instead of the check-out
' folder on the hard disk, and is copied back to the hard disk before it is checked in. The OneDrive
' folder is the one Windows names in the OneDriveCommercial or OneDrive environment variable; where
' there is none, documents stay on the hard disk.
Namespace Global.GartaNia.Client.UserInterface.OneDrive

    ''' <summary>How copying a check-out from OneDrive back to the hard disk ended.</summary>
    Public Enum CheckOutInOneDrive_ResultCopyOneDriveToHD
        ''' <summary>Copied (or nothing to copy): the check-in can go on.</summary>
        None = 0
        ''' <summary>The file is not in OneDrive.</summary>
        OneDriveFileMissing = 1
        ''' <summary>The file could not be copied to the hard disk.</summary>
        CopyFailed = 2
    End Enum

    ''' <summary>Paths of checked-out documents: as Office names them, and between hard disk and OneDrive.</summary>
    Public NotInheritable Class CheckOutPathConverter

        ''' <summary>The folder in OneDrive that holds the checked-out documents.</summary>
        Private Const ONEDRIVE_CHECKOUT_FOLDER As String = "GartaNia"

        Public Enum CheckOutPathType
            ''' <summary>There is no OneDrive folder or no path: only the hard disk path is given.</summary>
            HDPathIsReturned = 0
            OneDrivePathIsReturned = 1
        End Enum

        ''' <summary>A check-out path on the hard disk and its place in OneDrive.</summary>
        Public Structure CheckOutPathConversionResult
            Public PathType As CheckOutPathType
            Public HDPath As String
            Public OneDrivePath As String

            ''' <summary>The result as text for the log.</summary>
            Public Shared Function Debug_Info(ByVal result As CheckOutPathConversionResult) As String
                Return String.Format("PathType: {0}{3}HDPath: {1}{3}OneDrivePath: {2}", result.PathType, result.HDPath, result.OneDrivePath, vbCrLf)
            End Function
        End Structure

        Private Sub New()
        End Sub

        ''' <summary>The user's OneDrive folder, or an empty string when there is none.</summary>
        Friend Shared Function OneDriveRoot() As String
            For Each variable As String In New String() {"OneDriveCommercial", "OneDrive"}
                Dim folder As String = Environment.GetEnvironmentVariable(variable)
                If Not String.IsNullOrWhiteSpace(folder) AndAlso IO.Directory.Exists(folder) Then
                    Return folder
                End If
            Next
            Return String.Empty
        End Function

        ''' <summary>
        ''' The full path of an Office document from its folder (Path) and file name (Name): a local
        ''' folder is joined with the system separator, a web folder (an http or https address) with
        ''' a slash. An unsaved document (no folder) gives an empty string.
        ''' </summary>
        Public Shared Function NormalizeOfficeDocumentPath(ByVal path As String, ByVal name As String) As String
            If String.IsNullOrEmpty(path) Then Return String.Empty
            If String.IsNullOrEmpty(name) Then Return path
            If path.StartsWith("http://", StringComparison.OrdinalIgnoreCase) OrElse path.StartsWith("https://", StringComparison.OrdinalIgnoreCase) Then
                Return path.TrimEnd("/"c) & "/" & name
            End If
            Return IO.Path.Combine(path, name)
        End Function

        ''' <summary>
        ''' True when both paths name the same document: the same path (letter case and kind of
        ''' separator aside), or the one path is the OneDrive place of the other.
        ''' </summary>
        Public Shared Function IsPathesToTheSameDocument(ByVal firstPath As String, ByVal secondPath As String) As Boolean
            If String.IsNullOrWhiteSpace(firstPath) OrElse String.IsNullOrWhiteSpace(secondPath) Then Return False
            If String.Equals(Normalize(firstPath), Normalize(secondPath), StringComparison.OrdinalIgnoreCase) Then Return True
            For Each pair As String() In New String()() {New String() {firstPath, secondPath}, New String() {secondPath, firstPath}}
                Dim converted As CheckOutPathConversionResult = ConvertCheckOutPathFromHDtoOneDrive(pair(0), Nothing)
                If converted.PathType = CheckOutPathType.OneDrivePathIsReturned AndAlso
                   String.Equals(Normalize(converted.OneDrivePath), Normalize(pair(1)), StringComparison.OrdinalIgnoreCase) Then
                    Return True
                End If
            Next
            Return False
        End Function

        ''' <summary>
        ''' The OneDrive place of a check-out path on the hard disk: the OneDrive folder, then the
        ''' GartaNia folder, the document's check-out folder and its file name. Without a OneDrive
        ''' folder only the hard disk path is given back. The log argument is not used.
        ''' </summary>
        Public Shared Function ConvertCheckOutPathFromHDtoOneDrive(ByVal hdPath As String, ByVal log As Object) As CheckOutPathConversionResult
            Dim result As New CheckOutPathConversionResult With {.PathType = CheckOutPathType.HDPathIsReturned, .HDPath = hdPath, .OneDrivePath = String.Empty}
            Dim root As String = OneDriveRoot()
            If String.IsNullOrWhiteSpace(hdPath) OrElse String.IsNullOrEmpty(root) Then Return result
            If IsInOneDrive(hdPath) Then
                result.PathType = CheckOutPathType.OneDrivePathIsReturned
                result.OneDrivePath = hdPath
                Return result
            End If
            Dim folderName As String = IO.Path.GetFileName(IO.Path.GetDirectoryName(hdPath))
            result.OneDrivePath = IO.Path.Combine(root, ONEDRIVE_CHECKOUT_FOLDER, folderName, IO.Path.GetFileName(hdPath))
            result.PathType = CheckOutPathType.OneDrivePathIsReturned
            Return result
        End Function

        ''' <summary>Removes the hard disk copy of a check-out that was copied back from OneDrive.</summary>
        Public Shared Sub CheckOutInOneDrive_RemoveFileFromHD(ByVal result As CheckOutPathConversionResult)
            If String.IsNullOrWhiteSpace(result.HDPath) OrElse String.Equals(Normalize(result.HDPath), Normalize(result.OneDrivePath), StringComparison.OrdinalIgnoreCase) Then Return
            If IO.File.Exists(result.HDPath) Then
                IO.File.Delete(result.HDPath)
            End If
        End Sub

        ''' <summary>True when the path lies in the user's OneDrive folder.</summary>
        Friend Shared Function IsInOneDrive(ByVal path As String) As Boolean
            Dim root As String = OneDriveRoot()
            If String.IsNullOrEmpty(root) OrElse String.IsNullOrWhiteSpace(path) Then Return False
            Return Normalize(path).StartsWith(Normalize(root).TrimEnd(IO.Path.DirectorySeparatorChar) & IO.Path.DirectorySeparatorChar, StringComparison.OrdinalIgnoreCase)
        End Function

        Private Shared Function Normalize(ByVal path As String) As String
            If String.IsNullOrEmpty(path) Then Return String.Empty
            Return path.Trim().Replace("/"c, IO.Path.DirectorySeparatorChar).Replace("\"c, IO.Path.DirectorySeparatorChar)
        End Function

    End Class

    ''' <summary>Whether a check-out goes into OneDrive, and copying it back to the hard disk.</summary>
    Public NotInheritable Class OneDriveHelper

        ''' <summary>The Office document kinds that are checked out in OneDrive.</summary>
        Private Shared ReadOnly OneDriveExtensions As String() = {".docx", ".docm", ".dotx", ".xlsx", ".xlsm", ".pptx", ".pptm"}

        Private Sub New()
        End Sub

        ''' <summary>
        ''' True when a document of this extension is checked out in OneDrive: the user has a
        ''' OneDrive folder and the extension is an Office Open XML document. The log argument is not
        ''' used.
        ''' </summary>
        Public Shared Function CheckOutInOneDrive_NeedUseOneDrive(ByVal extension As String, ByVal log As Object) As Boolean
            If String.IsNullOrWhiteSpace(extension) Then Return False
            If Not extension.StartsWith(".") Then extension = "." & extension
            If String.IsNullOrEmpty(CheckOutPathConverter.OneDriveRoot()) Then Return False
            Return OneDriveExtensions.Contains(extension.ToLowerInvariant())
        End Function

        ''' <summary>
        ''' Copies a document checked out in OneDrive back to the document's check-out folder on the
        ''' hard disk, so that the check-in reads it from there. doAction tells whether the document
        ''' was in OneDrive at all; conversionResult gets both paths. The log argument is not used.
        ''' </summary>
        Public Shared Function CheckOutInOneDrive_CopyFileFromOneDriveToHD(ByRef doAction As Boolean, ByRef conversionResult As CheckOutPathConverter.CheckOutPathConversionResult, ByVal document As GartaNia.Fundamentals.Model.Document, ByVal log As Object) As CheckOutInOneDrive_ResultCopyOneDriveToHD
            doAction = False
            conversionResult = New CheckOutPathConverter.CheckOutPathConversionResult With {.PathType = CheckOutPathConverter.CheckOutPathType.HDPathIsReturned, .HDPath = document.CheckOutPath, .OneDrivePath = String.Empty}
            Dim oneDrivePath As String = document.CheckOutPath
            If Not CheckOutPathConverter.IsInOneDrive(oneDrivePath) Then
                Return CheckOutInOneDrive_ResultCopyOneDriveToHD.None
            End If

            doAction = True
            Dim hdPath As String = IO.Path.Combine(document.HomeDirectoryPath(GartaNia.Fundamentals.Model.Document.PathType.CheckOut), IO.Path.GetFileName(oneDrivePath))
            conversionResult.PathType = CheckOutPathConverter.CheckOutPathType.OneDrivePathIsReturned
            conversionResult.HDPath = hdPath
            conversionResult.OneDrivePath = oneDrivePath
            If Not IO.File.Exists(oneDrivePath) Then
                Return CheckOutInOneDrive_ResultCopyOneDriveToHD.OneDriveFileMissing
            End If
            Try
                IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(hdPath))
                IO.File.Copy(oneDrivePath, hdPath, True)
                Return CheckOutInOneDrive_ResultCopyOneDriveToHD.None
            Catch ex As Exception
                Return CheckOutInOneDrive_ResultCopyOneDriveToHD.CopyFailed
            End Try
        End Function

    End Class

End Namespace

Namespace Global.GartaNia.Client.ClientObjects.Document

    ''' <summary>The OneDrive folder of a check-out.</summary>
    Public NotInheritable Class CheckOutDocument

        Private Sub New()
        End Sub

        ''' <summary>
        ''' True when the folder of the OneDrive path exists or could be made. The log argument is
        ''' not used.
        ''' </summary>
        Public Shared Function CheckOutInOneDrive_CheckExistOneDriveDirectory(ByVal conversionResult As GartaNia.Client.UserInterface.OneDrive.CheckOutPathConverter.CheckOutPathConversionResult, ByVal log As Object) As Boolean
            If String.IsNullOrWhiteSpace(conversionResult.OneDrivePath) Then Return False
            Try
                Dim folder As String = IO.Path.GetDirectoryName(conversionResult.OneDrivePath)
                IO.Directory.CreateDirectory(folder)
                Return IO.Directory.Exists(folder)
            Catch ex As Exception
                Return False
            End Try
        End Function

    End Class

End Namespace
