' Loads, saves and deletes linked pictures through the provider's LinkedPicture service. For
' web-service providers it also keeps a local file cache of circle-cropped thumbnails. Cache files
' are named RND_{linkedPictureId}_{tableId}_{recordId}: saves and deletes remove a record's files
' first, GetThumbImage reads or fills them, and UpdateCache compares a server edit date with the
' one stored in linkedPicture.xml to drop stale files. The shared OfflineProvider must be set
' before any cache path is read. LoginInfo is a separate small object persisted only through a
' lazily created offline provider.
Imports GartaNia.Fundamentals.Enums
Imports System.Drawing
Imports System.IO
Imports System.Xml

Namespace Model
  <CLSCompliant(True)>
  Public Class LinkedPicture
    Inherits GartaNiaObject

    ''' <summary>
    ''' Every cache file name begins with this prefix; ClearCasheWithSquareFiles deletes any file in
    ''' the cache folder that does not.
    ''' </summary>
    Private Const PREFIX_OF_CASHE_FILE_NAME As String = "RND"
    Public Shared MaxOriginalSize As New Size(1024, 1024)
    Public Shared MinOriginalSize As New Size(72, 72)
    ''' <summary>
    ''' UpdateThumbnail fits thumbnails to this size; 72 x 72 = 5184 pixels is under the threshold
    ''' in ImageToBytes, so thumbnails are encoded as PNG.
    ''' </summary>
    Public Shared ThumbSize As New Size(72, 72)
    Public Shared ThumbSize100X100 As New Size(100, 100)

    ''' <summary>
    ''' Private, so instances come only from Create or FromXml, both of which bind a provider.
    ''' </summary>
    Private Sub New(ByVal provider As Provider)
      MyBase.New(provider)
    End Sub

    Public Shared Function Create(ByVal provider As Provider) As LinkedPicture

      If (provider Is Nothing) Then
        Throw New ArgumentNullException("provider")
      End If

      Return New LinkedPicture(provider)

    End Function

    Public Shared Function Save(ByVal provider As Provider, ByVal linkedPicture As LinkedPicture) As Integer

      If (provider Is Nothing) Then
        Throw New ArgumentNullException("provider")
      End If

      ' Only the web-service provider has local cache files; deleting this record's files before
      ' saving makes the next GetThumbImage fetch the new thumbnail.
      If TypeOf provider.LinkedPicture Is Providers.Webservice.LinkedPicture Then
        ClearCacheFiles(linkedPicture.TableId, linkedPicture.RecordId)
      End If

      Return provider.LinkedPicture.Save(linkedPicture)
    End Function

    Public Function Save() As Integer
      ' The ID returned by the provider is written back so this object refers to the saved row.
      Me.LinkedPictureId = LinkedPicture.Save(Me.Provider, Me)

      Return LinkedPictureId
    End Function


    Public Shared Function SaveThumb(ByVal provider As Provider, ByVal linkedPicture As LinkedPicture) As Integer

      If (provider Is Nothing) Then
        Throw New ArgumentNullException("provider")
      End If

      If TypeOf provider.LinkedPicture Is Providers.Webservice.LinkedPicture Then
        ClearCacheFiles(linkedPicture.TableId, linkedPicture.RecordId)
      End If

      Return provider.LinkedPicture.SaveThumb(linkedPicture)
    End Function

    Public Function SaveThumb() As Integer
      Me.LinkedPictureId = LinkedPicture.SaveThumb(Me.Provider, Me)

      Return LinkedPictureId
    End Function

    Public Shared Sub DeleteByRecordId(ByVal provider As Provider, ByVal tableId As TableId, ByVal recordId As Integer)

      If (provider Is Nothing) Then
        Throw New ArgumentNullException("provider")
      End If

      ' Cache files go first, so a thumbnail of a deleted record is not served from disk
      ' afterwards.
      If TypeOf provider.LinkedPicture Is Providers.Webservice.LinkedPicture Then
        ClearCacheFiles(tableId, recordId)
      End If

      provider.LinkedPicture.DeleteByRecordId(tableId, recordId)

    End Sub

    Public Shared Function LoadByRecordId(ByVal provider As Provider, ByVal tableId As TableId, ByVal recordId As Integer) As LinkedPicture

      If (provider Is Nothing) Then
        Throw New ArgumentNullException("provider")
      End If

      Return provider.LinkedPicture.LoadByRecordId(tableId, recordId)

    End Function

    Public Shared Function LoadThumbByRecordId(ByVal provider As Provider, ByVal tableId As TableId, ByVal recordId As Integer) As LinkedPicture

      If (provider Is Nothing) Then
        Throw New ArgumentNullException("provider")
      End If

      Dim localProvider As Provider = Nothing
      ' A web-service provider is cloned for this call, and only the clone is disposed in Finally;
      ' the caller's provider is never disposed here.
      If TypeOf (provider) Is Providers.WebService.Provider Then
        localProvider = CType(provider, Providers.WebService.Provider).Clone()
      Else
        localProvider = provider
      End If

      Dim result As LinkedPicture
      Try
        If Not localProvider Is Nothing Then
          result = localProvider.LinkedPicture.LoadThumbByRecordId(tableId, recordId)
        Else
          result = provider.LinkedPicture.LoadThumbByRecordId(tableId, recordId)
        End If
      Finally
        If Not localProvider Is Nothing AndAlso Not localProvider Is provider Then localProvider.Dispose()
      End Try
      localProvider = Nothing

      Return result

    End Function

    ''' <summary>
    ''' mAXLastEdited is passed by reference straight to the provider, so the provider's value comes
    ''' back to the caller.
    ''' </summary>
    Public Shared Function GetListOfUserIdWithLinkedPicture(ByVal provider As Provider, ByRef mAXLastEdited As DateTime) As Integer()

      If (provider Is Nothing) Then
        Throw New ArgumentNullException("provider")
      End If

      Dim localProvider As Provider = Nothing
      If TypeOf (provider) Is Providers.WebService.Provider Then
        localProvider = CType(provider, Providers.WebService.Provider).Clone()
      Else
        localProvider = provider
      End If

      Dim result As Integer()
      If Not localProvider Is Nothing Then
        result = localProvider.LinkedPicture.GetListOfUserIdWithLinkedPicture(mAXLastEdited)
      Else
        result = provider.LinkedPicture.GetListOfUserIdWithLinkedPicture(mAXLastEdited)
      End If

      ' As in LoadThumbByRecordId, only a clone is disposed, never the caller's provider.
      If Not localProvider Is Nothing AndAlso Not localProvider Is provider Then localProvider.Dispose()
      localProvider = Nothing

      Return result


    End Function


    ''' <summary>Default method for loading thumb image to UI.
    ''' </summary>
    Public Shared Function GetThumbImage(ByVal provider As Provider, ByVal tableId As TableId, ByVal recordId As Integer) As Bitmap

      ' When set to True, the thumbnail is saved through DebugSaveImageToFile before and after
      ' cropping.
      Dim debuguselocalcashewithcircle As Boolean = False
      Dim bm As Bitmap = Nothing
      ' Providers other than the web service bypass the file cache, so the thumbnail is loaded,
      ' decoded and cropped on every call.
      If Not (TypeOf provider.LinkedPicture Is Providers.Webservice.LinkedPicture) Then
        Dim picture = LinkedPicture.LoadThumbByRecordId(provider, tableId, recordId)
        bm = If(picture Is Nothing, Nothing, BytesToImage(picture.ThumbPicture))
        bm = Imaging.ImageCropToCircleByAntiAlias(provider, bm, tableId)
        Return bm
      End If

      ' Example: tableId 12 and recordId 3533 give the mask RND_*_12_3533, which matches the
      ' record's file whatever linkedPictureId it was saved with.
      Dim fileMask As String = String.Format("RND_*_{0}_{1}", CType(tableId, Integer), recordId)
      Dim filePath As String = String.Empty
      Dim imgData() As Byte = Nothing
      Try
        ' Directory.CreateDirectory returns the existing folder when present, so this also makes
        ' sure the cache folder exists.
        Dim cacheDirectory As DirectoryInfo = Directory.CreateDirectory(CacheFilesPath)
        If Not cacheDirectory Is Nothing AndAlso cacheDirectory.Exists Then
          Dim foundedFiles = Directory.GetFiles(CacheFilesPath, fileMask)
          If foundedFiles.Length > 0 Then
            ' Only the first match is read; a save removes all of a record's files first, so a
            ' record normally has one.
            filePath = foundedFiles(0)
            If Not String.IsNullOrEmpty(filePath) AndAlso System.IO.File.Exists(filePath) Then
              imgData = System.IO.File.ReadAllBytes(filePath)
            End If
          End If
        End If
      Catch ex As Exception
        ' Read failures are logged, with the first matching path when one was found, and the
        ' method then falls through to the server load.
        Dim eLog As String = "13500803"
        Dim eText As String = String.Empty
        If Not String.IsNullOrEmpty(filePath) Then
          eText = String.Format("FirstFilePathFoundedByPattern: {0}" & vbNewLine, filePath)
        End If
        eText &= String.Format("{0}", ex.ToString())

        GartaNia.Fundamentals.Model.Log.LogException.MultipleLog(provider, eLog, eText, GartaNia.Fundamentals.Model.Log.ExceptionType.Client, True, 3)
      End Try

      ' A zero-length cache file yields an empty array, not Nothing, so this branch is taken.
      ' BytesToImage returns Nothing for it, so a record known to have no thumbnail is answered
      ' from cache without a server call.
      If imgData IsNot Nothing Then
        bm = BytesToImage(imgData)
        ' The cached bytes were written after cropping, so they are not cropped again; only the
        ' crop action type is passed to the transform-history call.
        ImageTransformHistory.BitmapCopyTagAndAddNewAction(provider, Nothing, bm, TransformAction.ActionType.ImageCropToCircleByAntiAlias)
        Return bm
      End If

      ' Cache miss: the thumbnail comes from the server and is cropped before being cached.
      Dim lp = LinkedPicture.LoadThumbByRecordId(provider, tableId, recordId)
      Dim isbitmapcroped As Boolean = False
      If lp IsNot Nothing Then
        If (lp.ThumbPicture IsNot Nothing) Then
          bm = BytesToImage(lp.ThumbPicture)
          If deBugUseLocalCashewithCircle Then
            Imaging.DebugSaveImageToFile(provider, bm, tableId, recordId, "01_BeforeCrop")
          End If
          If bm IsNot Nothing Then
            bm = Imaging.ImageCropToCircleByAntiAlias(provider, bm, tableId)
            If deBugUseLocalCashewithCircle Then
              Imaging.DebugSaveImageToFile(provider, bm, tableId, recordId, "02_AfterCrop")
            End If
            isbitmapcroped = True
          End If
        End If
      End If
      Try
        Dim cacheDirectory As DirectoryInfo = Directory.CreateDirectory(CacheFilesPath)
        If Not cacheDirectory Is Nothing AndAlso cacheDirectory.Exists Then
          ' With no picture record, linkedPictureId 0 goes into the name; ClearOutdatedCacheFiles
          ' deletes every such file on each refresh, so the record is asked for again afterwards.
          Dim filename As String = Path.Combine(CacheFilesPath, String.Format("RND_{0}_{1}_{2}", If(lp Is Nothing, 0, lp.LinkedPictureId), CType(tableId, Integer), recordId))
          Dim data As Byte()
          If bm Is Nothing Then
            ' An empty file is the cached "no thumbnail" marker read back above.
            data = New Byte() {}
          Else
            data = ImageToBytes(bm)
          End If
          System.IO.File.WriteAllBytes(filename, data)
        End If
      Catch ex As Exception
        Dim eLog As String = "13500802"
        GartaNia.Fundamentals.Model.Log.LogException.MultipleLog(provider, eLog, ex.ToString(), GartaNia.Fundamentals.Model.Log.ExceptionType.Client, True, 3)
      End Try
      If isbitmapcroped Then
        Return bm
      End If

      ' Here bm is always Nothing (no record, no bytes or undecodable bytes), so the result is
      ' whatever the crop routine returns for a Nothing bitmap.
      Return Imaging.ImageCropToCircleByAntiAlias(provider, bm, tableId)

    End Function

    ''' <summary>
    ''' Must be assigned before any cache path is read; while it is Nothing, BaseOfflinePath throws
    ''' NullReferenceException.
    ''' </summary>
    Public Shared Property OfflineProvider() As Providers.Offline.Provider

    Private Shared ReadOnly Property BaseOfflinePath() As String
      Get
        Return OfflineProvider.CacheStorage.FullName
      End Get
    End Property

    Private Shared ReadOnly Property CacheFilesPath() As String
      Get
        Return Path.Combine(BaseOfflinePath, "LinkedPicture")
      End Get
    End Property

    Private Shared ReadOnly Property OfflineXmlFilePath() As String
      Get
        ' The XML file sits in the base folder beside the cache folder, so ClearCacheFiles leaves
        ' it and ClearCache deletes it separately.
        Return Path.Combine(BaseOfflinePath, "linkedPicture.xml")
      End Get
    End Property


    ''' <summary>
    ''' onlineEditDate is an OLE Automation date value; it is compared with the one stored in
    ''' linkedPicture.xml, which reads as 0.0 when the file is missing.
    ''' </summary>
    Public Shared Sub UpdateCache(ByVal provider As Provider, ByVal onlineEditDate As Double)
      If (provider Is Nothing) Then
        Throw New ArgumentNullException("provider")
      End If
      If Not (TypeOf provider.LinkedPicture Is Providers.Webservice.LinkedPicture) Then
        Return
      End If

      ' Load current date from local XML
      Dim offlineEditDate As Double = GetLastUpdatedSqlDateFromXml(provider)

      ' A non-positive online date clears the whole cache; an online date not newer than the
      ' stored one leaves the cache untouched.
      If onlineEditDate > 0.0 Then
        If onlineEditDate > offlineEditDate Then
          ' Execute this code if the cache has been updated online
          ' Check if the offline cache is older than 30 days
          Dim currentDate As DateTime = DateTime.Now
          currentDate = currentDate.AddDays(-2.0)
          ' The stored value is the sync time minus two days. Taking two days off now as well
          ' compares like with like: with stored S and now S+35, S+33 > S+30, so everything is
          ' cleared.
          If currentDate.ToOADate() > offlineEditDate + 30.0 Then
            ClearCache(provider)
          End If

          ' Runs even after a full clear, which rewrites linkedPicture.xml with the new sync time.
          ClearOutdatedCacheFiles(provider, offlineEditDate)
        End If
      Else
        ClearCache(provider)
      End If

    End Sub

    Private Shared Function GetUpdatedIds(ByVal provider As Provider, ByVal lastUpdatedUtc As Date, ByRef currentDateUtc As Date) As Integer()
      If (provider Is Nothing) Then
        Throw New ArgumentNullException("provider")
      End If

      ' The provider fills currentDateUtc through the ByRef argument; ClearOutdatedCacheFiles
      ' stores that value as the next sync point.
      Return provider.LinkedPicture.GetUpdatedIds(lastUpdatedUtc, currentDateUtc)
    End Function

    Private Shared Function GetLastUpdatedSqlDateFromXml(ByVal provider As Provider) As Double
      Dim lastUpdatedSqlFloat As Double = 0.0
      If System.IO.File.Exists(OfflineXmlFilePath) Then
        ' The regex takes the number inside lastModified="..." of the cachedData element and
        ' accepts a dot or a comma as decimal separator. No match gives an empty string, parsed
        ' with 0.0 as the default.
        lastUpdatedSqlFloat = GartaNia.Fundamentals.Functions.[Double].ParseString(System.Text.RegularExpressions.Regex.Match(System.IO.File.ReadAllText(OfflineXmlFilePath), "(?<=\<cachedData\s+lastModified="")\d+([,.]\d+)?(?="">)").Value, 0.0)
      End If
      Return lastUpdatedSqlFloat
    End Function

    Private Shared Sub ClearCacheFiles(ByVal tableId As TableId, ByVal recordId As Integer)
      ' Does nothing when the cache folder has never been created.
      If Not Directory.Exists(CacheFilesPath) Then
        Return
      End If

      Dim fileMask As String = String.Format("RND_*_{0}_{1}", CType(tableId, Integer), recordId)
      Dim cashedFiles As FileInfo() = New DirectoryInfo(CacheFilesPath).GetFiles(fileMask)
      For Each fi In cashedFiles
        fi.Delete()
      Next
    End Sub

    ''' <summary>
    ''' Deletes every file in the cache folder whose name lacks the RND prefix. The Try wraps the
    ''' whole loop, so one failed delete ends the pass; the error is logged rather than thrown.
    ''' </summary>
    Public Shared Sub ClearCasheWithSquareFiles(ByVal provider As Provider)
      Try
        If Not Directory.Exists(CacheFilesPath) Then
          Return
        End If
        Dim cashedFiles As FileInfo() = New DirectoryInfo(CacheFilesPath).GetFiles()
        For Each fi In cashedFiles
          If String.IsNullOrEmpty(fi.Name) OrElse Not fi.Name.StartsWith(PREFIX_OF_CASHE_FILE_NAME) Then
            fi.Delete()
          End If
        Next
      Catch ex As Exception
        Dim elog As String = "13500804"
        GartaNia.Fundamentals.Model.Log.LogException.MultipleLog(provider, elog, ex.ToString(), GartaNia.Fundamentals.Model.Log.ExceptionType.Client, True, 3)
      End Try

    End Sub

    Private Shared Sub ClearOutdatedCacheFiles(ByVal provider As Provider, ByVal lastUpdatedUtc As Date)
      ' Stays DateTime.MinValue unless GetUpdatedIds sets it.
      Dim newLastUpdatedUtc As Date = Nothing
      Dim updatedGroupIds As Integer() = GetUpdatedIds(provider, lastUpdatedUtc, newLastUpdatedUtc)

      If Directory.Exists(CacheFilesPath) Then
        Dim cashedFiles As FileInfo() = New DirectoryInfo(CacheFilesPath).GetFiles("RND_*_*_*")
        For Each fi In cashedFiles
          ' Filename cache file should look like this: RND_16_12_3533  
          ' Where 16 is linkedPictureId; 12 is tableId; 3533 - is recordId
          Dim linkedPictureId As Integer = 0

          ' Example: RND_16_12_3533 yields 16. A name that is not exactly RND_ followed by three
          ' underscore-separated numbers gives no match, leaving 0, so that file is deleted too.
          Integer.TryParse(System.Text.RegularExpressions.Regex.Match(fi.Name, "(?<=^RND_)\d+(?=_\d+_\d+$)").Value, linkedPictureId)
          If linkedPictureId = 0 OrElse updatedGroupIds.Contains(linkedPictureId) Then
            fi.Delete()
          End If
        Next
      End If

      ' Create cache folder if does not exist.
      If Not Directory.Exists(BaseOfflinePath) Then
        Directory.CreateDirectory(BaseOfflinePath)
      End If

      ' Update linkedPicture.xml file
      Dim xmlData As String = String.Format("<?xml version=""1.0"" encoding=""utf-8""?><cachedData lastModified=""{0}""></cachedData>", newLastUpdatedUtc.AddDays(-2.0).ToOADate())
      System.IO.File.WriteAllText(OfflineXmlFilePath, xmlData)
    End Sub

    ''' <summary>
    ''' Converts the stored OA value back to a date. A missing XML file gives 0.0, which becomes the
    ''' OLE Automation base date plus two days.
    ''' </summary>
    Private Shared Sub ClearOutdatedCacheFiles(ByVal provider As Provider, ByVal lastUpdatedUtc_SqlFloat As Double)
      ' When checking updated items from an SqlFloat value, first
      ' convert it to a DateTime by adding the two days of compensation.
      ClearOutdatedCacheFiles(provider, DateTime.FromOADate(lastUpdatedUtc_SqlFloat).AddDays(2.0))
    End Sub

    ''' <summary>
    ''' Each delete has its own Try, so a locked file does not stop the rest; the XML file is
    ''' removed only when the cache folder exists.
    ''' </summary>
    Private Shared Sub ClearCache(ByVal provider As Provider)
      If Directory.Exists(CacheFilesPath) Then
        Dim cashedFiles = New DirectoryInfo(CacheFilesPath).GetFiles()
        For Each fi As FileInfo In cashedFiles
          Try
            fi.Delete()
          Catch
          End Try
        Next

        If System.IO.File.Exists(OfflineXmlFilePath) Then
          System.IO.File.Delete(OfflineXmlFilePath)
        End If
      End If
    End Sub

    ''' <summary>
    ''' Returns format: Png if 128X128 or less; and Jpg if more than 128x128.
    ''' </summary>
    Public Shared Function ImageToBytes(ByVal image As Image) As Byte()
      Dim ms = New MemoryStream()
      ' The threshold is 128 x 128 = 16384 pixels: 100 x 100 (10000) stays PNG, 128 x 128 is still
      ' PNG, and 200 x 200 becomes JPEG.
      If image.Width * image.Height > 128 * 128 Then
        image.Save(ms, System.Drawing.Imaging.ImageFormat.Jpeg)
      Else
        image.Save(ms, System.Drawing.Imaging.ImageFormat.Png)
      End If

      Return ms.ToArray()
    End Function

    Public Shared Function BytesToImage(ByVal bytes As Byte()) As Bitmap
      ' Nothing or empty input returns Nothing; this is how the empty "no thumbnail" cache file
      ' becomes a missing image.
      If bytes Is Nothing OrElse bytes.Length = 0 Then
        Return Nothing
      End If

      Dim bm As Bitmap
      Try
        ' The stream is left open because a GDI+ Bitmap created from a stream needs it for the
        ' bitmap's lifetime. Undecodable bytes return Nothing instead of throwing.
        Dim stream = New MemoryStream(bytes)
        bm = New Bitmap(stream)
      Catch
        bm = Nothing
      End Try
      Return bm
    End Function

    Public Sub UpdateThumbnail()
      Dim stream = New MemoryStream(OriginalPicture)
      Using original As New Bitmap(stream)
        ' Cuts ThumbArea out of the original, scales it to ThumbSize and stores the encoded result
        ' in ThumbPicture.
        Dim cropped = CropImage(original, ThumbArea)
        Dim result = Imaging.FitImage(cropped, ThumbSize, Imaging.ImageFitOptions.GrowAndShrink)
        ThumbPicture = ImageToBytes(result)
        ' FitImage can return the same bitmap it was given, so the cropped bitmap is disposed only
        ' when it is a separate object.
        If cropped IsNot result Then cropped.Dispose()
        result.Dispose()
      End Using
    End Sub

    Public Shared Function CropImage(ByVal image As Image, ByVal area As Rectangle) As Bitmap
      Dim result = New Bitmap(area.Width, area.Height)
      Using g = Imaging.CreateHighQualityGraphics(result)
        ' Drawing the full image shifted by minus area.Location puts the area's corner at (0,0).
        ' Example: area (10,20,50,50) draws the image at (-10,-20), so the 50 x 50 result holds
        ' source pixels 10-59 by 20-69.
        g.DrawImage(image, New Rectangle(New Point(0, 0) - New Size(area.Location), image.Size))
      End Using
      Return result
    End Function

