' Wraps the stored procedures that record, list and delete the preview and thumbnail paths of a
' document's pages. Each call opens its own connection from the shared ConnectionString and closes
' it in a Finally block. The save and delete routines log failures through Helper.WriteDefaultLog
' and swallow them. The two list getters let exceptions reach the caller.
Imports Microsoft.Data.SqlClient
Imports System.Data

Public Class DBHelper

#Region "Property"
    ''' <summary>
    ''' Every method reads this when it creates its connection, so it must hold a valid connection
    ''' string before the first call.
    ''' </summary>
    Public Shared Property ConnectionString As String

#End Region


#Region "Image"
    ''' <summary>
    ''' Writes one page's result, taken from the Current* properties of the document object, so
    ''' those properties must describe the page just processed. The path and error getters return ""
    ''' rather than Nothing.
    ''' </summary>
    Public Shared Sub SaveDocumentPreviewThumbnailPathes(sourceFile As DocumentToCreateThumbnailPreview)
        Dim objConnection As New SqlConnection(ConnectionString)
        Try
            Dim objCommand As New SqlCommand("Document_SavePreviewThumbnailPathes", objConnection)
            objCommand.CommandType = CommandType.StoredProcedure
            objCommand.Parameters.AddWithValue("@DocumentId", sourceFile.DocumentId)
            objCommand.Parameters.AddWithValue("@PageNumber", sourceFile.CurrentExtractedPageNumber)
            objCommand.Parameters.AddWithValue("@PathToPreview", sourceFile.CurrentExtractedPagePathToPreview)
            objCommand.Parameters.AddWithValue("@PathToThumbnail", sourceFile.CurrentExtractedPagePathToThumbnail)
            objCommand.Parameters.AddWithValue("@ErrorMessage", sourceFile.CurrentExtractedPageErrorMessage)
            objCommand.Parameters.AddWithValue("@NeedImageExtraction", sourceFile.NeedToContinueImageExtraction)
            objConnection.Open()
            objCommand.ExecuteNonQuery()
        Catch ex As Exception
            Helper.WriteDefaultLog(String.Format("SaveDocumentPreviewThumbnailFilePathes; DocumentId: {0}", sourceFile.DocumentId) & ex.ToString())
        Finally
            objConnection.Close()
        End Try
    End Sub

    Public Shared Function GetThumbnailPathList(documentId As Integer) As String
        Dim objConnection As New SqlConnection(ConnectionString)
        Dim command As New SqlCommand("Document_GetThumbnailPathList", objConnection)
        ' The integer id is sent as an NVarChar(255) parameter, so its value is passed as text.
        command.Parameters.Add("@DocumentId", SqlDbType.NVarChar, 255).Value = documentId
        command.CommandType = CommandType.StoredProcedure
        Try
            objConnection.Open()
            ' Returns the first column of the first row as text. There is no Catch here, so
            ' connection or procedure errors propagate to the caller.
            Dim result As String = command.ExecuteScalar().ToString()
            Return result
        Finally
            objConnection.Close()
        End Try
    End Function

    Public Shared Function GetPreviewPathList(documentId As Integer) As String
        Dim objConnection As New SqlConnection(ConnectionString)
        Dim command As New SqlCommand("Document_GetPreviewPathList", objConnection)
        ' Same shape as GetThumbnailPathList, calling the preview-path procedure instead.
        command.Parameters.Add("@DocumentId", SqlDbType.NVarChar, 255).Value = documentId
        command.CommandType = CommandType.StoredProcedure
        Try
            objConnection.Open()
            Dim result As String = command.ExecuteScalar().ToString()
            Return result
        Finally
            objConnection.Close()
        End Try
    End Function

    ''' <summary>
    ''' Passes pageCount along with the document id to the delete procedure; as in the save routine,
    ''' failures are logged and not rethrown.
    ''' </summary>
    Public Shared Sub DeleteDocumentPreviewThumbnailPathes(sourceFile As DocumentToCreateThumbnailPreview, pageCount As Integer)
        Dim objConnection As New SqlConnection(ConnectionString)
        Try
            Dim objCommand As New SqlCommand("Document_DeletePreviewThumbnailPathes", objConnection)
            objCommand.CommandType = CommandType.StoredProcedure
            objCommand.Parameters.AddWithValue("@DocumentId", sourceFile.DocumentId)
            objCommand.Parameters.AddWithValue("@PageCount", pageCount)
            objConnection.Open()
            objCommand.ExecuteNonQuery()
        Catch ex As Exception
            Helper.WriteDefaultLog(String.Format("DeleteDocumentPreviewThumbnailFilePathes; DocumentId: {0};", sourceFile.DocumentId) & ex.ToString())
        Finally
            objConnection.Close()
        End Try
    End Sub
#End Region
End Class
