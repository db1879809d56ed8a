' Saves the document open in the hosting Excel, Word or PowerPoint application and returns the
' path that GetPathForDocument builds from the folder where the saved file ended up. Each public
' method follows the same path. If nothing is open, it shows a message and returns an empty
' string. A file with no path yet, or one opened read-only, is saved as a copy into the current
' user's home directory. For read-only files, the checked-out documents are loaded through a
' cloned Provider, and the first entry whose file name matches ignoring case is overwritten with
' that copy. Any other file is saved in place. The Excel method also switches the thread culture
' to Excel's UI language for the whole operation and restores it in a Finally block.
#Region "Imports"

Imports System.Globalization
Imports System.IO
Imports System.Runtime.InteropServices
Imports GartaNia.Client.Common.MyApplication
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Log
Imports GartaNia.Fundamentals.Model.Search
Imports GartaNia.Fundamentals.Model.Serialization
Imports GartaNia.Fundamentals.Model.UserAndDomainLogonInformation
Imports GartaNia.Fundamentals.Common.Internationalization

Imports GartaNia.Fundamentals.Model.UsageLists
Imports GartaNia.Fundamentals.Model.Providers.WebService
Imports GartaNia.Fundamentals.Common.FileHelperFunctions
Imports GartaNia.Fundamentals.Common.StringHelperFunctions
Imports GartaNia.Fundamentals.Common.EmailHelperFunctions
Imports System.ServiceModel
Imports GartaNia.Fundamentals.Model.JobNotesExchange
Imports GartaNia.Fundamentals.Common.OutlookSqlSearch
Imports GartaNia.Fundamentals.Common
Imports System.Threading
Imports System.Reflection
Imports Outlook = Microsoft.Office.Interop.Outlook
Imports Excel = Microsoft.Office.Interop.Excel
Imports Word = Microsoft.Office.Interop.Word
Imports PowerPoint = Microsoft.Office.Interop.PowerPoint
Imports Office = Microsoft.Office.Core
Imports GartaNia.Fundamentals.Model.Cryptography


#End Region

Partial Public Class Engine



#Region "Office Stuff"

