' Moves document bytes between a local file and the server in packages, with one provider call per
' package. A single DocumentContent instance carries the transfer state from call to call. Each
' provider result overwrites Path, StartIndex, MD5 and, on download, EOF, and the loops in
' GetContent and UploadContent run until EOF is set. Downloads empty the destination, append each
' returned package and compare the file's MD5 with the one the provider reported last. Uploads
' slice the source by PackageSize, check the hash the same way, and then delete the source.
Imports System.IO
Imports System.Threading
Imports GartaNia.Fundamentals.Functions
Imports GartaNia.Fundamentals.Model.Setting
Imports GartaNia.Fundamentals.TableDefinitions

Namespace Model

    Public Class DocumentContent
        Inherits GartaNiaObject

#Region "Constants"

        Public Const CONST_PercentPattern As String = "{0} {1}%"
        ''' <summary>
        ''' Filled by ProgressString with the loading label, the percent, the loaded size, the
        ''' lowercased "of" label and the total size.
        ''' </summary>
        Public Const CONST_PercentAndBytesPattern As String = "{0} {1}%   •   {2} {3} {4}"

#End Region

#Region "Properties"

        Public Property DocumentId() As Integer
            Get
                Return _DocumentId
            End Get
            Set(value As Integer)
                _DocumentId = value
            End Set
        End Property
        Private _DocumentId As Integer

        ''' <summary>
        ''' Version ID. Id of version in table DocumentVersion
        ''' </summary>
        Public Property VersionId() As Integer
            Get
                Return _VersionId
            End Get
            Set(value As Integer)
                _VersionId = value
            End Set
        End Property
        Private _VersionId As Integer

        Public Property Path() As String = ""
        Public Property Extension() As String = ""
        Public Property StartIndex() As Long = 0
        ''' <summary>
        ''' -1 means not known yet. It is set from the file before an upload and from each provider
        ''' result during a download, and ToXml leaves it out while it is -1.
        ''' </summary>
        Public Property Size() As Long = -1

        ''' <summary>
        ''' Set from the provider result on download and by UploadPackageContent on the last slice;
        ''' both transfer loops stop once it is True.
        ''' </summary>
        Public Property EOF() As Boolean = False

        ''' <summary>
        ''' Default property, so dc(n) calls it. A value of 0 shows only the loading label.
        ''' Otherwise the percent is loadedLength / Size * 100 rounded by Convert.ToInt64, so
        ''' 5,000,000 of 20,000,000 bytes gives 25, followed by both sizes in FileSizeToString form.
        ''' </summary>
        Default ReadOnly Property ProgressString(loadedLength As Long) As String
            Get
                If loadedLength = 0 Then
                    Return Label.GetLabel("@general_loading")
                Else
                    Return String.Format(CONST_PercentAndBytesPattern, Label.GetLabel("@general_loading"), System.Convert.ToInt64(loadedLength / Me.Size * 100), loadedLength.FileSizeToString, Label.GetLabel("@dnwe_of").ToLower, Me.Size.FileSizeToString())
                End If
            End Get
        End Property

        ''' <summary>
        ''' Never returns Nothing: an unset or cleared buffer reads as an empty array.
        ''' </summary>
        Public Property Content() As Byte()
            Get
                If _Content Is Nothing Then
                    Return New Byte() {}
                End If
                Return _Content
            End Get
            Set(value As Byte())
                _Content = value
            End Set
        End Property
        Private _Content As Byte()

        ''' <summary>
        ''' Hash from the provider's latest result; the transfer methods compare it with GetMD5 of
        ''' the local file.
        ''' </summary>
        Public Property MD5() As String = ""
        Public Property MergeDocument() As Boolean = False
        Public Property DocumentIsMergedOrModified() As Boolean = False

        Public Property CultureName() As String
            Get
                Return _CultureName
            End Get
            Set(value As String)
                _CultureName = value
            End Set
        End Property
        Private _CultureName As String

        ''' <summary>
        ''' Read lazily once per instance, with -1 meaning not read yet. It is 5,000,000 bytes
        ''' unless the Document_ContentPackageSize setting holds an IntegerValue, in which case that
        ''' setting's admin-level value is used.
        ''' </summary>
        Public ReadOnly Property PackageSize() As Integer
            Get
                If (_PackageSize = -1) Then
                    _PackageSize = 5000000
                    Dim val = Settings.AllSettings(Setting.SettingEnum.Document_ContentPackageSize).Value
                    If (Not val Is Nothing AndAlso TypeOf (val) Is IntegerValue) Then
                        _PackageSize = CType(val, IntegerValue).Value(TypeSetting.AdminSetting)
                    End If
                End If
                Return _PackageSize
            End Get
        End Property
        Private _PackageSize As Integer = -1

