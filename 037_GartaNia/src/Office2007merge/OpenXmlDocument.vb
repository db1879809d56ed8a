' Static helpers that classify Office files by extension and inspect them without changing the
' source file. They list merge field names or defined names, and check for a digital signature or
' for protection. The signature and protection checks work on a ".temp" copy placed next to the
' file and delete it afterwards, so the original is not held open. They turn some failures to open
' the copy into a True result.
Imports DocumentFormat.OpenXml.Packaging
Imports DocumentFormat.OpenXml
Imports System.IO
Imports System.IO.Packaging
Imports Aspose.Words
Imports Aspose.Cells
Imports System.Xml

Namespace Office2007merge
Public Class OpenXmlDocument
    ''' <summary>
    ''' Content type of the signature-origin part; IsDocumentSigned compares each root-level
    ''' relationship target against it.
    ''' </summary>
    Protected Const ContentType As String = "application/vnd.openxmlformats-package.digital-signature-origin"

#Region "merging improvements"
    ''' <summary>
    ''' Word files yield their mail-merge field names and Excel files yield the keys of the
    ''' workbook's defined names. The Excel branch returns Nothing when opening or reading fails,
    ''' and any other extension also returns Nothing, so callers must tell Nothing apart from an
    ''' empty list.
    ''' </summary>
    Public Shared Function GetMergeFieldList(ByVal fileName As String) As List(Of String)
        If IsNewOfficeWordDocument(fileName) Then
            Dim list As List(Of String) = New List(Of String)

            Dim asLicense As New Aspose.Words.License()
            asLicense.SetLicense("Aspose.Total.lic")

            Dim fieldList = New Aspose.Words.Document(fileName).MailMerge.GetFieldNames()
            For Each field In fieldList
                list.Add(field)
            Next
            GC.Collect()
            Return list
        End If
        If IsNewOfficeExcelDocument(fileName) Then
            Dim list As List(Of String) = New List(Of String)
            Dim asLicense As New Aspose.Words.License()
            asLicense.SetLicense("Aspose.Total.lic")
            Dim definedNames As List(Of DefinedNameVal)
            Try
                ' Opened read-only, so a file that cannot be opened lands in the Catch.
                Using excelDoc As DocumentFormat.OpenXml.Packaging.SpreadsheetDocument = DocumentFormat.OpenXml.Packaging.SpreadsheetDocument.Open(fileName, False)
                    ' Defined names are read while the package is open; only the resulting list is
                    ' kept after the Using block.
                    definedNames = XlsxDocument.BuildDefinedNamesTable(excelDoc.WorkbookPart.Workbook)
                    excelDoc.Dispose()
                    excelDoc.Dispose()
                End Using
                GC.Collect()
                If Not definedNames Is Nothing Then
                    For Each definedName As DefinedNameVal In definedNames
                        list.Add(definedName.Key)
                    Next
                End If
            Catch ex As Exception
                list = Nothing
            Finally
                GC.Collect()
            End Try
            Return list
        End If
        Return Nothing
    End Function