#Region "Excel"


    ''' <summary>
    ''' Returns an empty string when no workbook is open or when saving fails after a message;
    ''' otherwise it returns GetPathForDocument's result for the folder the workbook was finally
    ''' saved to. Exceptions from the checked-out lookup or the file copy are not caught here and
    ''' reach the caller, but the Finally block still restores the caller's culture.
    ''' </summary>
    Public Function SaveExcelDocument(ByVal documentId As Integer) As String
        Track("Entered SaveExcelDocument")
        Dim excelApp As Excel._Application = _AddinModule.ExcelApp
        Dim newCultureLCID As Integer
        Dim newCultureInfo As CultureInfo
        Dim oldCultureInfo As CultureInfo
        Track("SaveExcelDocument. Before culture change")
        oldCultureInfo = System.Threading.Thread.CurrentThread.CurrentCulture
        ' The LCID comes from Excel's user-interface language. This step runs before the Try, so
        ' if CultureInfo rejects the LCID the exception propagates while the thread culture is
        ' still unchanged.
        newCultureLCID = excelApp.LanguageSettings.LanguageID(Office.MsoAppLanguageID.msoLanguageIDUI)
        newCultureInfo = New CultureInfo(newCultureLCID)
        System.Threading.Thread.CurrentThread.CurrentCulture = newCultureInfo
        Track("SaveExcelDocument. After culture change")
        Try


            Dim targetPath As String
            Dim effectivePathToDocument As String = ""
            ' Returning here still runs the Finally block, so the original culture is restored.
            If excelApp.ActiveWorkbook Is Nothing Then
                MsgBox_OldStyle(Label.GetLabel("@SKI_OpenWorkbookBeforeSave"), MsgBoxStyle.OkOnly, Nothing)
                Return ""
            End If
            Dim homeDirectory As String = Provider.CurrentUser.HomeDirectoryReadOnly

            Track("SaveExcelDocument. String.IsNullOrEmpty(ExcelApp.ActiveWorkbook.Path) OrElse ExcelApp.ActiveWorkbook.ReadOnly")
            ' A new workbook (empty Path) or a read-only one cannot be saved in place, so it is
            ' saved as a copy under the home directory. Every other workbook first attempts an
            ' ordinary Save in the Else branch.
            If String.IsNullOrEmpty(excelApp.ActiveWorkbook.Path) OrElse excelApp.ActiveWorkbook.ReadOnly = True Then
                'Code to manage new/check-in documents 

                Dim tempDirectory As String

                tempDirectory = homeDirectory

                Track("SaveExcelDocument. IsNullOrEmpty(ExcelApp.ActiveWorkbook.Path): " & String.IsNullOrEmpty(excelApp.ActiveWorkbook.Path).ToString())
                Track("ExcelApp.ActiveWorkbook.ReadOnly: " & excelApp.ActiveWorkbook.ReadOnly.ToString())

                ' ReadOnly and Name are captured before SaveAs, because afterwards the workbook
                ' refers to the new copy and these properties describe that file instead.
                Dim isReadOnly As Boolean = excelApp.ActiveWorkbook.ReadOnly
                Dim sourcePath As String = excelApp.ActiveWorkbook.Path
                Track("SourcePath: " & sourcePath)
                Dim sourceFileName As String = excelApp.ActiveWorkbook.Name
                Track("SourceFileName: " & sourceFileName)
                ' The copy keeps the workbook's name and only changes the folder, for example
                ' "Budget.xlsx" becomes "<home>\Budget.xlsx". Unlike the Word method, the folder
                ' is not created here, so a missing home directory makes SaveAs fail and the user
                ' sees the cannot-be-saved message.
                Dim temporaryTargetPath As String = Path.Combine(tempDirectory, excelApp.ActiveWorkbook.Name)
                Track("Document will be temporary saved to: " & temporaryTargetPath)

                Try
                    ' Passing the current FileFormat and xlNoChange keeps the file's format and
                    ' access mode, and the same name lets the checked-out lookup below match by
                    ' file name.
                    excelApp.ActiveWorkbook.SaveAs(temporaryTargetPath, excelApp.ActiveWorkbook.FileFormat,
                                                   Type.Missing, Type.Missing, Type.Missing, Type.Missing,
                                                   Excel.XlSaveAsAccessMode.xlNoChange, Type.Missing,
                                                   Type.Missing, Type.Missing, Type.Missing)

                Catch ex As Exception
                    MsgBox_OldStyle(label.GetLabel("@General_DocumentCannotBeSaved"), MsgBoxStyle.OkOnly, Nothing)
                    GartaNia.Fundamentals.Model.Log.LogException.LogFromOutlook(Provider, ex.ToString(), True)
                    Return ""
                End Try
                Track("Saved")

                ' Only a workbook that was read-only is looked up in the checked-out list. A new
                ' workbook skips the lookup and ends up in the Else branch with its new Path,
                ' which is now the home directory.
                If isReadOnly Then
                    Dim i As GartaNia.Fundamentals.Model.Providers.WebService.Provider
                    ' The lookup runs on a clone, which is disposed in Finally even if loading
                    ' throws, so the shared Provider is not handed to it.
                    i = Provider.Clone

                    Dim result As GartaNiaObjectList(Of UsageLists.MostRecentlyUsedBaseItem)

                    Try
                        result = UsageLists.MostRecentlyUsedBaseItem.LoadCheckedOutDocuments(i, True, True, -1)
                    Finally
                        i?.Dispose()
                        i = Nothing
                    End Try

                    Track("Searching matching document in CheckedOut list")
                    If result IsNot Nothing Then
                        ' Each item is converted to MostRecentlyUsedDocument. The list is
                        ' therefore expected to hold only that type, and any other item raises an
                        ' InvalidCastException.
                        For Each mru As Fundamentals.Model.UsageLists.MostRecentlyUsedDocument In result
                            Dim checkOutFileName As String = Path.GetFileName(mru.CheckOutPath)
                            Track("Doc.CheckOutPath: " & mru.CheckOutPath)
                            Track("DocFileName: " & checkOutFileName)
                            Track("SourceFileName: " & sourceFileName)
                            Track("****************************")
                            ' Only file names are compared, ignoring case, and the first match
                            ' wins. For example, "report.xlsx" matches "C:\Out\Report.XLSX", and
                            ' that checked-out file is overwritten with the temporary copy.
                            If checkOutFileName.ToLower.Equals(sourceFileName.ToLower) Then
                                Track("Match found: " & mru.CheckOutPath)
                                System.IO.File.Copy(temporaryTargetPath, mru.CheckOutPath, True)

                                ' From here on, the checked-out file's folder is used instead of
                                ' the temporary copy's folder.
                                effectivePathToDocument = Path.GetDirectoryName(mru.CheckOutPath)
                                Track("EffectivePathToDocument: " & effectivePathToDocument)

                                Exit For
                            End If
                        Next
                    End If

                    ' With no matching checked-out entry, the result is based on the home
                    ' directory, where the temporary copy lives.
                    If String.IsNullOrEmpty(effectivePathToDocument) Then
                        effectivePathToDocument = tempDirectory
                    End If

                Else
                    effectivePathToDocument = excelApp.ActiveWorkbook.Path
                End If
            Else
                ' The workbook has a path and reports itself writable, so an in-place save is
                ' tried first.
                Dim tempDirectory As String

                tempDirectory = homeDirectory

                Dim sourcePath As String = excelApp.ActiveWorkbook.Path
                Track("SourcePath: " & sourcePath)
                Dim sourceFileName As String = excelApp.ActiveWorkbook.Name
                Track("SourceFileName: " & sourceFileName)

                Dim temporaryTargetPath As String = Path.Combine(tempDirectory, excelApp.ActiveWorkbook.Name)

                Track("Document will be temporary saved to: " & temporaryTargetPath)

                Try
                    ' On success, the workbook's own folder is used, and the checked-out lookup is
                    ' skipped entirely.
                    excelApp.ActiveWorkbook.Save()
                    effectivePathToDocument = excelApp.ActiveWorkbook.Path
                Catch ex As Exception

                    ' The failure is only logged, not shown to the user. The code then falls back
                    ' to a temporary copy and, unlike the first branch, runs the checked-out
                    ' lookup regardless of the read-only flag.
                    Track("Ups! The document is probably readonly, but Excel thinks it is not!")
                    GartaNia.Fundamentals.Model.Log.LogException.LogFromOutlook(Provider, ex.ToString(), True)

                    Try
                        excelApp.ActiveWorkbook.SaveAs(temporaryTargetPath, excelApp.ActiveWorkbook.FileFormat,
                                                       Type.Missing, Type.Missing, Type.Missing, Type.Missing,
                                                       Excel.XlSaveAsAccessMode.xlNoChange, Type.Missing,
                                                       Type.Missing, Type.Missing, Type.Missing)

                    Catch ex2 As Exception
                        MsgBox_OldStyle(Label.GetLabel("@General_DocumentCannotBeSaved"), MsgBoxStyle.OkOnly, Nothing)
                        GartaNia.Fundamentals.Model.Log.LogException.LogFromOutlook(Provider, ex2.ToString(), True)
                        Return ""
                    End Try

                    Track("Saved")


                    Dim result As GartaNiaObjectList(Of UsageLists.MostRecentlyUsedBaseItem)
                    Dim i As GartaNia.Fundamentals.Model.Providers.WebService.Provider
                    i = Provider.Clone

                    Try
                        result = UsageLists.MostRecentlyUsedBaseItem.LoadCheckedOutDocuments(i, True, True, -1)
                    Finally
                        i?.Dispose()
                        i = Nothing
                    End Try

                    Track("Searching matching document in CheckedOut list")

                    If result IsNot Nothing Then

                        For Each mru As Fundamentals.Model.UsageLists.MostRecentlyUsedDocument In result
                            Dim checkOutFileName As String = Path.GetFileName(mru.CheckOutPath)
                            Track("Doc.CheckOutPath: " & mru.CheckOutPath)
                            Track("DocFileName: " & checkOutFileName)
                            Track("SourceFileName: " & sourceFileName)
                            Track("****************************")
                            If checkOutFileName.ToLower.Equals(sourceFileName.ToLower) Then
                                Track("Match found: " & mru.CheckOutPath)
                                System.IO.File.Copy(temporaryTargetPath, mru.CheckOutPath, True)

                                effectivePathToDocument = Path.GetDirectoryName(mru.CheckOutPath)
                                Track("EffectivePathToDocument: " & effectivePathToDocument)

                                Exit For
                            End If
                        Next

                    End If

                    If String.IsNullOrEmpty(effectivePathToDocument) Then
                        effectivePathToDocument = tempDirectory
                    End If

                End Try

            End If

            ' The workbook's Name matches the original name in every branch because SaveAs keeps
            ' it, and GetPathForDocument combines it with the folder chosen above.
            targetPath = GetPathForDocument(effectivePathToDocument, excelApp.ActiveWorkbook.Name, excelApp.ActiveWorkbook,
                                            Nothing, False, documentId)
            ' The culture is restored before returning; the Finally block restores it again and
            ' also covers exceptions.
            Thread.CurrentThread.CurrentCulture = oldCultureInfo

            Track("Result path: " & targetPath)
            Return targetPath
        Finally
            Thread.CurrentThread.CurrentCulture = oldCultureInfo
        End Try

    End Function

