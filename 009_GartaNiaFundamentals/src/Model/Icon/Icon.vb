' Models an icon record whose pictures are stored as 16x16 and 32x32 encoded byte arrays. Those
' bytes are decoded on demand into cached GDI+ images, including a 24x24 size and variants with a
' shortcut or lock badge drawn onto them. Shared methods check the provider argument and then pass
' loading, saving, deleting, moving, searching and name checks to the provider's icon store. Save
' and Move repeat the change on a shared, lazily created offline cache provider, while Delete
' takes the offline provider as an argument. FromXml and ToXml round-trip the same fields as XML
' attributes, and each cached image stays owned by the icon until Dispose frees it through
' ClearMemory.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Xml
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Functions
Imports GartaNia.Fundamentals.Model.Nodes
Imports GartaNia.Fundamentals.My.Resources

Namespace Model.Icon
Public Class Icon
    Inherits GartaNiaObject
    Implements IDisposable

#Region "Construction"
    ''' <summary>
    ''' Friend, so code outside the assembly obtains icons through Create, FromXml or the provider
    ''' loads, all of which start here.
    ''' </summary>
    Friend Sub New(provider As Provider)
        MyBase.New(provider)
    End Sub

    Public Shared Function Create(provider As Provider) As Icon
        Dim newIcon As New Icon(provider)

        Return newIcon
    End Function

    ''' <summary>
    ''' Fills the image caches directly instead of the byte arrays, so Icon16x16 and Icon32x32 stay
    ''' Nothing. ToXml and Clone carry only the byte arrays, so these images do not travel with
    ''' them.
    ''' </summary>
    Public Shared Function Create(provider As Provider, name As String, image_16x16 As Image, image_32x32 As Image) As Icon

        Dim newIcon As New Icon(provider) With {.Name = name,
                                                       ._Image16x16 = image_16x16,
                                                       ._Image32x32 = image_32x32}

        Return newIcon
    End Function

    Public Overrides Sub Reload()

    End Sub
#End Region

#Region "Properties"
    Public Property IconId As Integer
    Public Const NameMaxLength As Integer = 50
    Public Property Name As String
    ''' <summary>
    ''' Encoded bytes that Image16x16 decodes on first read; these, not the cached images, are what
    ''' ToXml writes and Clone copies.
    ''' </summary>
    Public Property Icon16x16 As Byte()
    Public Property Icon32x32 As Byte()
    Public Property IconFolderId As Integer
    Public Property LastEdited As Date
    Private _Image16x16 As Image         'возвращается всегда 16х16
    ''' <summary>
    ''' Caches filled lazily by the properties below. Each holds a Bitmap owned by this icon and
    ''' released in ClearMemory.
    ''' </summary>
    Private _Image24x24 As Image
    Private _ShortcutImage24x24 As Image
    Private _ShortcutImage16x16 As Image
    Private _LockImage24x24 As Image
    Private _LockImage16x16 As Image
    Private _Image32x32 As Image
    Private _ShortcutImage32x32 As Image
    Private _LockImage32x32 As Image

    ''' <summary>
    ''' Reading the getters here triggers lazy work, so a call can decode a byte array or build the
    ''' 24x24 thumbnail as a side effect. Values other than the three sizes give False.
    ''' </summary>
    Public Function ImageIsNotNothing(resolution As ImageResolution) As Boolean
        Select Case resolution
            Case ImageResolution._16x16 : If Image16x16 IsNot Nothing Then Return True Else Return False
            Case ImageResolution._24x24 : If Image24x24 IsNot Nothing Then Return True Else Return False
            Case ImageResolution._32x32 : If Image32x32 IsNot Nothing Then Return True Else Return False
            Case Else : Return False
        End Select
    End Function

    ''' <summary>
    ''' Gives the same result as ImageByResolution, but goes through ImageIsNotNothing first, so
    ''' sizes outside the three return Nothing explicitly.
    ''' </summary>
    Public Function ImageGetByResolution(resolution As ImageResolution) As Image
        If ImageIsNotNothing(resolution) Then
            Select Case resolution
                Case ImageResolution._16x16 : Return Image16x16
                Case ImageResolution._24x24 : Return Image24x24
                Case ImageResolution._32x32 : Return Image32x32
                Case Else : Return Nothing
            End Select
        Else
            Return Nothing
        End If
    End Function

    Public ReadOnly Property Image16x16 As Image
        Get
            ' When Icon16x16 is Nothing or cannot be decoded, the cache stays Nothing and decoding
            ' is tried again on every read.
            If _Image16x16 Is Nothing Then _Image16x16 = ConvertByteArrayToImage(Icon16x16)
            Return _Image16x16
        End Get
    End Property

    Public ReadOnly Property Image24x24 As Image
        Get
            ' There are no 24x24 bytes, so this size is always scaled down from the 32x32 image
            ' with GetThumbnailImage(24, 24). Reading Image32x32 first makes sure _Image32x32 is
            ' decoded before it is used. A failed scale leaves the cache Nothing, so it is tried
            ' again on the next read.
            If _Image24x24 Is Nothing Then
                If Image32x32 IsNot Nothing Then
                    Try
                        _Image24x24 = _Image32x32.GetThumbnailImage(24, 24, Nothing, Nothing)
                    Catch
                    End Try
                End If
            End If
            Return _Image24x24
        End Get
    End Property
    Public ReadOnly Property ShortcutImage24x24 As Image
        Get
            ' The shortcut badge goes at the bottom-left. For a 24x24 base and an 11x11 badge,
            ' CreateShortcutImage places it at (0, 13). A failure leaves the cache Nothing for a
            ' later retry.
            If _ShortcutImage24x24 Is Nothing AndAlso Image24x24 IsNot Nothing Then
                Try
                    _ShortcutImage24x24 = CreateShortcutImage(Image24x24, shortcut_11x11, False)

                Catch
                End Try
            End If
            Return _ShortcutImage24x24
        End Get
    End Property

    Public ReadOnly Property ShortcutImage16x16 As Image
        Get
            If _ShortcutImage16x16 Is Nothing AndAlso Image16x16 IsNot Nothing Then
                Try
                    ' A 16x16 base with the 8x8 badge places it at (0, 8).
                    _ShortcutImage16x16 = CreateShortcutImage(Image16x16, shortCut_8x8, False)
                Catch
                End Try
            End If
            Return _ShortcutImage16x16
        End Get
    End Property

    Public ReadOnly Property LockImage24x24 As Image
        Get
            If _LockImage24x24 Is Nothing AndAlso Image24x24 IsNot Nothing Then
                Try
                    ' CreateLockImage puts the lock at the bottom-right: 24 - 11 = 13 on both
                    ' axes, so it lands at (13, 13).
                    _LockImage24x24 = CreateLockImage(Image24x24, LockImage_11x11, False)
                Catch
                End Try
            End If
            Return _LockImage24x24
        End Get
    End Property
    Public ReadOnly Property LockImage16x16 As Image
        Get
            If _LockImage16x16 Is Nothing AndAlso Image16x16 IsNot Nothing Then
                Try
                    ' The 11x11 lock is also used at 16x16, where it lands at (5, 5) and spans 11
                    ' of 16 pixels each way. A base of 11 pixels or less in either direction makes
                    ' CreateLockImage return Nothing.
                    _LockImage16x16 = CreateLockImage(Image16x16, LockImage_11x11, False)
                Catch
                End Try
            End If
            Return _LockImage16x16
        End Get
    End Property
    Public ReadOnly Property Image32x32 As Image
        Get
            If _Image32x32 Is Nothing Then _Image32x32 = ConvertByteArrayToImage(Icon32x32)
            Return _Image32x32
        End Get
    End Property

    Public ReadOnly Property ShortcutImage32x32 As Image
        Get
            If _ShortcutImage32x32 Is Nothing AndAlso Image32x32 IsNot Nothing Then
                Try
                    ' A 32x32 base with the 11x11 badge places it at (0, 21).
                    _ShortcutImage32x32 = CreateShortcutImage(Image32x32, shortcut_11x11, False)

                Catch
                End Try
            End If
            Return _ShortcutImage32x32
        End Get
    End Property

    Public ReadOnly Property LockImage32x32 As Image
        Get
            If _LockImage32x32 Is Nothing AndAlso Image32x32 IsNot Nothing Then
                Try
                    ' A 32x32 base with the 11x11 lock places it at (21, 21).
                    _LockImage32x32 = CreateLockImage(Image32x32, LockImage_11x11, False)
                Catch
                End Try
            End If
            Return _LockImage32x32
        End Get
    End Property

    ''' <summary>
    ''' This is the default property, so icon(resolution) returns the lock variant. Values outside
    ''' the three sizes fall through the Select and return Nothing.
    ''' </summary>
    Default Public ReadOnly Property LockImageByResolution(resolution As ImageResolution) As Image
        Get
            Select Case resolution
                Case ImageResolution._16x16 : Return LockImage16x16
                Case ImageResolution._24x24 : Return LockImage24x24
                Case ImageResolution._32x32 : Return LockImage32x32
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Sizes outside the three fall through the Select and return Nothing.
    ''' </summary>
    Public ReadOnly Property ShortcutImageByResolution(resolution As ImageResolution) As Image
        Get
            Select Case resolution
                Case ImageResolution._16x16 : Return ShortcutImage16x16
                Case ImageResolution._24x24 : Return ShortcutImage24x24
                Case ImageResolution._32x32 : Return ShortcutImage32x32
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Sizes outside the three fall through the Select and return Nothing. The 24x24 case builds
    ''' the thumbnail on first use.
    ''' </summary>
    Public ReadOnly Property ImageByResolution(resolution As ImageResolution) As Image
        Get
            Select Case resolution
                Case ImageResolution._16x16 : Return Image16x16
                Case ImageResolution._24x24 : Return Image24x24
                Case ImageResolution._32x32 : Return Image32x32
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Shared by every Icon. The first read builds an offline provider over
    ''' Model.Provider.CacheFolderPath, passing that folder for both directory arguments. The setter
    ''' lets callers swap in another provider, and setting Nothing makes the next read build a fresh
    ''' one.
    ''' </summary>
    Public Shared Property OfflineProvider As Providers.Offline.Provider

        Get
            If _OfflineProvider Is Nothing Then
                Dim cacheDirectoryInfo As String = Model.Provider.CacheFolderPath
                _OfflineProvider = Providers.Offline.Provider.Create(New DirectoryInfo(cacheDirectoryInfo), New DirectoryInfo(cacheDirectoryInfo))
            End If
            Return _OfflineProvider
        End Get

        Set
            _OfflineProvider = Value
        End Set
    End Property
    Private Shared _OfflineProvider As Providers.Offline.Provider