#Region " Xml "

    Public Overrides Function ToXml(ByVal parentElement As XmlElement) As XmlElement
      Dim currentElement As XmlElement = MyBase.ToXml(parentElement)

      ' ThumbArea is written as four separate integer attributes and rebuilt from them in FromXml.
      SetAttribute(currentElement, "linkedPictureId", Me.LinkedPictureId)
      SetAttribute(currentElement, "tableId", CType(Me.TableId, Integer))
      SetAttribute(currentElement, "recordId", Me.RecordId)
      SetAttribute(currentElement, "originalPicture", Me.OriginalPicture)
      SetAttribute(currentElement, "thumbPicture", Me.ThumbPicture)
      SetAttribute(currentElement, "thumbLeft", Me.ThumbArea.X)
      SetAttribute(currentElement, "thumbTop", Me.ThumbArea.Y)
      SetAttribute(currentElement, "thumbWidth", Me.ThumbArea.Width)
      SetAttribute(currentElement, "thumbHeight", Me.ThumbArea.Height)
      SetAttribute(currentElement, "lastEdited", Me.LastEdited)
      SetAttribute(currentElement, "synced", Me.Synced)

      Return currentElement
    End Function

    Public Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As XmlElement) As LinkedPicture

      ' The element name must equal the class name, LinkedPicture.
      If currentElement.Name <> GetType(LinkedPicture).Name Then
        Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(LinkedPicture).Name, currentElement.Name))
      End If

      Dim result As New LinkedPicture(provider)

      With result
        .LinkedPictureId = GetInteger(currentElement, "linkedPictureId")
        .TableId = CType(GetInteger(currentElement, "tableId"), TableId)
        .RecordId = GetInteger(currentElement, "recordId")
        .OriginalPicture = GetByteArray(currentElement, "originalPicture")
        .ThumbPicture = GetByteArray(currentElement, "thumbPicture")
        .ThumbArea = New Rectangle(GetInteger(currentElement, "thumbLeft"), GetInteger(currentElement, "thumbTop"), GetInteger(currentElement, "thumbWidth"), GetInteger(currentElement, "thumbHeight"))
        ' lastEdited and synced are optional; when absent, the properties keep their defaults.
        If Not currentElement.Attributes("lastEdited") Is Nothing Then
          .LastEdited = GetDate(currentElement, "lastEdited")
        End If
        If Not currentElement.Attributes("synced") Is Nothing Then
          .Synced = GetBoolean(currentElement, "synced")
        End If
      End With

      Return result

    End Function