#End Region
    ''' <summary>
    ''' The extension checks are case-insensitive, so "REPORT.XLSX" counts. They look only at the
    ''' file name, not at the content.
    ''' </summary>
    Public Shared Function IsNewOfficeDocument(ByVal fileName As String) As Boolean
        Return IsNewOfficeExcelDocument(fileName) OrElse IsNewOfficeWordDocument(fileName)
    End Function
    Public Shared Function IsNewOfficeWordDocument(ByVal fileName As String) As Boolean
        Return fileName.ToLower.EndsWith(".docx") OrElse fileName.ToLower.EndsWith(".docm")
    End Function
    Public Shared Function IsNewOfficeExcelDocument(ByVal fileName As String) As Boolean
        Return fileName.ToLower.EndsWith(".xlsx") OrElse fileName.ToLower.EndsWith(".xlsm")
    End Function
    ''' <summary>
    ''' Returns True when any relationship at the package root targets a part of the
    ''' signature-origin content type, and also when the copy is not a valid package. Other
    ''' exceptions propagate after the temporary copy is removed.
    ''' </summary>
    Public Shared Function IsDocumentSigned(ByVal path As String) As Boolean
        ' A leftover copy from an earlier call is removed first, because File.Copy is called here
        ' without overwrite.
        Dim tmpFileName = path & ".temp"
        Try
            If Gartania.FileHelperFunctions.File.FileExists(tmpFileName) Then
                System.IO.File.SetAttributes(tmpFileName, FileAttributes.Normal)
                System.IO.File.Delete(tmpFileName)
            End If
            System.IO.File.Copy(path, tmpFileName)

            Using docxPackage As Package = Package.Open(tmpFileName, FileMode.Open, FileAccess.Read)
                Dim opcImageRelationshipCollection As PackageRelationshipCollection = docxPackage.GetRelationships()
                For Each rel As PackageRelationship In opcImageRelationshipCollection
                    ' Package-level relationship targets are resolved against the root "/" to get
                    ' the part URI.
                    Dim imgPackageUri As Uri = PackUriHelper.ResolvePartUri(New Uri("/", UriKind.Relative), rel.TargetUri)
                    If docxPackage.GetPart(imgPackageUri).ContentType = ContentType Then
                        docxPackage.Close()
                        Return True
                    End If
                Next rel
                docxPackage.Close()
            End Using
        Catch ex1 As FileFormatException
            Return True
        Finally
            ' Cleanup failures are ignored so that they cannot replace the result or the exception
            ' already in flight.
            Try
                If Gartania.FileHelperFunctions.File.FileExists(tmpFileName) Then
                    System.IO.File.SetAttributes(tmpFileName, FileAttributes.Normal)
                    System.IO.File.Delete(tmpFileName)
                End If
            Catch ex As Exception
            End Try
        End Try

        Return False
    End Function

    ''' <summary>
    ''' Any path that is not .docx or .docm is opened as an Aspose.Cells workbook. A Word file
    ''' counts as protected unless its protection is none or form-fields-only, while an Excel file
    ''' uses the workbook's protection setting. Encryption is recognised from exception message text
    ''' or from an XML error. Any other exception leaves the result False.
    ''' </summary>
    Shared Function IsDocumentProtected(ByVal path As String) As Boolean
        Dim isDocumentEncryptedOrProtected As Boolean = False
        Dim tempFileName As String = path & ".temp"
        Try
            ' defeneds from file blocking on server
            Gartania.FileHelperFunctions.File.CopyFile(path, tempFileName, True)

            Dim asLicense As New Aspose.Words.License()
            asLicense.SetLicense("Aspose.Total.lic")

            If OpenXmlDocument.IsNewOfficeWordDocument(path) Then
                Dim wordDocument = New Aspose.Words.Document(tempFileName)
                isDocumentEncryptedOrProtected = Not wordDocument.ProtectionType = Aspose.Words.ProtectionType.NoProtection AndAlso Not wordDocument.ProtectionType = Aspose.Words.ProtectionType.AllowOnlyFormFields
                wordDocument = Nothing
            Else
                Dim excelDocument = New Aspose.Cells.Workbook(tempFileName)
                isDocumentEncryptedOrProtected = excelDocument.Settings.IsProtected
            End If
            GC.Collect()
        Catch ex As Aspose.Words.UnsupportedFileFormatException
            If ex.ToString.ToLower.Contains("the document is encrypted") Then
                isDocumentEncryptedOrProtected = True
            End If
        Catch ex As Aspose.Cells.CellsException
            If ex.ToString.ToLower.Contains("invalid password") Then
                isDocumentEncryptedOrProtected = True
            End If
        Catch ex As Xml.XmlException
            isDocumentEncryptedOrProtected = True
        Catch
        Finally
            ' The temporary copy is deleted whether the check succeeded or threw.
            Gartania.FileHelperFunctions.File.DeleteFile(tempFileName, "")
        End Try
        Return isDocumentEncryptedOrProtected
    End Function

End Class

End Namespace