#End Region

#Region "Xml"
    ''' <summary>
    ''' The element must be named exactly "Icon", the type name, or an ArgumentException is raised.
    ''' iconId, name and iconFolderId are always read. The two image attributes and lastEdited are
    ''' read only when present, leaving Nothing or the default Date when absent.
    ''' </summary>
    Public Shared Function FromXml(provider As Provider, currentElement As XmlElement) As Icon
        If provider Is Nothing Then
            Throw New ArgumentNullException("provider")
        End If

        If currentElement.Name <> GetType(Icon).Name Then
            Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(Icon).Name, currentElement.Name))
        End If

        Dim iconElement As New Icon(provider)

        With iconElement
            .IconId = Fundamentals.SerializableObject.GetInteger(currentElement, "iconId")
            .Name = Fundamentals.SerializableObject.GetString(currentElement, "name")
            If currentElement.Attributes("icon16x16") IsNot Nothing Then
                .Icon16x16 = Fundamentals.SerializableObject.GetByteArray(currentElement, "icon16x16")
            End If
            If currentElement.Attributes("icon32x32") IsNot Nothing Then
                .Icon32x32 = Fundamentals.SerializableObject.GetByteArray(currentElement, "icon32x32")
            End If
            .IconFolderId = Fundamentals.SerializableObject.GetInteger(currentElement, "iconFolderId")
            If currentElement.Attributes("lastEdited") IsNot Nothing Then
                .LastEdited = Fundamentals.SerializableObject.GetDate(currentElement, "lastEdited")
            End If
        End With

        Return iconElement
    End Function

    ''' <summary>
    ''' Scans the children for the first element named name that has child nodes and parses its
    ''' first child; a matching element with no children is skipped. That first child must be an
    ''' XmlElement, since CType raises InvalidCastException on a text or comment node. Returns
    ''' Nothing when no match is found.
    ''' </summary>
    Public Shared Function FromXml(provider As Provider, parentElement As XmlElement, name As String) As Icon
        If parentElement.HasChildNodes Then
            For Each childNode As XmlNode In parentElement.ChildNodes
                If childNode.Name = name Then
                    Dim currentElement As XmlElement = TryCast(childNode, XmlElement)
                    If currentElement IsNot Nothing Then
                        If currentElement.HasChildNodes Then
                            Return FromXml(provider, CType(currentElement.FirstChild, XmlElement))
                        End If
                    End If
                End If
            Next
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Adds attributes to the element the base ToXml returns. Image attributes are left out when
    ''' their bytes are Nothing, which FromXml reads back as absent, while lastEdited is always
    ''' written.
    ''' </summary>
    Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement
        Dim iconElement As XmlElement = MyBase.ToXml(parentElement)

        SetAttribute(iconElement, "iconId", IconId)
        SetAttribute(iconElement, "name", Name)

        If Icon16x16 IsNot Nothing Then
            SetAttribute(iconElement, "icon16x16", Icon16x16)
        End If

        If Icon32x32 IsNot Nothing Then
            SetAttribute(iconElement, "icon32x32", Icon32x32)
        End If
        SetAttribute(iconElement, "iconFolderId", IconFolderId)
        SetAttribute(iconElement, "lastEdited", LastEdited)

        Return iconElement
    End Function

