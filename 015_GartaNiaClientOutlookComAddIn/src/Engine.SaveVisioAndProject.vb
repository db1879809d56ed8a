' Saves the drawing open in Visio or the plan open in MS Project and returns the path the caller
' should use for it. Both routines work the same way. A document with no path, or one opened
' read-only, is saved again into the current user's home directory. If it was read-only, the
' checked-out documents list is loaded through a cloned provider, and the saved copy is written
' over the check-out file whose name matches, ignoring case. A writable document that has a path
' is saved where it is. A failed save shows a labelled message, is logged, and returns an empty
' string.
Option Explicit On

Imports GartaNia.Client.Common.Framework
Imports outlook = Microsoft.Office.Interop.Outlook
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.UsageLists
Imports GartaNia.Fundamentals.Model.ROIObjects
Imports GartaNia.Client.Common
Imports GartaNia.Fundamentals.Model.CaseManagement
Imports GartaNia.Fundamentals.Model.Log
Imports GartaNia.Fundamentals.Model.CaseManagement.ECMFolderHandler
Imports GartaNia.Fundamentals.Model.Configuration

Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.MSProject
Imports GartaNia.Customize.Label
Imports System.IO
Imports GartaNia.Client.Common.StringHelperFunctions.StringHelpers
Imports GartaNia.Client.Common.EmailHelperFunctions
Imports GartaNia.Client.Common.StringHelperFunctions
Imports GartaNia.Client.Common.FileHelperFunctions
Imports GartaNia.Client.Common.CheckOutHelper
Imports GartaNia.Customize.ApplicationContext
Imports Application = Microsoft.Office.Interop.Word.Application


