' Resolves the watch folder from the admin setting and records which of its files have been
' imported. The path is cached in a shared field; the imported list lives in a shared in-memory
' list and in a hidden XML file imported.lst in the folder, keyed by name and size.
' IsDocumentImported loads the list when it is empty; each add rewrites the whole file from the
' in-memory list, so earlier entries survive only if the list was loaded first.
Imports System.IO
Imports CommonClasses
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Setting
Public Class GartaniaDrive
    ''' <summary>
    ''' Size 0 stands for a file that did not exist when recorded or an entry saved without a size.
    ''' </summary>
    Private Class FileItem
        Public Property FileName As String
        Public Property Size As Long
        Public Sub New(file_name As String, fileSize As Long)
            FileName = file_name
            Size = fileSize
        End Sub
    End Class

    Private Shared Property WatchFolderImportedList As New List(Of FileItem)
    Private Shared Property _WatchFolderPath As String = String.Empty

    Public Const ImportedFileName = "imported.lst"

    Public Shared Function GetWatchFolder(provider As Provider, reloadSetting As Boolean) As String
        If reloadSetting Then _WatchFolderPath = String.Empty
        If Not String.IsNullOrEmpty(_WatchFolderPath) Then Return _WatchFolderPath

        _WatchFolderPath = Settings.AllSettings(SettingEnum.WatchFolderPath).Value.ValueString(Fundamentals.Model.Setting.TypeSetting.AdminSetting)
        If String.IsNullOrEmpty(_WatchFolderPath) Then Return _WatchFolderPath
        If _WatchFolderPath.Contains("%MyDocuments%") Then _WatchFolderPath = _WatchFolderPath.Replace("%MyDocuments%", Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments))
        If _WatchFolderPath.ToLower.Contains("[account]") AndAlso provider IsNot Nothing AndAlso provider.CurrentUser IsNot Nothing AndAlso Not String.IsNullOrEmpty(provider.CurrentUser.Account) Then
            Dim accountPlaceHolderPosition = _WatchFolderPath.ToLower.IndexOf("[account]")
            Dim firstPart As String = String.Empty
            If accountPlaceHolderPosition >= 0 Then firstPart = _WatchFolderPath.Substring(0, accountPlaceHolderPosition)
            Dim lastPart As String = _WatchFolderPath.Substring(accountPlaceHolderPosition + "[account]".Length)
            _WatchFolderPath = firstPart & provider.CurrentUser.Account & lastPart
        End If
        Return _WatchFolderPath
    End Function

    ''' <summary>
    ''' Plain concatenation, so an empty watch folder yields \imported.lst.
    ''' </summary>
    Public Shared Function GetWatchFolderImportedFileName(provider As Provider) As String
        Return GetWatchFolder(provider, False) & "\" & ImportedFileName
    End Function

    ''' <summary>
    ''' Creates the folder with any missing parents and reports whether it exists afterwards; an
    ''' empty path gives False.
    ''' </summary>
    Public Shared Function CheckAndCreateWatchFolder(provider As Provider, watchFolderPath As String) As Boolean
        If Not String.IsNullOrEmpty(watchFolderPath) Then
            If Not Directory.Exists(watchFolderPath) Then Directory.CreateDirectory(watchFolderPath)
            Return Directory.Exists(watchFolderPath)
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Always replaces the shared list, leaving it empty when no file exists. It reads the children
    ''' of the first node, which fits the layout SaveWatchFolderImportedList writes: no declaration,
    ''' a parent root of file elements. A missing size loads as 0.
    ''' </summary>
    Private Shared Function LoadWatchFolderImportedList(provider As Provider) As List(Of FileItem)
        Dim xdoc As New Xml.XmlDocument
        xdoc.XmlResolver = Nothing
        Dim watchFolderImportedFileName = GetWatchFolderImportedFileName(provider)
        WatchFolderImportedList = New List(Of FileItem)
        If Not String.IsNullOrEmpty(watchFolderImportedFileName) AndAlso IO.File.Exists(watchFolderImportedFileName) Then
            xdoc.Load(GetWatchFolderImportedFileName(provider))
            If xdoc.ChildNodes.Count > 0 Then
                For Each node As Xml.XmlNode In xdoc.ChildNodes(0).ChildNodes
                    If node.Attributes("size") IsNot Nothing Then
                        WatchFolderImportedList.Add(New FileItem(node.InnerText, CLng(node.Attributes("size").Value)))
                    Else
                        WatchFolderImportedList.Add(New FileItem(node.InnerText, 0))
                    End If
                Next
            End If
        End If
        Return WatchFolderImportedList
    End Function

    Public Shared Sub AddFileToWatchedFolderImportedList(provider As Provider, fileName As String)
        Dim fileSize As Long = 0
        If IO.File.Exists(fileName) Then fileSize = New FileInfo(fileName).Length
        WatchFolderImportedList.Add(New FileItem(fileName, fileSize))
        SaveWatchFolderImportedList(provider, WatchFolderImportedList)
    End Sub

    Public Shared Sub AddFileRangeToWatchedFolderImportedList(provider As Provider, fileNames As List(Of String))
        For Each fileName As String In fileNames
            AddFileToWatchedFolderImportedList(provider, fileName)
        Next
    End Sub

    Private Shared Sub SaveWatchFolderImportedList(provider As Provider, list As List(Of FileItem))
        Dim xdoc As New Xml.XmlDocument
        Dim xeParent As Xml.XmlElement = xdoc.CreateElement("parent")
        xdoc.AppendChild(xeParent)
        For Each uploadedFile As FileItem In list
            Dim xe As Xml.XmlElement = xdoc.CreateElement("file")
            xe.InnerText = uploadedFile.FileName
            Dim xa As Xml.XmlAttribute = xdoc.CreateAttribute("size")
            xa.Value = uploadedFile.Size.ToString
            xe.SetAttributeNode(xa)
            xeParent.AppendChild(xe)
        Next
        Dim watchFolderImportedFileName As String = GetWatchFolderImportedFileName(provider)
        ' Windows refuses to overwrite a hidden file in create mode, so the attribute is reset to
        ' Normal first and Hidden restored after saving.
        If IO.File.Exists(watchFolderImportedFileName) Then IO.File.SetAttributes(watchFolderImportedFileName, FileAttributes.Normal)
        xdoc.Save(GetWatchFolderImportedFileName(provider))
        IO.File.SetAttributes(watchFolderImportedFileName, FileAttributes.Hidden)
    End Sub

    ''' <summary>
    ''' The list file itself counts as imported so it is never picked up. A match needs the exact,
    ''' case-sensitive name and the current size: an entry for a.jpg of 1200 bytes no longer matches
    ''' once the file is 1500 bytes. A missing file counts as size 0.
    ''' </summary>
    Public Shared Function IsDocumentImported(provider As Provider, filename As String) As Boolean
        If filename = GetWatchFolderImportedFileName(provider) Then Return True 'toto ani nemuze byt, aby se to neuploadovalo
        ' An empty in-memory list triggers a reload, so an empty file is re-read on every call.
        If WatchFolderImportedList Is Nothing OrElse WatchFolderImportedList.Count = 0 Then LoadWatchFolderImportedList(provider)
        If WatchFolderImportedList Is Nothing Then Return False
        If WatchFolderImportedList.Count = 0 Then Return False

        Dim fileSize As Long = 0
        If IO.File.Exists(filename) Then fileSize = New FileInfo(filename).Length
        If WatchFolderImportedList.Where(Function(x) x.FileName = filename AndAlso x.Size = fileSize).Count = 0 Then Return False
        Return True
    End Function

End Class