#End Region

#Region "Methods"
    ''' <summary>
    ''' Only the provider is validated here; the name rule itself is applied by the provider's icon
    ''' store.
    ''' </summary>
    Public Shared Function CheckName(provider As Provider, iconId As Integer, name As String, Optional parentId As Integer = 0) As Boolean
        If provider Is Nothing Then
            Throw New ArgumentNullException("provider")
        End If

        Return provider.Icon.CheckName(iconId, name, parentId)
    End Function

    Public Shared Function LoadAll(provider As Provider) As GartaNiaObjectList(Of Icon)
        If provider Is Nothing Then
            Throw New ArgumentNullException("provider")
        End If

        Return provider.Icon.LoadAll
    End Function


    Public Shared Function LoadByIconFolderId(provider As Provider, iconFolderId As Integer) As GartaNiaObjectList(Of Icon)
        ' Unlike most shared methods here, a missing provider falls back to the offline cache
        ' instead of raising an error; LoadById below does the same.
        If provider Is Nothing Then provider = Icon.OfflineProvider
        Return provider.Icon.LoadByIconFolderId(iconFolderId)
    End Function

    Public Shared Function LoadById(provider As Provider, iconId As Integer, Optional loadData As Boolean = True) As Icon
        If provider Is Nothing Then
            Return OfflineProvider.Icon.LoadById(iconId, loadData)
        Else
            Return provider.Icon.LoadById(iconId, loadData)
        End If
    End Function

    Public Function Save() As Integer
        ' A return of 0 keeps the current IconId. Otherwise the new id is stored before the
        ' offline save, so the cache receives the id the main store assigned.
        Dim newId As Integer = Provider.Icon.Save(Me)
        If newId <> 0 Then IconId = newId
        ' Reading OfflineProvider builds the cache provider on first access, so the cache save
        ' runs whenever the getter yields a provider.
        If OfflineProvider IsNot Nothing Then OfflineProvider.Icon.Save(Me)
        Return newId
    End Function

    Public Shared Sub Delete(provider As Provider, offlineProvider As Provider, iconId As Integer)
        ' Either argument being Nothing raises the same error, named "provider".
        If provider Is Nothing OrElse offlineProvider Is Nothing Then
            Throw New ArgumentNullException("provider")
        End If
        ' The main store is deleted first; if that call raises an error, the offline copy is left
        ' untouched.
        provider.Icon.Delete(iconId)
        offlineProvider.Icon.Delete(iconId)
    End Sub

    Public Sub Delete(offlineProvider As Provider)
        If offlineProvider Is Nothing Then
            Throw New ArgumentNullException("provider")
        End If
        Provider.Icon.Delete(IconId)
        offlineProvider.Icon.Delete(IconId)
    End Sub

    Public Shared Function InUse(provider As Provider, iconId As Integer) As Boolean
        If provider Is Nothing Then
            Throw New ArgumentNullException("provider")
        End If

        Return provider.Icon.InUse(iconId)
    End Function

    ''' <summary>
    ''' Checks the id passed in, not this icon's IconId, through this icon's provider.
    ''' </summary>
    Public Function InUse(iconId As Integer) As Boolean
        Return Provider.Icon.InUse(iconId)
    End Function

    Public Shared Function Search(provider As Provider, partOfName As String) As GartaNiaObjectList(Of Icon)
        If provider Is Nothing Then
            Throw New ArgumentNullException("provider")
        End If

        ' A blank or whitespace-only search returns Nothing rather than an empty list, so callers
        ' must check for Nothing. Otherwise the trimmed text is sent to the store.
        If String.IsNullOrEmpty(partOfName.Trim()) Then
            Return Nothing
        Else
            Return provider.Icon.Search(partOfName.Trim())
        End If
    End Function

    Public Shared Sub Move(provider As Provider, moveIconId As Integer, moveToId As Integer)
        If provider Is Nothing Then
            Throw New ArgumentNullException("provider")
        End If

        ' Only the icon id is range-checked; moveToId is passed through as given.
        If moveIconId <= 0 Then
            Throw New ArgumentOutOfRangeException("moveIconId", "Parameter must be greater than zero")
        End If

        provider.Icon.Move(moveIconId, moveToId)

        ' The move is repeated on the shared offline cache, which is built on first access if
        ' needed.
        If OfflineProvider IsNot Nothing Then
            OfflineProvider.Icon.Move(moveIconId, moveToId)
        End If
    End Sub

    Public Overrides Function ToString() As String
        Return Name
    End Function

#End Region

#Region "Utilits"
    ''' <summary>
    ''' Конвертирует Image в byteArray (<see cref="Byte()"/>). Если Image = Nothing - возвращает Nothing 
    ''' </summary>
    ''' <param name="image"></param>
    ''' <returns>byte array (byte()) or Null</returns>
    Public Shared Function ConvertImageToByteArray(image As Image) As Byte()
        If image Is Nothing Then Return Nothing

        Dim imageByteArray As Byte()

        Try
            Dim memoryStream As New MemoryStream
            ' Always encodes as PNG, whatever the source format, so transparency is kept. Any
            ' encoder failure returns Nothing.
            image.Save(memoryStream, ImageFormat.Png)
            imageByteArray = memoryStream.ToArray
            memoryStream.Close()

        Catch ex As Exception
            Return Nothing
        End Try

        Return imageByteArray
    End Function

    ''' <summary>
    ''' Конвертирует byteArray (<see cref="Byte()"/>) в Image. Если byteArray = Nothing или byteArray.Length = 0 - возвращает Nothing 
    ''' </summary>
    ''' <param name="imgByteArray"><see cref="Byte()"/></param>
    ''' <returns></returns>
    Public Shared Function ConvertByteArrayToImage(imgByteArray As Byte()) As Image
        If imgByteArray Is Nothing OrElse
            imgByteArray.Length = 0 Then Return Nothing

        Dim objImage As Image
        Dim ReturnedBitmap As Bitmap

        Try
            ' Image.FromStream needs its stream to stay open for the image's lifetime. The decoded
            ' image is therefore redrawn onto a new Bitmap, and the original image and the stream
            ' are released, so the returned bitmap no longer depends on them. Bytes that do not
            ' decode return Nothing.
            Dim memoryStream As New MemoryStream(imgByteArray)
            objImage = Image.FromStream(memoryStream)
            ReturnedBitmap = New Bitmap(objImage.Width, objImage.Height)
            Dim objGraphic As Graphics = Graphics.FromImage(ReturnedBitmap)

            objGraphic.DrawImage(objImage, New Rectangle(0, 0, objImage.Width, objImage.Height))
            objGraphic.Dispose()
            objImage.Dispose()
            memoryStream.Close()

        Catch ex As Exception
            Return Nothing
        End Try

        Return ReturnedBitmap
    End Function

    Public Shared Function CreateShortcutImage(fullImage As Image, shortcut As Image, Optional highSpeedPrioirty As Boolean = False) As Image
        ' The base must be strictly larger than the badge on both axes; equal sizes return
        ' Nothing. The badge sits at the bottom-left, with its y position being the base height
        ' minus the badge height.
        If fullImage Is Nothing OrElse shortcut Is Nothing OrElse fullImage.Width <= shortcut.Width OrElse fullImage.Height <= shortcut.Height Then
            Return Nothing
        End If
        Dim tempImage As Image
        Dim graph As Graphics

        Dim lockPositionY As Integer = fullImage.Height - shortcut.Height
        Try
            ' Format32bppPArgb keeps transparency from both layers. The base is drawn first and
            ' the overlay second, so overlay pixels win wherever they overlap.
            tempImage = New Bitmap(fullImage.Width, fullImage.Height, PixelFormat.Format32bppPArgb)

            graph = Graphics.FromImage(tempImage)
            ' HighSpeed trades blending quality for speed; otherwise the Graphics default is kept.
            If highSpeedPrioirty Then
                graph.CompositingQuality = CompositingQuality.HighSpeed
            End If
            graph.DrawImage(fullImage, 0, 0, fullImage.Width, fullImage.Height)
            graph.DrawImage(shortcut, 0, lockPositionY, shortcut.Width, shortcut.Height)
            graph.Dispose()
        Catch ex As Exception
            Return Nothing
        End Try
        Return tempImage
    End Function

    Public Shared Function CreateHasAttachmentImage(fullImage As Image, attachment As Image, Optional highSpeedPrioirty As Boolean = False) As Image
        ' Unlike CreateShortcutImage, an overlay the same size as the base is accepted. The
        ' overlay is drawn at the top-left.
        If fullImage Is Nothing OrElse attachment Is Nothing OrElse fullImage.Width < attachment.Width OrElse fullImage.Height < attachment.Height Then
            Return Nothing
        End If

        Dim tempImage As Image
        Try
            tempImage = New Bitmap(fullImage.Width, fullImage.Height, PixelFormat.Format32bppPArgb)

            Dim graph As Graphics = Graphics.FromImage(tempImage)
            If highSpeedPrioirty Then
                graph.CompositingQuality = CompositingQuality.HighSpeed
            End If
            graph.DrawImage(fullImage, 0, 0, fullImage.Width, fullImage.Height)
            graph.DrawImage(attachment, 0, 0, attachment.Width, attachment.Height)
            graph.Dispose()
        Catch ex As Exception
            Return Nothing
        End Try
        Return tempImage
    End Function

    Public Shared Function CombineTwoImages(firstImage As Image, secondImage As Image, highSpeedPrioirty As Boolean) As Image
        ' Both images are drawn at (0, 0), so a same-size second image covers the first wherever
        ' it is opaque.
        If firstImage Is Nothing OrElse secondImage Is Nothing OrElse firstImage.Width < secondImage.Width OrElse firstImage.Height < secondImage.Height Then
            Return Nothing
        End If

        Dim tempImage As Image
        Try
            tempImage = New Bitmap(firstImage.Width, firstImage.Height, PixelFormat.Format32bppPArgb)

            Dim graph As Graphics = Graphics.FromImage(tempImage)
            If highSpeedPrioirty Then
                graph.CompositingQuality = CompositingQuality.HighSpeed
            End If
            graph.DrawImage(firstImage, 0, 0, firstImage.Width, firstImage.Height)
            graph.DrawImage(secondImage, 0, 0, secondImage.Width, secondImage.Height)
            graph.Dispose()
        Catch ex As Exception
            Return Nothing
        End Try
        Return tempImage
    End Function

    ''' <summary>
    ''' Places smallImage in a corner or centred on an edge. CornersOfImage.None, or any value not
    ''' listed, leaves the position at (0, 0), the top-left.
    ''' </summary>
    Public Shared Function CombineTwoImages(mainImage As Image, smallImage As Image, highSpeedPrioirty As Boolean, cornerToMountSmallImage As CornersOfImage) As Image
        If mainImage Is Nothing OrElse smallImage Is Nothing OrElse mainImage.Width < smallImage.Width OrElse mainImage.Height < smallImage.Height Then
            Return Nothing
        End If

        Dim tempImage As Image
        Try
            tempImage = New Bitmap(mainImage.Width, mainImage.Height, PixelFormat.Format32bppPArgb)

            Dim graph As Graphics = Graphics.FromImage(tempImage)
            If highSpeedPrioirty Then
                graph.CompositingQuality = CompositingQuality.HighSpeed
            End If
            Dim positionX As Integer = 0
            Dim positionY As Integer = 0

            Select Case cornerToMountSmallImage
                Case CornersOfImage.TopLeft
                    positionX = 0
                    positionY = 0
                Case CornersOfImage.TopRight
                    positionX = mainImage.Width - smallImage.Width
                    positionY = 0
                Case CornersOfImage.BottomLeft
                    positionX = 0
                    positionY = mainImage.Height - smallImage.Height
                Case CornersOfImage.BottomRight
                    positionX = mainImage.Width - smallImage.Width
                    positionY = mainImage.Height - smallImage.Height
                Case CornersOfImage.TopEdge
                    ' CInt rounds halves to the even number. With a main width of 32 and a small
                    ' width of 11, (32 - 11) / 2 = 10.5, which becomes 10.
                    positionX = CInt((mainImage.Width - smallImage.Width) / 2)
                    positionY = 0
                Case CornersOfImage.RightEdge
                    positionX = mainImage.Width - smallImage.Width
                    positionY = CInt((mainImage.Height - smallImage.Height) / 2)
                Case CornersOfImage.BottomEdge
                    positionX = CInt((mainImage.Width - smallImage.Width) / 2)
                    positionY = mainImage.Height - smallImage.Height
                Case CornersOfImage.LeftEdge
                    positionX = 0
                    positionY = CInt((mainImage.Height - smallImage.Height) / 2)
            End Select

            graph.DrawImage(mainImage, 0, 0, mainImage.Width, mainImage.Height)
            graph.DrawImage(smallImage, positionX, positionY, smallImage.Width, smallImage.Height)
            graph.Dispose()
        Catch ex As Exception
            Return Nothing
        End Try
        Return tempImage
    End Function

    Public Enum CornersOfImage
        None = -1
        TopLeft = 0
        TopRight = 1
        BottomLeft = 2
        BottomRight = 3
        TopEdge = 4
        RightEdge = 5
        BottomEdge = 6
        LeftEdge = 7
    End Enum

    Public Shared Function CreateLockImage(fullImage As Image, lock As Image, Optional highSpeedPrioirty As Boolean = False) As Image
        ' Puts the lock at the bottom-right, with the same strict size check as the shortcut
        ' badge. A 32x32 base with an 11x11 lock places it at (21, 21).
        If fullImage Is Nothing OrElse lock Is Nothing OrElse fullImage.Width <= lock.Width OrElse fullImage.Height <= lock.Height Then Return Nothing

        Dim lockPositionY As Integer = fullImage.Height - lock.Height
        Dim tempImage As Image
        Try
            tempImage = New Bitmap(fullImage.Width, fullImage.Height, PixelFormat.Format32bppPArgb)

            Dim graph As Graphics = Graphics.FromImage(tempImage)

            If highSpeedPrioirty Then
                graph.CompositingQuality = CompositingQuality.HighSpeed
            End If

            graph.DrawImage(fullImage, 0, 0, fullImage.Width, fullImage.Height)
            graph.DrawImage(lock, fullImage.Width - lock.Width, lockPositionY, lock.Width, lock.Height)
            graph.Dispose()
        Catch ex As Exception
            Return Nothing
        End Try
        Return tempImage
    End Function

    Public Shared Function CreateConfidentialImage(fullImage As Image, lock As Image, Optional highSpeedPrioirty As Boolean = False) As Image
        ' Uses the same checks as CreateLockImage, but draws the overlay at the top-left, at (0,
        ' 0).
        If fullImage Is Nothing OrElse lock Is Nothing OrElse fullImage.Width <= lock.Width OrElse fullImage.Height <= lock.Height Then Return Nothing

        Dim lockPositionY As Integer = fullImage.Height - lock.Height
        Dim tempImage As Image
        Try
            tempImage = New Bitmap(fullImage.Width, fullImage.Height, PixelFormat.Format32bppPArgb)

            Dim graph As Graphics = Graphics.FromImage(tempImage)

            If highSpeedPrioirty Then
                graph.CompositingQuality = CompositingQuality.HighSpeed
            End If

            graph.DrawImage(fullImage, 0, 0, fullImage.Width, fullImage.Height)
            graph.DrawImage(lock, 0, 0, lock.Width, lock.Height)
            graph.Dispose()
        Catch ex As Exception
            Return Nothing
        End Try
        Return tempImage
    End Function

    Public Shared Function CreateMovedToOrganizationImage(fullImage As Image, moved As Image, Optional highSpeedPrioirty As Boolean = False) As Image
        ' Draws at the bottom-left like CreateShortcutImage. A 32x32 base with an 11x11 overlay
        ' places it at (0, 21).
        If fullImage Is Nothing OrElse moved Is Nothing OrElse fullImage.Width <= moved.Width OrElse fullImage.Height <= moved.Height Then Return Nothing

        Dim lockPositionX As Integer = 0
        Dim lockPositionY As Integer = fullImage.Height - moved.Height
        Dim tempImage As Image
        Try
            tempImage = New Bitmap(fullImage.Width, fullImage.Height, PixelFormat.Format32bppPArgb)

            Dim graph As Graphics = Graphics.FromImage(tempImage)

            If highSpeedPrioirty Then
                graph.CompositingQuality = CompositingQuality.HighSpeed
            End If

            graph.DrawImage(fullImage, 0, 0, fullImage.Width, fullImage.Height)
            graph.DrawImage(moved, lockPositionX, lockPositionY, moved.Width, moved.Height)
            graph.Dispose()
        Catch ex As Exception
            Return Nothing
        End Try
        Return tempImage
    End Function

    Public Shared Function CreateBlockedImage(fullImage As Image, disable As Image, Optional highSpeedPrioirty As Boolean = False) As Image
        ' Accepts an overlay equal in size to the base. The overlay starts half its width left of
        ' the image, so only its right part shows. For an 11-pixel-wide overlay, CInt(5.5) = 6, so
        ' drawing starts at x = -6 and 5 columns remain visible.
        If fullImage Is Nothing OrElse disable Is Nothing OrElse fullImage.Width < disable.Width OrElse fullImage.Height < disable.Height Then Return Nothing

        Dim lockPositionY As Integer = fullImage.Height - disable.Height
        Dim tempImage As Image
        Try
            tempImage = New Bitmap(fullImage.Width, fullImage.Height, PixelFormat.Format32bppPArgb)

            Dim graph As Graphics = Graphics.FromImage(tempImage)

            If highSpeedPrioirty Then
                graph.CompositingQuality = CompositingQuality.HighSpeed
            End If

            graph.DrawImage(fullImage, 0, 0, fullImage.Width, fullImage.Height)
            graph.DrawImage(disable, -CInt(disable.Width / 2), lockPositionY, disable.Width, disable.Height)
            graph.Dispose()
        Catch ex As Exception
            Return Nothing
        End Try
        Return tempImage
    End Function

    Public Shared Function CreatePrivateTaskImage(fullImage As Image, lockImage As Image, Optional highSpeedPrioirty As Boolean = False) As Image
        ' Draws at the bottom-left with the strict size check. A 16x16 base with an 8x8 overlay
        ' places it at (0, 8).
        If fullImage Is Nothing OrElse lockImage Is Nothing OrElse fullImage.Width <= lockImage.Width OrElse fullImage.Height <= lockImage.Height Then Return Nothing

        Dim lockPositionY As Integer = fullImage.Height - lockImage.Height
        Dim tempImage As Image
        Try
            tempImage = New Bitmap(fullImage.Width, fullImage.Height, PixelFormat.Format32bppPArgb)

            Dim graph As Graphics = Graphics.FromImage(tempImage)

            If highSpeedPrioirty Then
                graph.CompositingQuality = CompositingQuality.HighSpeed
            End If

            graph.DrawImage(fullImage, 0, 0, fullImage.Width, fullImage.Height)
            graph.DrawImage(lockImage, 0, lockPositionY, lockImage.Width, lockImage.Height)
            graph.Dispose()
        Catch ex As Exception
            Return Nothing
        End Try
        Return tempImage
    End Function

    ''' <summary>
    ''' Builds a per-pixel grey value. The normal weights 0.3, 0.59 and 0.11 sum to 1, so white
    ''' stays at 255. The darker weights sum to 0.8 and favour red, so white becomes 204. Alpha is
    ''' copied, so transparent areas stay transparent. Any failure, including a Nothing
    ''' originalImage, returns Nothing.
    ''' </summary>
    Public Shared Function ConvertToBlackAndWhite(originalImage As Bitmap, Optional isDarker As Boolean = False) As Bitmap
        Dim x, y, cf As Integer
        Dim c As Color
        Try
            Dim bitMapBlackAndWhite As New Bitmap(originalImage.Width, originalImage.Height)

            For y = 0 To bitMapBlackAndWhite.Height - 1
                For x = 0 To bitMapBlackAndWhite.Width - 1
                    c = originalImage.GetPixel(x, y)
                    If Not isDarker Then
                        cf = CInt(c.R * 0.3 + c.G * 0.59 + c.B * 0.11)
                    Else
                        cf = CInt(c.R * 0.7 + c.G * 0.05 + c.B * 0.05)
                    End If
                    bitMapBlackAndWhite.SetPixel(x, y,
                        Color.FromArgb(CInt(c.A), cf, cf, cf))
                Next
            Next

            Return bitMapBlackAndWhite
        Catch ex As Exception

            Return Nothing
        End Try

    End Function

    Public Function ConvertToIconNode() As IconNode

        Dim iconNode As IconNode = IconNode.Create(Provider)

        iconNode.Name = Name
        iconNode.Id = IconId
        iconNode.Parent = IconFolderId
        ' A folder id of 0 marks an icon outside any folder, so the node's parent type is None;
        ' any other id makes the parent an icon folder.
        If IconFolderId = 0 Then
            iconNode.ParentNodeType = NodeType.None
        Else
            iconNode.ParentNodeType = NodeType.IconFolder
        End If

        Return iconNode
    End Function

#End Region

#Region "Синхронизация с оффлайн"
    ''' <summary>
    ''' An offline provider reports its own stamp. For any other provider, the stamp comes from the
    ''' user setting IconLastEditedDate, parsed as a Double with 0 as the fallback when it does not
    ''' parse.
    ''' </summary>
    Public Shared Function GetLastEditedDate(provider As Provider) As Double
        If provider Is Nothing Then
            Throw New ArgumentNullException("provider")
        End If
        Dim iconEditedDate As Double = 0
        If TypeOf provider Is Providers.Offline.Provider Then
            iconEditedDate = provider.Icon.GetLastEditedDate()
        Else
            iconEditedDate = Global.GartaNia.Fundamentals.Functions.Double.ParseString(GartaNia.Fundamentals.Model.Settings.AllSettings(Setting.SettingEnum.IconLastEditedDate).Value(GartaNia.Fundamentals.Model.Setting.TypeSetting.UserSetting), 0)
        End If
        Return iconEditedDate
    End Function

    Public Shared Sub UpdateOffline(onlineProvider As Provider, offlineProvider As Provider)
        If onlineProvider Is Nothing OrElse offlineProvider Is Nothing Then
            Throw New ArgumentNullException("provider")
        End If

        ' Loads every icon from the online store, not only the changed ones. GetLastEditedDate
        ' gets the online provider, so the stamp comes from the user setting unless that provider
        ' is itself an offline one.
        Dim icons As GartaNiaObjectList(Of Icon) = onlineProvider.Icon.LoadAll()
        Dim lastEditedDate As Double = GetLastEditedDate(onlineProvider)
        offlineProvider.Icon.UpdateOffline(icons, lastEditedDate)
    End Sub
