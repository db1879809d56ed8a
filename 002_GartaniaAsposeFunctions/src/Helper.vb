' Gathers shared helpers for the preview and thumbnail pipeline: building output file names,
' writing scaled JPEGs and copies into the document store through DocumentStoreServiceClient, and
' removing a document's earlier output files. CopyFile and ZoomImageNew both call
' CreateDestinationFolder first, so the target folder exists in the store before any write. Store
' errors from those calls are rethrown wrapped with a short message, while the delete routine
' swallows every error.
Imports System.Drawing
Imports System.IO
Imports System

Imports GartaNia.Fundamentals
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.WebServiceClient
Imports GartaNia.Functions
Imports GartaNia.Common

Public Class Helper

#Region "Public Property"
    Public Shared Property DocumentListToCreateThumbnailPreview As GartaNiaObjectList(Of DocumentToCreateThumbnailPreview)
#End Region

#Region "Public Methods"
    ''' <summary>
    ''' Deletes all files listed in the database for the document, trying each name under both
    ''' store paths. A failed delete is ignored and the loop goes on with the remaining names.
    ''' </summary>
    Public Shared Sub DeletePrevThumbnailPreviewFilesFromDocumentStore(webServiceServer As DocumentStoreServiceClient, sourceFile As DocumentToCreateThumbnailPreview)
        Try
            ' The two DB lists are semicolon-separated file names; TrimEnd and RemoveEmptyEntries
            ' drop empty items, so an empty result means no delete calls at all.
            Dim currentFileList As String = DBHelper.GetPreviewPathList(sourceFile.DocumentId) + DBHelper.GetThumbnailPathList(sourceFile.DocumentId)
            For Each item As String In currentFileList.TrimEnd(";".ToCharArray).Split(";".ToCharArray, StringSplitOptions.RemoveEmptyEntries)
                Try
                    ' Each name is deleted under both roots, each with its own Try, so a missing
                    ' file under one root does not skip the other root or later names.
                    webServiceServer.DeleteDocument(sourceFile.DocumentStorePath + item)
                Catch ex As Exception
                    'Ignore exeption when we try to delete non exsisting file
                End Try
                Try
                    webServiceServer.DeleteDocument(sourceFile.PreviewThumbnailStorePath + item)
                Catch ex As Exception
                    'Ignore exeption when we try to delete non exsisting file
                End Try
            Next
        Catch ex As Exception
            'Ignore exeption when we try to delete non exsisting file
        End Try
    End Sub
    Public Shared Sub WriteDefaultLog(message As String)
        ' Always logs at Warning level, whatever the message.
        GartaNia.Functions.EventViewerLog.WriteEventViewerLog(message, EventLogEntryType.Warning)
    End Sub

    Public Shared Function GetPreviewThumbnailFileName(fileName As String, documentVersionId As Integer, pageNumber As Integer, width As Integer, height As Integer) As String
        Dim fNm = IO.Path.GetFileNameWithoutExtension(fileName)
        ' Example: "Docs\Report.docx", version 7, page 3, 800 by 800 gives
        ' "Docs\Report_7_3_800x800.jpg"; the original extension is dropped and .jpg is always
        ' used.
        Dim resultFileName As String = $"{fNm}_{documentVersionId}_{pageNumber}_{width}x{height}.jpg"
        Return System.IO.Path.Combine(IO.Path.GetDirectoryName(fileName), resultFileName)
    End Function

    Public Shared Function GetTempImageFileName(fileName As String, documentVersionId As Integer) As String
        Dim fNm = IO.Path.GetFileNameWithoutExtension(fileName)
        ' A new GUID per call makes each name unique, even for the same file and version.
        Dim resultFileName As String = $"{fNm}_{documentVersionId}_{Guid.NewGuid.ToString}.jpg"
        Return System.IO.Path.Combine(IO.Path.GetDirectoryName(fileName), resultFileName)
    End Function
    Public Shared ReadOnly Property TimeOut As Integer
        Get
            Return 6000
        End Get
    End Property
    Public Shared Sub CopyFile(webServiceServer As DocumentStoreServiceClient, sourceFileName As String, destinationFileName As String)
        Try
            ' Folder creation is inside the Try, so its error arrives wrapped twice: "Cannot copy
            ' file" around "Cannot create nested directory".
            CreateDestinationFolder(webServiceServer, destinationFileName)
            webServiceServer.CopyFile(sourceFileName, destinationFileName)
        Catch ex As Exception
            Throw New Exception("Cannot copy file", ex)
        End Try
    End Sub
    Public Shared Sub ZoomImageNew(webServiceServer As DocumentStoreServiceClient, srcBitmap As Bitmap, dstFileName As String, size As Size)
        ' Scales with the Stretch option to the given size; srcBitmap stays owned by the caller,
        ' and only the scaled copy is disposed here.
        Dim outImg = CType(GartaNia.Fundamentals.Model.Imaging.FitImage(srcBitmap, size, GartaNia.Fundamentals.Model.Imaging.ImageFitOptions.Stretch), Bitmap)
        Try
            CreateDestinationFolder(webServiceServer, dstFileName)
            Dim ms As System.IO.MemoryStream = New System.IO.MemoryStream
            ' The JPEG is encoded in memory and sent as one byte array through SaveFile, so no
            ' local file is written.
            outImg.Save(ms, System.Drawing.Imaging.ImageFormat.Jpeg)
            If ms IsNot Nothing Then
                webServiceServer.SaveFile(ms.ToArray, dstFileName)
            End If
        Finally
            outImg.Dispose()
        End Try
    End Sub
#End Region

#Region "Private Methods"
    Private Shared Sub CreateDestinationFolder(webServiceServer As DocumentStoreServiceClient, filePath As String)
        Try
            Dim dir As String = Path.GetDirectoryName(filePath)
            ' GetDirectoryName gives an empty string for a bare file name; then no folder call is
            ' made.
            If Not String.IsNullOrEmpty(dir) Then
                If Not webServiceServer.FolderExists(dir) Then
                    webServiceServer.CreateFolder(dir)
                End If
            End If
        Catch ex As Exception
            Throw New Exception("Cannot create nested directory", ex)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Selects the Aspose license and loader in PreviewThumbnailMaker.ProcessDocumentByType; Msg
    ''' also covers .eml files, and Excel has no member because it takes its own path.
    ''' </summary>
    Public Enum DocumentType
        Word = 1
        PowerPoint = 2
        PDF = 3
        Msg = 4
    End Enum

End Class