#End Region

#Region "Initialization"

        Friend Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' The constructor is Friend, so outside the assembly instances come from here or from
        ''' FromXml. A null provider is refused at once.
        ''' </summary>
        Public Shared Function Create(provider As Provider) As DocumentContent
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return New DocumentContent(provider)
        End Function

#End Region

#Region "Serialization"

        ''' <summary>
        ''' documentId and versionId are always written, and the other fields only when they differ
        ''' from their defaults, so FromXml can leave absent attributes at those defaults.
        ''' </summary>
        Public Overrides Function ToXml(parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
            Dim currentElement = MyBase.ToXml(parentElement)
            Me.SetAttribute(currentElement, "documentId", Me.DocumentId)
            Me.SetAttribute(currentElement, "versionId", Me.VersionId)
            If [EOF] Then
                Me.SetAttribute(currentElement, "eOF", [EOF])
            End If
            If (Not String.IsNullOrEmpty(Me.Path)) Then
                Me.SetAttribute(currentElement, "path", Me.Path)
            End If
            If (Not String.IsNullOrEmpty(Me.Extension)) Then
                Me.SetAttribute(currentElement, "extension", Me.Extension)
            End If
            If (Me.StartIndex <> 0) Then
                Me.SetAttribute(currentElement, "startIndex", Me.StartIndex)
            End If
            If (Me.Size <> -1) Then
                Me.SetAttribute(currentElement, "size", Me.Size)
            End If
            ' Content never returns Nothing, so this holds on every call and the content attribute
            ' is always written, empty when no bytes are held.
            If (Not Content Is Nothing) Then
                Me.SetAttribute(currentElement, "content", Me.Content)
            End If
            If (Not String.IsNullOrEmpty(Me.MD5)) Then
                Me.SetAttribute(currentElement, "mD5", Me.MD5)
            End If
            If (Me.MergeDocument) Then
                Me.SetAttribute(currentElement, "mergeDocument", Me.MergeDocument)
            End If
            If (DocumentIsMergedOrModified) Then
                ' The attribute is named documentIsMerged but carries DocumentIsMergedOrModified;
                ' FromXml reads the same name, so the two must change together.
                Me.SetAttribute(currentElement, "documentIsMerged", DocumentIsMergedOrModified)
            End If
            If (Not String.IsNullOrEmpty(Me.CultureName)) Then
                Me.SetAttribute(currentElement, "cultureName", Me.CultureName)
            End If
            Return currentElement
        End Function

        ''' <summary>
        ''' Throws unless the tag is DocumentContent. documentId and versionId are read
        ''' unconditionally and the rest only when present, so missing attributes keep the new
        ''' instance's defaults (Size -1, StartIndex 0, empty strings).
        ''' </summary>
        Public Shared Function FromXml(provider As Provider, currentElement As System.Xml.XmlElement) As DocumentContent
            Dim documentContent As DocumentContent = New DocumentContent(provider)
            If (currentElement.Name <> GetType(DocumentContent).Name) Then
                Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.",
                    GetType(DocumentContent).Name,
                    currentElement.Name))
            End If
            documentContent.DocumentId = SerializableObject.GetInteger(currentElement, "documentId")
            documentContent.VersionId = SerializableObject.GetInteger(currentElement, "versionId")
            If (currentElement.HasAttribute("eOF")) Then
                documentContent.EOF = SerializableObject.GetBoolean(currentElement, "eOF")
            End If
            If (currentElement.HasAttribute("path")) Then
                documentContent.Path = SerializableObject.GetString(currentElement, "path")
            End If
            If (currentElement.HasAttribute("extension")) Then
                documentContent.Extension = SerializableObject.GetString(currentElement, "extension")
            End If
            If (currentElement.HasAttribute("startIndex")) Then
                documentContent.StartIndex = SerializableObject.GetLong(currentElement, "startIndex")
            End If
            If (currentElement.HasAttribute("size")) Then
                documentContent.Size = SerializableObject.GetLong(currentElement, "size")
            End If
            If (currentElement.HasAttribute("content")) Then
                documentContent.Content = SerializableObject.GetBigByteArray(currentElement, "content")
            End If
            If (currentElement.HasAttribute("mD5")) Then
                documentContent.MD5 = SerializableObject.GetString(currentElement, "mD5")
            End If
            If (currentElement.HasAttribute("mergeDocument")) Then
                documentContent.MergeDocument = SerializableObject.GetBoolean(currentElement, "mergeDocument")
            End If
            If (currentElement.HasAttribute("documentIsMerged")) Then
                documentContent.DocumentIsMergedOrModified = SerializableObject.GetBoolean(currentElement, "documentIsMerged")
            End If
            If (currentElement.HasAttribute("cultureName")) Then
                documentContent.CultureName = SerializableObject.GetString(currentElement, "cultureName")
            End If
            Return documentContent
        End Function

#End Region

#Region "Load. Upload. Package"

        ''' <summary>
        ''' Sends the current state, including Path and StartIndex, and copies the returned package
        ''' back. Content is cleared first so the previous package is dropped before the next is
        ''' fetched. StartIndex and EOF come from the result, and that is what moves the download
        ''' loops forward and ends them.
        ''' </summary>
        Private Sub GetPackageContent()
            Me.Content = Nothing
            Dim result = Me.Provider.DocumentContent.GetPackageContent(Me)
            Me.Path = result.Path
            Me.Content = result.Content
            Me.StartIndex = result.StartIndex
            Me.Size = result.Size
            Me.MD5 = result.MD5
            Me.EOF = result.EOF
            Me.DocumentIsMergedOrModified = result.DocumentIsMergedOrModified
        End Sub


        ''' <summary>
        ''' Cuts the slice that starts at StartIndex and shortens it when it would run past the end.
        ''' With Size 12,000,000, PackageSize 5,000,000 and StartIndex 10,000,000, 14,999,999
        ''' exceeds 11,999,999, so 2,000,000 bytes go out and EOF is set. When Size is an exact
        ''' multiple of PackageSize, the last full slice leaves EOF False, and the next call sends
        ''' zero bytes and sets it.
        ''' </summary>
        Private Sub UploadPackageContent(fs As FileStream)
            Dim length = Me.PackageSize
            If Me.StartIndex + Me.PackageSize - 1 > Me.Size - 1 Then
                length = CInt(Me.Size - Me.StartIndex)
                Me.EOF = True
            End If
            Me.Content = Global.GartaNia.Fundamentals.Functions.File.StreamFile(fs, Me.StartIndex, length)
            ' The result's Path, StartIndex and MD5 replace the local ones, and the returned
            ' StartIndex is where the next slice begins.
            Dim result = Me.Provider.DocumentContent.UploadPackageContent(Me)
            Me.Path = result.Path
            Me.StartIndex = result.StartIndex
            Me.MD5 = result.MD5
        End Sub

        ''' <summary>
        ''' Tries to create an empty file six times (attempt 0 through 5), sleeping 200 ms after
        ''' each failure, which rides out a short lock by another process. If all of these fail, it
        ''' makes one direct FileMode.Create open, and only that attempt's exception message reaches
        ''' lastError.
        ''' </summary>
        Private Shared Function TryCreateEmptyDestination(destinationPath As String, ByRef lastError As String) As Boolean
            Dim attempt As Integer = 0
            Do
                If Global.GartaNia.Fundamentals.Functions.File.CreateDocumentFromBytes(destinationPath, New Byte() {}) Then Return True
                Thread.Sleep(200)
                attempt += 1
            Loop While attempt <= 5
            Try
                Using test As New FileStream(destinationPath, System.IO.FileMode.Create, System.IO.FileAccess.Write, System.IO.FileShare.None)
                End Using
                Return True
            Catch ex As Exception
                lastError = ex.Message
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Downloads by server path. Returns False for an empty destination or a folder that cannot
        ''' be made. Throws if the empty destination cannot be created and an error text exists, and
        ''' throws on an MD5 mismatch.
        ''' </summary>
        Public Shared Function GetContent(provider As Provider, sourcePath As String, destinationPath As String, Optional showProgress As Action(Of String) = Nothing, Optional hideProgress As Action = Nothing) As Boolean
            If String.IsNullOrEmpty(destinationPath) Then Return False

            Dim result = True
            Dim dc = DocumentContent.Create(provider)

            If Not showProgress Is Nothing Then
                showProgress(dc(dc.StartIndex))
            End If

            result = result AndAlso Global.GartaNia.Fundamentals.Functions.Folder.CheckExistsOrCreateFolder(System.IO.Path.GetDirectoryName(destinationPath))
            Dim lastError As String = Nothing
            result = result AndAlso DocumentContent.TryCreateEmptyDestination(destinationPath, lastError)
            If (result) Then
                ' Opened once in Append mode on the freshly emptied file with no sharing, so
                ' packages land in order and nothing else writes in between.
                Using fs As FileStream = New FileStream(destinationPath, System.IO.FileMode.Append, System.IO.FileAccess.Write, System.IO.FileShare.None, 65536, FileOptions.SequentialScan)
                    While (Not dc.EOF AndAlso result)
                        If Not showProgress Is Nothing Then
                            showProgress(dc(dc.StartIndex))
                        End If

                        ' Reset before every call because GetPackageContent overwrites Path with
                        ' the provider's value.
                        dc.Path = sourcePath
                        dc.GetPackageContent()
                        result = result AndAlso Global.GartaNia.Fundamentals.Functions.File.AppendDocumentFromBytes(fs, dc.Content)
                    End While
                End Using
            Else
                If Not String.IsNullOrEmpty(lastError) Then
                    Throw New Exception("Could not prepare the destination file '" & destinationPath & "'. It may be open or locked by another process. " & lastError)
                End If
            End If

            ' Progress is hidden before the hash check, so it closes even when the check throws.
            If Not hideProgress Is Nothing Then
                hideProgress()
            End If

            If result AndAlso GartaNia.Fundamentals.Functions.File.GetMD5(destinationPath) <> dc.MD5 Then
                Throw New Exception("Hashsum of original file is not the same as loaded one")
            End If

            Return result
        End Function

        ''' <summary>
        ''' Downloads a document version by id. destinationPath is ByRef: if an existing file there
        ''' cannot be deleted, numbered names are tried until one is absent or deletable, and the
        ''' caller receives that final path. CultureName and MergeDocument travel with every package
        ''' request.
        ''' </summary>
        Public Shared Function GetContent(provider As Provider, documentId As Integer, versionId As Integer, ByRef destinationPath As String, showProgress As Action(Of String), hideProgress As Action,
                                          mergeDocument As Boolean, keepReadOnly As Boolean) As Boolean

            If String.IsNullOrEmpty(destinationPath) Then Return False

            Dim result = True
            Dim dc = DocumentContent.Create(provider)

            dc.DocumentId = documentId
            dc.VersionId = versionId
            dc.MergeDocument = mergeDocument

            dc.CultureName = System.Globalization.CultureInfo.CurrentCulture.Name

            If Not showProgress Is Nothing Then
                showProgress(dc(dc.StartIndex))
            End If

            result = result AndAlso Global.GartaNia.Fundamentals.Functions.Folder.CheckExistsOrCreateFolder(System.IO.Path.GetDirectoryName(destinationPath))

            Dim lastError As String = String.Empty
            Dim maxTryCount As Integer = 0

            Dim fileFolder As String = System.IO.Path.GetDirectoryName(destinationPath)
            Dim fileName As String = System.IO.Path.GetFileNameWithoutExtension(destinationPath)
            Dim fileExt As String = System.IO.Path.GetExtension(destinationPath)

            ' Each candidate is built from the original name, so report.docx is followed by
            ' report_1.docx and then report_2.docx, never report_1_2.docx.
            While (Functions.File.FileExists(destinationPath) AndAlso Not Functions.File.DeleteFile(destinationPath, lastError))
                maxTryCount += 1
                destinationPath = System.IO.Path.Combine(fileFolder, fileName & "_" & maxTryCount.ToString & fileExt)
            End While

            Dim lastCreateError As String = Nothing
            result = result AndAlso DocumentContent.TryCreateEmptyDestination(destinationPath, lastCreateError)

            If (result) Then
                Using fs As FileStream = New FileStream(destinationPath, System.IO.FileMode.Append, System.IO.FileAccess.Write, System.IO.FileShare.None, 65536, FileOptions.SequentialScan)
                    While (Not dc.EOF AndAlso result)
                        If Not showProgress Is Nothing Then
                            showProgress(dc(dc.StartIndex))
                        End If

                        dc.GetPackageContent()
                        result = result AndAlso Global.GartaNia.Fundamentals.Functions.File.AppendDocumentFromBytes(fs, dc.Content)
                    End While
                End Using
            Else
                If Not String.IsNullOrEmpty(lastCreateError) Then
                    Throw New Exception("Could not prepare the destination file '" & destinationPath & "'. It may be open or locked by another process. " & lastCreateError)
                End If
            End If

            If Not hideProgress Is Nothing Then
                hideProgress()
            End If

            If result AndAlso GartaNia.Fundamentals.Functions.File.GetMD5(destinationPath) <> dc.MD5 Then
                Throw New Exception("Hashsum of original file is not the same as loaded one")
            End If

            ' Runs only after the hash check passed. ReadOnly is added only if missing, and any
            ' failure here is ignored so the result stays True.
            If keepReadOnly Then
                Try
                    If System.IO.File.Exists(destinationPath) Then
                        Dim currentAttributes As System.IO.FileAttributes =
                            System.IO.File.GetAttributes(destinationPath)

                        If (currentAttributes And System.IO.FileAttributes.ReadOnly) = 0 Then
                            System.IO.File.SetAttributes(destinationPath, currentAttributes Or System.IO.FileAttributes.ReadOnly)
                        End If
                    End If
                Catch ex As Exception

                End Try
            End If

            Return result
        End Function

        ''' <summary>
        ''' Uploads a local file and returns the Path from the provider's last result. Size is read
        ''' first so UploadPackageContent can tell which slice is the last. On a hash mismatch it
        ''' throws and the source stays; otherwise the source is deleted.
        ''' </summary>
        Public Shared Function UploadContent(provider As Provider, sourcePath As String, Optional showProgress As Action(Of String) = Nothing, Optional hideProgress As Action = Nothing, Optional progressStringFormat As String = "{0}") As String

            Dim dc = DocumentContent.Create(provider)
            dc.Size = Global.GartaNia.Fundamentals.Functions.File.GetFileSize(sourcePath)
            dc.Extension = System.IO.Path.GetExtension(sourcePath)
            Using fs As FileStream = New FileStream(sourcePath, System.IO.FileMode.Open, System.IO.FileAccess.Read, System.IO.FileShare.ReadWrite, 65536, FileOptions.SequentialScan)
                While (Not dc.EOF)
                    If Not showProgress Is Nothing Then
                        ' The text is formatted through progressStringFormat, then Chr(1) and
                        ' Chr(2) are turned back into braces. Text escaped with ReplaceCurlyBraces
                        ' can therefore show literal braces without breaking String.Format.
                        showProgress(RestoreCurlyBraces(String.Format(progressStringFormat, dc(dc.StartIndex))))
                    End If

                    dc.UploadPackageContent(fs)
                End While
            End Using

            If Not hideProgress Is Nothing Then
                hideProgress()
            End If

            If (GartaNia.Fundamentals.Functions.File.GetMD5(sourcePath) <> dc.MD5) Then
                Throw New Exception("Hashsum of original file is not the same as uploaded one")
            End If

            If System.IO.File.Exists(sourcePath) Then
                Try
                    ' Attributes go to Normal first so a read-only source can be deleted. Failures
                    ' are swallowed because the upload has already been verified.
                    System.IO.File.SetAttributes(sourcePath, System.IO.FileAttributes.Normal)
                    System.IO.File.Delete(sourcePath)
                Catch
                End Try
            End If

            Return dc.Path
        End Function

#End Region

#Region "Functions"

        ''' <summary>
        ''' Swaps braces for the control characters 1 and 2 so the text can sit inside a composite
        ''' format string; RestoreCurlyBraces undoes it.
        ''' </summary>
        Public Shared Function ReplaceCurlyBraces(text As String) As String
            If (text.Contains("{") OrElse text.Contains("}")) Then
                Return text.Replace("{", Chr(1)).Replace("}", Chr(2))
            End If
            Return text
        End Function

        Private Shared Function RestoreCurlyBraces(text As String) As String
            If (text.Contains(Chr(1)) OrElse text.Contains(Chr(2))) Then
                Return text.Replace(Chr(1), "{").Replace(Chr(2), "}")
            End If
            Return text
        End Function

#End Region

    End Class

End Namespace