#End Region

#Region "Clone"
    ''' <summary>
    ''' Copies fields only. The byte arrays are shared by reference, not duplicated, and the cached
    ''' images are not copied. The clone decodes its own images on first read and can be disposed
    ''' without freeing this icon's images.
    ''' </summary>
    Public Function Clone() As Icon
        Dim clonedIcon As New Icon(Provider)
        clonedIcon.IconId = IconId
        clonedIcon.Name = Name

        If Icon16x16 IsNot Nothing Then
            clonedIcon.Icon16x16 = Icon16x16
        End If

        If Icon32x32 IsNot Nothing Then
            clonedIcon.Icon32x32 = Icon32x32
        End If

        clonedIcon.IconFolderId = IconFolderId
        clonedIcon.LastEdited = LastEdited
        Return clonedIcon
    End Function
#End Region

#Region "IDisposable Support"
    Private disposedValue As Boolean = False ' Чтобы обнаружить избыточные вызовы

    Protected Overridable Sub Dispose(disposing As Boolean)
        ' disposing is not consulted. Only the first call runs ClearMemory, and any exception from
        ' it is swallowed, so disposedValue is still set afterwards.
        If Not Me.disposedValue Then
            Try
                Me.ClearMemory()
            Catch
            End Try
        End If
        Me.disposedValue = True
    End Sub

    ''' <summary>
    ''' Disposes every cached Bitmap and also drops both byte arrays. Afterwards, every image
    ''' property returns Nothing, because no bytes remain to decode, including the 24x24 size, which
    ''' depends on the 32x32 one.
    ''' </summary>
    Protected Overridable Sub ClearMemory()
        If _Image16x16 IsNot Nothing Then
            _Image16x16.Dispose()
            _Image16x16 = Nothing
        End If

        If _Image24x24 IsNot Nothing Then
            _Image24x24.Dispose()
            _Image24x24 = Nothing
        End If


        If _Image32x32 IsNot Nothing Then
            _Image32x32.Dispose()
            _Image32x32 = Nothing
        End If

        If _ShortcutImage16x16 IsNot Nothing Then
            _ShortcutImage16x16.Dispose()
            _ShortcutImage16x16 = Nothing
        End If

        If _ShortcutImage24x24 IsNot Nothing Then
            _ShortcutImage24x24.Dispose()
            _ShortcutImage24x24 = Nothing
        End If

        If _ShortcutImage32x32 IsNot Nothing Then
            _ShortcutImage32x32.Dispose()
            _ShortcutImage32x32 = Nothing
        End If

        If _LockImage16x16 IsNot Nothing Then
            _LockImage16x16.Dispose()
            _LockImage16x16 = Nothing
        End If

        If _LockImage24x24 IsNot Nothing Then
            _LockImage24x24.Dispose()
            _LockImage24x24 = Nothing
        End If

        If _LockImage32x32 IsNot Nothing Then
            _LockImage32x32.Dispose()
            _LockImage32x32 = Nothing
        End If

        If _Icon16x16 IsNot Nothing Then
            _Icon16x16 = Nothing
        End If

        If _Icon32x32 IsNot Nothing Then
            _Icon32x32 = Nothing
        End If
    End Sub

    ' Добавил этот код Visual Basic для правильной реализации шаблона высвобождаемого класса.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Не изменяйте этот код. Поместите код очистки выше в Dispose(disposing As Boolean).
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region
End Class
End Namespace