#End Region

#Region "Word"

    ''' <summary>
    ''' Word has no culture switch, and all saving, lookup and copying share one Try. Any failure
    ''' there shows the cannot-be-saved message, is logged, and returns an empty string.
    ''' </summary>
    Public Function SaveWordDocument(ByVal documentId As Integer) As String

        Dim targetPath As String
        Dim wordApp As Microsoft.Office.Interop.Word.Application = _AddinModule.WordApp
        'Check if there is no Active document in Word
        Try
            ' Reading ActiveDocument can throw instead of returning Nothing. Only an exception
            ' whose text contains this code is treated as "no document open". Any other exception
            ' is swallowed here, and the next ActiveDocument access inside the later Try turns it
            ' into a save failure.
            If wordApp.ActiveDocument Is Nothing Then
                MsgBox_OldStyle(Label.GetLabel("@SKI_OpenDocumentBeforeSave"), MsgBoxStyle.OkOnly, Nothing)
                Return ""
            End If
        Catch ex As Exception
            If ex.ToString.Contains("0x800A1098") Then
                MsgBox_OldStyle(Label.GetLabel("@SKI_OpenDocumentBeforeSave"), MsgBoxStyle.OkOnly, Nothing)
                Return ""
            End If
        End Try

        Dim homeDirectory As String = Provider.CurrentUser.HomeDirectoryReadOnly
        Dim effectivePathToDocument As String = ""

        Try

            'Code to manage new/check-in documents 

            Dim tempDirectory As String

            tempDirectory = homeDirectory

            'Creates temporary directory if it does not exists
            If (Not Directory.Exists(tempDirectory)) Then
                Directory.CreateDirectory(tempDirectory)
            End If

            ' The branch conditions are the same as in the Excel method: a new or read-only
            ' document is copied to the home directory, and any other document is saved in place.
            If String.IsNullOrEmpty(wordApp.ActiveDocument.Path) OrElse wordApp.ActiveDocument.ReadOnly = True Then
                Track("SaveWordDocument. IsNullOrEmpty(WordApp.ActiveDocument.Path): " &
                      String.IsNullOrEmpty(wordApp.ActiveDocument.Path).ToString())
                Track("WordApp.ActiveDocument.ReadOnly: " & wordApp.ActiveDocument.ReadOnly.ToString())
                Dim sourcePath As String = wordApp.ActiveDocument.Path
                Track("SourcePath: " & sourcePath)
                Dim sourceFileName As String = wordApp.ActiveDocument.Name
                Track("SourceFileName: " & sourceFileName)

                Dim isReadOnly As Boolean = wordApp.ActiveDocument.ReadOnly

                Dim targetPathTemp As String = Path.Combine(tempDirectory, wordApp.ActiveDocument.Name)

                Track("Document will be temporary saved to: " & targetPathTemp)
                ' SaveFormat keeps the document's current format. Name and ReadOnly were read
                ' above, before this call switches the document to the copy.
                wordApp.ActiveDocument.SaveAs(targetPathTemp, wordApp.ActiveDocument.SaveFormat)
                Track("Saved")


                ' The checked-out lookup mirrors the Excel method: a case-insensitive file-name
                ' match, the first hit overwritten with the temporary copy, and the home directory
                ' used when nothing matches.
                If isReadOnly Then

                    Dim i As GartaNia.Fundamentals.Model.Providers.WebService.Provider
                    i = Provider.Clone
                    Dim result As GartaNiaObjectList(Of UsageLists.MostRecentlyUsedBaseItem)
                    Try
                        result = UsageLists.MostRecentlyUsedBaseItem.LoadCheckedOutDocuments(i, True, True, -1)
                    Finally
                        i?.Dispose()
                        i = Nothing
                    End Try
                    Track("Saerching matching document in CheckedOut list")
                    If Not (result Is Nothing) Then

                        For Each mru As Fundamentals.Model.UsageLists.MostRecentlyUsedDocument In result
                            Dim checkOutFileName As String = Path.GetFileName(mru.CheckOutPath)
                            Track("Doc.CheckOutPath: " & mru.CheckOutPath)
                            Track("DocFileName: " & checkOutFileName)
                            Track("SourceFileName: " & sourceFileName)
                            Track("****************************")
                            If checkOutFileName.ToLower.Equals(sourceFileName.ToLower) Then
                                Track("Match found: " & mru.CheckOutPath)
                                System.IO.File.Copy(targetPathTemp, mru.CheckOutPath, True)

                                effectivePathToDocument = Path.GetDirectoryName(mru.CheckOutPath)
                                Track("EffectivePathToDocument: " & effectivePathToDocument)

                                Exit For
                            End If
                        Next

                    End If

                    If String.IsNullOrEmpty(effectivePathToDocument) Then
                        effectivePathToDocument = tempDirectory
                    End If

                Else
                    ' For a new document, Path now points to the home directory chosen by the
                    ' SaveAs above.
                    effectivePathToDocument = wordApp.ActiveDocument.Path
                End If


            Else

                'Just save
                wordApp.ActiveDocument.Save()
                ' This line is reached only when Save succeeded. A failing in-place save goes
                ' straight to the Catch below, without the temporary-copy fallback the Excel
                ' method uses.
                effectivePathToDocument = wordApp.ActiveDocument.Path
            End If


        Catch ex As Exception
            MsgBox_OldStyle(label.GetLabel("@General_DocumentCannotBeSaved"), MsgBoxStyle.OkOnly, Nothing)
            GartaNia.Fundamentals.Model.Log.LogException.LogFromOutlook(Provider, ex.ToString(), True)
            Return ""
        End Try

        ' This guard checks the document's own Path, not effectivePathToDocument, and refuses to
        ' build a target path for a document that still has no location.
        If String.IsNullOrEmpty(wordApp.ActiveDocument.Path) Then
            MsgBox_OldStyle(label.GetLabel("@General_SaveDocumentBeforeArchiving"), MsgBoxStyle.OkOnly, Nothing)
            Return ""
        Else
            ' Unlike the other two methods, Word also passes its application object to
            ' GetPathForDocument.
            targetPath = GetPathForDocument(
                effectivePathToDocument, wordApp.ActiveDocument.Name, wordApp.ActiveDocument, wordApp, False, documentId)
            Track("Result path: " & targetPath)
            Return targetPath
        End If
    End Function