Partial Public Class Engine

    ''' <summary>
    ''' Works in three stages: save the active drawing, find the directory it effectively lives in,
    ''' then pass that directory, the drawing name and documentId to GetPathForDocument. Returns an
    ''' empty string when no drawing is open or the save fails.
    ''' </summary>
    Public Function SaveVisioDocument(ByVal documentId As Integer) As String

        Dim VisioApp As Visio.Application = _AddinModule.VisioApp

        If VisioApp.ActiveDocument Is Nothing Then
            MsgBox_OldStyle(GetLabel("@SKI_OpenDocumentBeforeSave"))
            Return ""
        End If

        ' The home directory is where unsaved or read-only drawings are saved. It is also the
        ' fallback directory when no checked-out copy matches.
        Dim DirectoryOfCurrentUser As String = Provider.CurrentUser.HomeDirectoryReadOnly

        Dim EffectivePathToDocument As String = ""

        ' An unsaved drawing has an empty Path, and a read-only one cannot be saved in place. Both
        ' are saved again under the home directory. A writable drawing with a path goes to the
        ' ElseIf branch.
        If String.IsNullOrEmpty(VisioApp.ActiveDocument.Path) OrElse VisioApp.ActiveDocument.ReadOnly Then
            Dim FileName As String
            Dim SourcePath As String
            Dim SourceFileName As String
            Dim IsSourceReadOnly As Boolean
            Try
                Dim SaveFolder As String = DirectoryOfCurrentUser

                Track("SaveVisioDocument. String.IsNullOrEmpty(VisioApp.ActiveDocument.Path): " & String.IsNullOrEmpty(VisioApp.ActiveDocument.Path).ToString())
                Track("VisioApp.ActiveDocument.ReadOnly: " & VisioApp.ActiveDocument.ReadOnly.ToString())
                SourcePath = VisioApp.ActiveDocument.Path
                Track("SourcePath: " & SourcePath)
                SourceFileName = VisioApp.ActiveDocument.Name
                Track("SourceFileName: " & SourceFileName)
                IsSourceReadOnly = VisioApp.ActiveDocument.ReadOnly

                ' A read-only drawing keeps its current Name unchanged. An unsaved one gets
                ' ".vsdx" appended, so "Drawing1" becomes "Drawing1.vsdx" in the home directory.
                If VisioApp.ActiveDocument.ReadOnly Then
                    FileName = Path.Combine(SaveFolder, VisioApp.ActiveDocument.Name)
                Else
                    FileName = Path.Combine(SaveFolder, VisioApp.ActiveDocument.Name & ".vsdx")
                End If

                ' After SaveAs the active document refers to the new file, so later reads of Path
                ' and Name return the home-directory copy.
                VisioApp.ActiveDocument.SaveAs(FileName)
            Catch ex As Exception
                MsgBox_OldStyle(GetLabel("@General_DocumentCannotBeSaved"))
                LogException.LogFromOutlook(Provider, ex.ToString, True)
                Return ""
            End Try
            Track("Saved")

            ' For a read-only source, the copy just saved is pushed back over the matching
            ' checked-out file, so the check-out location holds the edits.
            If IsSourceReadOnly Then
                ' The list is loaded through a clone of the provider. The Finally block disposes
                ' the clone whether or not the load throws, and the shared Provider is left
                ' untouched.
                Dim TempProvider As Fundamentals.Model.Providers.WebService.Provider = provider.Clone()
                Dim CheckedOutDocList As GartaNiaObjectList(Of MostRecentlyUsedBaseItem)
                Try
                    CheckedOutDocList = MostRecentlyUsedBaseItem.LoadCheckedOutDocuments(TempProvider, True, True, -1)
                Finally
                    TempProvider?.Dispose()
                    TempProvider = Nothing
                End Try
                Track("Searching matching document in CheckedOut list")
                If Not CheckedOutDocList Is Nothing Then
                    ' Each entry is cast to MostRecentlyUsedDocument by the For Each. Only file
                    ' names are compared, both lowercased, so a check-out file "Plan.VSDX" in any
                    ' folder matches a source named "plan.vsdx". The first match wins, and
                    ' File.Copy overwrites the existing file.
                    For Each Doc As MostRecentlyUsedDocument In CheckedOutDocList
                        Dim DocFileName As String = IO.Path.GetFileName(Doc.CheckOutPath)
                        Track("Doc.CheckOutPath: " & Doc.CheckOutPath)
                        Track("DocFileName: " & DocFileName)
                        Track("SourceFileName: " & SourceFileName)
                        Track("****************************")

                        If DocFileName.ToLower.Equals(SourceFileName.ToLower) Then
                            Track("Match found: " & Doc.CheckOutPath)
                            System.IO.File.Copy(FileName, Doc.CheckOutPath, True)
                            EffectivePathToDocument = IO.Path.GetDirectoryName(Doc.CheckOutPath)
                            Track("EffectivePathToDocument: " & EffectivePathToDocument)
                            Exit For
                        End If
                    Next
                End If
                ' When nothing matched, or the list was Nothing, the home directory that holds the
                ' saved copy is used instead.
                If String.IsNullOrEmpty(EffectivePathToDocument) Then
                    EffectivePathToDocument = DirectoryOfCurrentUser
                End If
            Else
                ' For an unsaved drawing, Path now points at the home directory because of the
                ' earlier SaveAs.
                EffectivePathToDocument = VisioApp.ActiveDocument.Path
            End If


        ElseIf Not VisioApp.ActiveDocument.ReadOnly Then
            Try
                VisioApp.ActiveDocument.Save()
                EffectivePathToDocument = VisioApp.ActiveDocument.Path
            Catch ex As Exception
                MsgBox_OldStyle(GetLabel("@General_DocumentCannotBeSaved"))
                LogException.LogFromOutlook(Provider, ex.ToString, True)
                Return ""
            End Try
        End If

        ' Name is read after any SaveAs, so for an unsaved drawing it already includes the ".vsdx"
        ' extension.
        Dim FileNameOfCurrentDocument As String = GetPathForDocument(EffectivePathToDocument, VisioApp.ActiveDocument.Name, VisioApp.ActiveDocument, VisioApp, False, documentId)

        Track("Result path: " & FileNameOfCurrentDocument)
        Return FileNameOfCurrentDocument
    End Function

    ''' <summary>
    ''' Overload that saves without the double-save error check.
    ''' </summary>
    Public Function SaveProjectDocument(ByVal documentId As Integer) As String
        Return SaveProjectDocument(False, documentId)
    End Function

    ''' <summary>
    ''' Like SaveVisioDocument, but it returns the saved .mpp file itself. For unsaved or read-only
    ''' plans that is the home-directory file; for plans with a path it is the name worked out by
    ''' GetPathForDocument.
    ''' </summary>
    Public Function SaveProjectDocument(ByVal checkForErrorDuringSaving As Boolean, ByVal documentId As Integer) As String
        Dim ProjectApp As MSProject.Application = _AddinModule.MSProjectApp

        If ProjectApp.ActiveProject Is Nothing Then
            MsgBox_OldStyle(GetLabel("@SKI_OpenProjectBeforeSave"))
            Return ""
        End If

        Dim DirectoryOfCurrentUser As String = Provider.CurrentUser.HomeDirectoryReadOnly

        Dim EffectivePathToDocument As String = ""
        Dim FileNameOfProjectDocument As String

        If String.IsNullOrEmpty(ProjectApp.ActiveProject.Path) OrElse ProjectApp.ActiveProject.ReadOnly Then
            Dim SourcePath As String
            Dim SourceFileName As String
            Dim IsSourceReadOnly As Boolean
            Try
                Dim SaveFolder As String = DirectoryOfCurrentUser

                Track("SaveProjectDocument. String.IsNullOrEmpty(ProjectApp.ActiveProject.Path): " & String.IsNullOrEmpty(ProjectApp.ActiveProject.Path).ToString())
                Track("ProjectApp.ActiveProject.ReadOnly: " & ProjectApp.ActiveProject.ReadOnly.ToString())
                SourcePath = ProjectApp.ActiveProject.Path
                Track("SourcePath: " & SourcePath)
                SourceFileName = ProjectApp.ActiveProject.Name
                Track("SourceFileName: " & SourceFileName)
                IsSourceReadOnly = ProjectApp.ActiveProject.ReadOnly

                FileNameOfProjectDocument = Path.Combine(SaveFolder, ProjectApp.ActiveProject.Name)
                ' The check ignores case. "Plan" becomes "Plan.mpp", and "Plan.MPP" gets no
                ' second extension.
                If Not FileNameOfProjectDocument.EndsWith(".mpp", StringComparison.OrdinalIgnoreCase) Then
                    FileNameOfProjectDocument = FileNameOfProjectDocument & ".mpp"
                End If
                Track("Document will be temporary saved to: " & FileNameOfProjectDocument)
                ' The inner Try reports and logs a failed SaveAs and returns an empty string. The
                ' outer Catch handles failures while reading project properties and returns
                ' Nothing without logging.
                Try
                    ProjectApp.ActiveProject.SaveAs(FileNameOfProjectDocument)
                Catch ex As Exception
                    MsgBox_OldStyle(GetLabel("@General_DocumentCannotBeSaved"))
                    LogException.LogFromOutlook(Provider, ex.ToString, True)
                    Return ""
                End Try

            Catch ex As Exception
                MsgBox_OldStyle(GetLabel("@General_SaveProjectBeforeArchiving"))
                Return Nothing
            End Try
            Track("Saved")

            ' The same check-out write-back as for Visio: first match by lowercased file name
            ' wins, and the fallback is the home directory.
            If IsSourceReadOnly Then
                Dim TempProvider As Fundamentals.Model.Providers.WebService.Provider = provider.Clone()
                Dim CheckedOutDocList As GartaNiaObjectList(Of MostRecentlyUsedBaseItem)
                Try
                    CheckedOutDocList = MostRecentlyUsedBaseItem.LoadCheckedOutDocuments(TempProvider, True, True, -1)
                Finally
                    TempProvider?.Dispose()
                    TempProvider = Nothing
                End Try
                Track("Searching matching document in CheckedOut list")
                If Not CheckedOutDocList Is Nothing Then
                    For Each Doc As MostRecentlyUsedDocument In CheckedOutDocList
                        Dim DocFileName As String = IO.Path.GetFileName(Doc.CheckOutPath)
                        Track("Doc.CheckOutPath: " & Doc.CheckOutPath)
                        Track("DocFileName: " & DocFileName)
                        Track("SourceFileName: " & SourceFileName)
                        Track("****************************")

                        If DocFileName.ToLower.Equals(SourceFileName.ToLower) Then
                            Track("Match found: " & Doc.CheckOutPath)
                            ' The returned value stays the home-directory file even when a
                            ' check-out copy is overwritten here.
                            System.IO.File.Copy(FileNameOfProjectDocument, Doc.CheckOutPath, True)
                            EffectivePathToDocument = IO.Path.GetDirectoryName(Doc.CheckOutPath)
                            Track("EffectivePathToDocument: " & EffectivePathToDocument)
                            Exit For
                        End If
                    Next
                End If
                If String.IsNullOrEmpty(EffectivePathToDocument) Then
                    EffectivePathToDocument = DirectoryOfCurrentUser
                End If
            Else
                EffectivePathToDocument = ProjectApp.ActiveProject.Path
            End If
        Else
            Try
                ' No Visio application is passed here. GetPathForDocument chooses the target name
                ' for a plan that already has a path, and the extension check then makes sure it
                ' ends in ".mpp".
                FileNameOfProjectDocument = GetPathForDocument(ProjectApp.ActiveProject.Path, ProjectApp.ActiveProject.Name, ProjectApp.ActiveProject, Nothing, False, documentId)
                If Not FileNameOfProjectDocument.EndsWith(".mpp", StringComparison.OrdinalIgnoreCase) Then
                    FileNameOfProjectDocument = FileNameOfProjectDocument & ".mpp"
                End If
                ' When the flag is set, the save goes through SaveProjectAndCheckForError. A
                ' failure shows the error label, logs the captured exception text and returns an
                ' empty string.
                If checkForErrorDuringSaving Then
                    Dim ErrorText As String
                    Dim Result As Boolean = SaveProjectAndCheckForError(ProjectApp, FileNameOfProjectDocument, ErrorText)
                    If Not Result Then
                        MsgBox_OldStyle(GetLabel("@AddIn_MSErrorOccured"))
                        LogException.LogFromOutlook(Provider, "Saving Project document during 'Save as draft and continue' causes an exception: " & ErrorText, True)
                        Return ""
                    End If
                Else
                    ProjectApp.ActiveProject.SaveAs(FileNameOfProjectDocument)
                End If
                EffectivePathToDocument = ProjectApp.ActiveProject.Path

            Catch ex As Exception
                MsgBox_OldStyle(GetLabel("@General_DocumentCannotBeSaved"))
                LogException.LogFromOutlook(Provider, ex.ToString, True)
                Return ""
            End Try
        End If

        Dim FileNameOfCurrentDocument As String = FileNameOfProjectDocument

        Track("Result path: " & FileNameOfCurrentDocument)
        Return FileNameOfCurrentDocument
    End Function
    ''' <summary>
    ''' Saves the active project to the same file twice. An exception from either call becomes a
    ''' False result, with its full text in errorValue; on success errorValue is not assigned.
    ''' </summary>
    Private Function SaveProjectAndCheckForError(ByVal projectApp As MSProject.Application, fileName As String, ByRef errorValue As String) As Boolean
        Try
            projectApp.ActiveProject.SaveAs(fileName)
            projectApp.ActiveProject.SaveAs(fileName)
            Return True
        Catch ex As Exception
            errorValue = ex.ToString
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Sets the module's refresh flag to the value given, True or False. The code shown here does
    ''' not read it.
    ''' </summary>
    Public Sub SetMRURefreshState(state As Boolean)
        _AddinModule.NeedRefreshMruCashe = state
    End Sub

End Class