#End Region '" Xml "

    Public Overrides Sub Reload()
    End Sub

    Public Property LinkedPictureId() As Integer
    Public Property TableId() As TableId
    Public Property RecordId() As Integer
    Public Property OriginalPicture() As Byte() = New Byte() {}
    Public Property ThumbPicture() As Byte() = New Byte() {}
    Public Property ThumbArea() As Rectangle
    Public Property LastEdited() As DateTime
    Public Property LastEdited_LocalTime() As DateTime
      Get
        ' ToLocalTime treats a value of Unspecified kind as UTC, so LastEdited is expected to hold
        ' UTC.
        Return LastEdited.ToLocalTime()
      End Get
      Set(ByVal value As DateTime)
        LastEdited = value.ToUniversalTime()
      End Set
    End Property
    Public Property Synced() As Boolean


    ''' <summary>
    ''' Creates a shallow copy of this LinkedPicture.
    ''' </summary>
    ''' <returns>A shallow copy of this LinkedPicture.</returns>
    Public Function Clone() As LinkedPicture
      Return DirectCast(MyBase.Clone(), LinkedPicture)
    End Function

    Public Shared Function Debug_GetCacheFilesPath() As String
      Dim cashePathResult As String
      Try
        ' Catches the NullReferenceException thrown when OfflineProvider is unset and returns an
        ' empty string instead.
        cashePathResult = CacheFilesPath
      Catch ex As Exception
        cashePathResult = String.Empty
      End Try

      Return cashePathResult
    End Function

    Public Shared Function Debug_GetListOfFiles() As String
      Dim pathsResult As String
      Try
        Dim fileMask As String = "RND_*"
        Dim sbr As New System.Text.StringBuilder
        ' Any failure, including a missing cache folder, returns an empty string instead of
        ' throwing.
        Dim cashedFiles As FileInfo() = New DirectoryInfo(CacheFilesPath).GetFiles(fileMask)
        For Each fi In cashedFiles
          If fi IsNot Nothing AndAlso Not String.IsNullOrEmpty(fi.Name) Then
            sbr.AppendLine(fi.Name)
          End If
        Next
        pathsResult = sbr.ToString
      Catch ex As Exception
        pathsResult = String.Empty
      End Try

      Return pathsResult
    End Function

  End Class

  ''' <summary>
  ''' Holds the last used company and login name, stored only through the offline provider and not
  ''' bound to a data provider.
  ''' </summary>
  Public Class LoginInfo
    Inherits GartaNiaObject

    Public Sub New()
      MyBase.New(Nothing)
    End Sub

    Public Shared Function Create() As LoginInfo
      Return New LoginInfo
    End Function

    Public Property CompanyName() As String
    Public Property LastUsedLogin() As String

    Public Shared Property OfflineProvider() As Providers.Offline.Provider
      Get
        ' Created on first use, with the client configuration offline folder passed as both
        ' directory arguments; the setter can replace it beforehand.
        If _OfflineProvider Is Nothing Then
          Dim clientOfflineFolder = Providers.Offline.OfflineStorage.ClientConfigurationOfflineFolder
          _OfflineProvider = Providers.Offline.Provider.Create(New DirectoryInfo(clientOfflineFolder), New DirectoryInfo(clientOfflineFolder))

        End If
        Return _OfflineProvider
      End Get
      Set(ByVal value As Providers.Offline.Provider)
        _OfflineProvider = value
      End Set
    End Property
    Private Shared _OfflineProvider As Providers.Offline.Provider

    Public Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As XmlElement) As LoginInfo

      If currentElement.Name <> GetType(LoginInfo).Name Then
        Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(LoginInfo).Name, currentElement.Name))
      End If

      ' Built with the parameterless constructor, so the result carries no provider regardless of
      ' the provider argument.
      Dim result As New LoginInfo
      With result
        .CompanyName = GetString(currentElement, "companyName")
        .LastUsedLogin = GetString(currentElement, "lastUsedLogin")
      End With
      Return result
    End Function

    Public Overrides Function ToXml(ByVal parentElement As XmlElement) As XmlElement
      Dim currentElement As XmlElement = MyBase.ToXml(parentElement)
      SetAttribute(currentElement, "companyName", Me.CompanyName)
      SetAttribute(currentElement, "lastUsedLogin", Me.LastUsedLogin)
      Return currentElement
    End Function

    Public Shared Sub Save(ByVal loginInfo As LoginInfo)
      ' Goes through the OfflineProvider property, which creates the default offline provider if
      ' none was set.
      OfflineProvider.LoginInfo.Save(loginInfo)
    End Sub

    Public Sub Save()
      Save(Me)
    End Sub

    Public Shared Function LoadLastUsed() As LoginInfo
      Return OfflineProvider.LoginInfo.LoadLastUsed()
    End Function

    Public Overrides Sub Reload()
    End Sub

  End Class

End Namespace