#End Region

#Region "PowerPoint"

    ''' <summary>
    ''' Picks the SaveAs format from a file extension, ignoring case: ".ppt" gives the legacy
    ''' presentation format, ".pptm" the macro-enabled format, and ".pptx", an empty string or any
    ''' other extension gives ppSaveAsDefault. A null extension throws.
    ''' </summary>
    Private Function GetPowerPointSaveTypeByExtension(
        ByVal extension As String) As PowerPoint.PpSaveAsFileType
        Select Case extension.ToLower
            Case ".pptx"
                Return PowerPoint.PpSaveAsFileType.ppSaveAsDefault
            Case ".ppt"
                Return PowerPoint.PpSaveAsFileType.ppSaveAsPresentation
            Case ".pptm"
                Return PowerPoint.PpSaveAsFileType.ppSaveAsOpenXMLPresentationMacroEnabled
            Case Else
                Return PowerPoint.PpSaveAsFileType.ppSaveAsDefault
        End Select
    End Function

    ''' <summary>
    ''' ReadOnly is an MsoTriState, so "&lt;&gt; 0" means any value other than msoFalse. Exceptions
    ''' from the checked-out lookup or the copy are outside any Try here and reach the caller.
    ''' </summary>
    Public Function SavePowerPointDocument(ByVal documentId As Integer) As String

        Dim targetPath As String
        Dim pptApp As PowerPoint._Application = CType(_AddinModule.PowerPointApp, PowerPoint._Application)
        Dim activePresentation As Microsoft.Office.Interop.PowerPoint.Presentation = Nothing

        Try
            ' Any exception while reading ActivePresentation is treated as "no presentation open".
            activePresentation = pptApp.ActivePresentation

            If activePresentation Is Nothing Then
                MsgBox_OldStyle(label.GetLabel("@SKI_OpenPresentationBeforeSave"), MsgBoxStyle.OkOnly, Nothing)
                Return ""
            End If
        Catch ex As Exception
            MsgBox_OldStyle(label.GetLabel("@SKI_OpenPresentationBeforeSave"), MsgBoxStyle.OkOnly, Nothing)
            Return ""
        End Try

        Dim homeDirectory As String = Provider.CurrentUser.HomeDirectoryReadOnly
        Dim effectivePathToDocument As String = ""
        If String.IsNullOrEmpty(activePresentation.Path) OrElse activePresentation.ReadOnly <> 0 Then
            Dim tempDirectory As String
            Dim isReadOnly As Boolean
            Dim sourceFileName As String
            Dim temporaryTargetPath As String
            Try
                'Code to manage new/check-in documents 

                tempDirectory = homeDirectory

                Track("SavePowerPointDocument. String.IsNullOrEmpty(ActivePresentation.Path): " &
                      String.IsNullOrEmpty(activePresentation.Path).ToString())
                Track("ActivePresentation.ReadOnly: " & activePresentation.ReadOnly.ToString())
                ' The read-only flag and Name are captured before SaveAs switches the presentation
                ' to the new copy.
                isReadOnly = activePresentation.ReadOnly <> 0
                Dim sourcePath As String = activePresentation.Path
                Track("SourcePath: " & sourcePath)
                sourceFileName = activePresentation.Name
                Track("SourceFileName: " & sourceFileName)
                ' A read-only presentation keeps its name, and its format is taken from the
                ' extension. A new one has no extension in its Name, so ".pptx" is appended and
                ' the default format is used; for example, "Presentation1" becomes
                ' "<home>\Presentation1.pptx".
                If activePresentation.ReadOnly <> 0 Then
                    temporaryTargetPath = Path.Combine(tempDirectory, activePresentation.Name)
                    activePresentation.SaveAs(temporaryTargetPath,
                                              GetPowerPointSaveTypeByExtension(Path.GetExtension(activePresentation.Name)))
                Else
                    temporaryTargetPath = Path.Combine(tempDirectory, activePresentation.Name & ".pptx")
                    activePresentation.SaveAs(temporaryTargetPath)
                End If

            Catch ex As Exception
                MsgBox_OldStyle(label.GetLabel("@General_DocumentCannotBeSaved"), MsgBoxStyle.OkOnly, Nothing)
                GartaNia.Fundamentals.Model.Log.LogException.LogFromOutlook(Provider, ex.ToString(), True)
                Return ""
            End Try

            Track("Saved")

            ' The lookup is the same as in the other two methods, but it only runs for read-only
            ' presentations, whose Name still carries the extension needed for the comparison.
            If isReadOnly Then
                Dim result As GartaNiaObjectList(Of UsageLists.MostRecentlyUsedBaseItem)
                Dim i As GartaNia.Fundamentals.Model.Providers.WebService.Provider
                i = Provider.Clone
                Try
                    result = UsageLists.MostRecentlyUsedBaseItem.LoadCheckedOutDocuments(i, True, True, -1)
                Finally
                    i?.Dispose()
                    i = Nothing
                End Try
                Track("Searching matching document in CheckedOut list")
                If result IsNot Nothing Then
                    For Each mru As Fundamentals.Model.UsageLists.MostRecentlyUsedDocument In result
                        Dim checkOutFileName As String = Path.GetFileName(mru.CheckOutPath)
                        Track("Doc.CheckOutPath: " & mru.CheckOutPath)
                        Track("DocFileName: " & checkOutFileName)
                        Track("SourceFileName: " & sourceFileName)
                        Track("****************************")
                        If checkOutFileName.ToLower.Equals(sourceFileName.ToLower) Then
                            Track("Match found: " & mru.CheckOutPath)
                            System.IO.File.Copy(temporaryTargetPath, mru.CheckOutPath, True)

                            effectivePathToDocument = Path.GetDirectoryName(mru.CheckOutPath)
                            Track("EffectivePathToDocument: " & effectivePathToDocument)

                            Exit For
                        End If
                    Next
                End If
                If String.IsNullOrEmpty(effectivePathToDocument) Then
                    effectivePathToDocument = tempDirectory
                End If
            Else
                ' For a new presentation, Path is now the home directory after the SaveAs above.
                effectivePathToDocument = activePresentation.Path
            End If

        ElseIf Not activePresentation.ReadOnly Then
            ' This branch is reached only when ReadOnly is 0; Not 0 yields -1, which counts as
            ' True, so the in-place save runs whenever the first condition fails.
            Try
                activePresentation.Save()
                effectivePathToDocument = activePresentation.Path
            Catch ex As Exception
                MsgBox_OldStyle(label.GetLabel("@General_DocumentCannotBeSaved"), MsgBoxStyle.OkOnly, Nothing)
                GartaNia.Fundamentals.Model.Log.LogException.LogFromOutlook(Provider, ex.ToString(), True)
                Return ""
            End Try
        End If

        ' The presentation object is passed to GetPathForDocument, so the COM reference obtained
        ' from ActivePresentation is released only after that call.
        targetPath = GetPathForDocument(
            effectivePathToDocument, activePresentation.Name, activePresentation, Nothing, False, documentId)
        Marshal.ReleaseComObject(activePresentation)
        Track("Result path: " & targetPath)

        Return targetPath
    End Function

#End Region

#End Region
End Class
