' The offline jobs of a file (case) that the main window's take-offline, update-offline and synchronise
' buttons start on the selected file (GartaNiaExplorer.MailList.vb, GetActionBaseForSynchronize), written from
' those callers and 009's offline pieces: documents.xml and files.xml of the offline folder
' (OfflineStorage), the offline modification log, and the offline provider, which answers from them.
Namespace Global.GartaNia.Client.ActionModel
    Partial Public Class FileAction

        ''' <summary>True for the offline jobs, which ExecuteOfflineJob runs.</summary>
        Private ReadOnly Property IsOfflineJob As Boolean
            Get
                Return {Fundamentals.Enums.Job.File_TakeOffline, Fundamentals.Enums.Job.File_UpdateOffline,
                        Fundamentals.Enums.Job.File_Synchronize, Fundamentals.Enums.Job.File_SyncBoth}.Contains(Job)
            End Get
        End Property

        ''' <summary>
        ''' File_TakeOffline: the file's documents are marked offline on the server and kept, each
        ''' with its active version's content, in the offline folder with the file; File_UpdateOffline:
        ''' the documents marked offline are kept again as the server has them; File_Synchronize: the
        ''' documents changed offline are saved on the server; File_SyncBoth: both, the offline changes
        ''' first.
        ''' </summary>
        Private Function ExecuteOfflineJob() As System.Windows.Forms.DialogResult
            Dim provider As Fundamentals.Model.Provider = Common.MyApplication.Provider
            If Job = Fundamentals.Enums.Job.File_Synchronize OrElse Job = Fundamentals.Enums.Job.File_SyncBoth Then
                SynchronizeOfflineChanges(provider)
            End If
            If Job = Fundamentals.Enums.Job.File_TakeOffline Then
                KeepOffline(provider, Fundamentals.Model.Document.LoadAllOnlineDocumentsInFile(provider, Id))
            ElseIf Job <> Fundamentals.Enums.Job.File_Synchronize Then
                KeepOffline(provider, Fundamentals.Model.Document.LoadAllMarkedOfflineInFile(provider, Id))
            End If
            ActionId = Id
            Return System.Windows.Forms.DialogResult.OK
        End Function

        ''' <summary>
        ''' Marks documents offline on the server, copies each one's active version to its folder in
        ''' the offline folder (its CheckOutPath there, stamped with CheckOutDate) and keeps them, and
        ''' the file, in documents.xml and files.xml in place of what was kept of this file before.
        ''' </summary>
        Private Sub KeepOffline(provider As Fundamentals.Model.Provider, documents As Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.Document))
            If documents Is Nothing Then documents = New Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.Document)
            For Each document As Fundamentals.Model.Document In documents
                If Not document.IsOffline Then
                    document.IsOffline = True
                    document.OfflineState = Fundamentals.Enums.OfflineState.FullOffline
                    document.Save(False, False, False, skipCheckOut:=True)
                End If
                Dim contentPath As String = IO.Path.Combine(OfflineFolderPath, "documents", document.Id.ToString(),
                                                            String.Concat(document.Title.Split(IO.Path.GetInvalidFileNameChars())) & document.Extension)
                IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(contentPath))
                document.ShowActiveVersion(False, Fundamentals.Model.Document.PathType.ReadOnlyPublished, Nothing, Nothing, contentPath, True)
                If IO.File.Exists(contentPath) Then
                    document.CheckOutPath = contentPath
                    StampContent(document)
                End If
            Next
            documents.AddRange(Kept(Of Fundamentals.Model.Document)(provider.Document, "documents.xml").Where(Function(d) d.FileId <> Id))
            Fundamentals.Model.Providers.Offline.OfflineStorage.CreateDocumentsFile(OfflineFolderPath, documents.ToXmlString())
            Dim files As New Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.File)(Kept(Of Fundamentals.Model.File)(provider.File, "files.xml").Where(Function(f) f.Id <> Id))
            Dim file As Fundamentals.Model.File = Fundamentals.Model.File.LoadById(provider, Id)
            file.IsOffline = True
            file.OfflineState = Fundamentals.Enums.OfflineState.FullOffline
            files.Add(file)
            Fundamentals.Model.Providers.Offline.OfflineStorage.CreateFileFile(OfflineFolderPath, files.ToXmlString())
            Fundamentals.Model.Providers.Offline.OfflineStorage.UpdateOfflineModificationLogAfterOnlineChanges(OfflineFolderPath)
        End Sub

        ''' <summary>
        ''' Sends back what was changed offline on this file's documents: those the offline provider
        ''' saved (OfflineUnuploadedUnsynced) are saved on the server, and a content written after it
        ''' was kept (later than its stamp) is checked in as their new version; the kept documents
        ''' and the offline modification log then note the synchronisation.
        ''' </summary>
        Private Sub SynchronizeOfflineChanges(provider As Fundamentals.Model.Provider)
            Dim documents = Kept(Of Fundamentals.Model.Document)(provider.Document, "documents.xml")
            For Each document As Fundamentals.Model.Document In documents.Where(Function(d) d.FileId = Id)
                Dim contentPath As String = document.CheckOutPath
                Dim keptAt As Date = If(document.CheckOutDate.Kind = DateTimeKind.Utc, document.CheckOutDate.ToLocalTime(), document.CheckOutDate)
                If document.OfflineState = Fundamentals.Enums.OfflineState.OfflineUnuploadedUnsynced Then
                    document.OfflineState = Fundamentals.Enums.OfflineState.FullOffline
                    document.CheckOutPath = Nothing
                    document.CheckOutDate = Nothing
                    document.Save(False, False, False, skipCheckOut:=True)
                    document.CheckOutPath = contentPath
                    document.CheckOutDate = keptAt
                End If
                If String.IsNullOrEmpty(contentPath) OrElse Not IO.File.Exists(contentPath) OrElse IO.File.GetLastWriteTime(contentPath) <= keptAt Then Continue For
                ' A copy is checked in (the check-in lets go of its file); the content stays kept offline.
                Dim upload As String = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N") & IO.Path.GetExtension(contentPath))
                IO.File.Copy(contentPath, upload)
                Dim cultureName As String = Globalization.CultureInfo.CurrentUICulture.Name
                provider.Document.CheckOut(document.Id, provider.UserId, upload, cultureName, String.Empty, provider.CurrentUser.RealHomeDirectory)
                Dim online As Fundamentals.Model.Document = Fundamentals.Model.Document.LoadById(provider, document.Id)
                online.CheckOutPath = upload
                Dim feedBack As String = String.Empty
                online.CheckIn(String.Empty, Fundamentals.Enums.ActionType.NewMinorVersion, False, Fundamentals.Enums.DocumentVersionLogAction.SynchronizedFromOffline,
                               cultureName, provider.UserId, 0, feedBack, True)
                IO.File.Delete(upload)
                StampContent(document)
            Next
            Fundamentals.Model.Providers.Offline.OfflineStorage.CreateDocumentsFile(OfflineFolderPath, documents.ToXmlString())
            Fundamentals.Model.Providers.Offline.OfflineStorage.UpdateOfflineModificationLogAfterOnlineChanges(OfflineFolderPath)
        End Sub

        ''' <summary>
        ''' Notes when the document's content was kept as it is on the server: its CheckOutDate and
        ''' the content's write time, to the second (as documents.xml keeps the date).
        ''' </summary>
        Private Shared Sub StampContent(document As Fundamentals.Model.Document)
            Dim now As Date = Date.Now
            document.CheckOutDate = now.AddTicks(-(now.Ticks Mod TimeSpan.TicksPerSecond))
            IO.File.SetLastWriteTime(document.CheckOutPath, document.CheckOutDate)
        End Sub

        ''' <summary>What the offline folder's list file keeps, read through part; an empty list when it keeps nothing.</summary>
        Private Shared Function Kept(Of T)(part As Fundamentals.Model.Providers.ProviderBase(Of T), fileName As String) As Fundamentals.Model.GartaNiaObjectList(Of T)
            Dim path As String = IO.Path.Combine(OfflineFolderPath, fileName)
            If Not IO.File.Exists(path) Then Return New Fundamentals.Model.GartaNiaObjectList(Of T)
            Return Fundamentals.Model.GartaNiaObjectList(Of T).FromXmlString(part, IO.File.ReadAllText(path, Text.Encoding.UTF8))
        End Function

    End Class
End Namespace
