' Holds one entry of an archiving list, wrapping either an Outlook document email or a composed
' PDF output item, and turns its progress into text and icons for display. The constructors store
' what Clone or CloneBasicProperties returns, record the passed object's Id in SourceId, and start
' the item in NotStarted with empty error text. Callers then move the item through its states with
' UpdateDocumentItem, passing either an error text or a list of import results. The display
' properties (StateString, Status, DisplayText, FullErrorText) recompute from State and those
' values on every read. When both sources are set, Name, MailDisplayText and CurrentImportLocation
' prefer the email, while the document images prefer the composed PDF icon.
Imports System
Imports System.Collections.Generic
Imports System.Linq
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Documents.File.DocumentData
Imports GartaNia.Client.Icons
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Nodes

Namespace Archiving

    ''' <summary>
    ''' The constructors fill only one of DocumentEmail and ComposePdfOutputItem and leave the other
    ''' Nothing, so every property that reads them checks for Nothing first.
    ''' </summary>
    Public Class ArchivingItem

        Public Sub New(documentEmail As OutlookDocumentEmail)
            MyBase.New()
            ' The item keeps whatever Clone returns rather than the caller's instance, so later
            ' changes to the item go through this stored value.
            Me.DocumentEmail = documentEmail.Clone
            Me.State = ArchivingDlg.DocumentEmailState.NotStarted
            Me.ErrorText = String.Empty
            ' SourceId takes the Id from the object that was passed in, not from the clone, so it
            ' still matches the caller's source item.
            Me._SourceId = documentEmail.Id
        End Sub

        Public Sub New(documentEmail As OutlookDocumentEmail, isShortcut As Boolean)
            ' Chaining to the one-argument constructor sets state, error text and SourceId first;
            ' IsShortcut is only set afterwards.
            Me.New(documentEmail)
            Me.IsShortcut = isShortcut
        End Sub


        Public Sub New(composePdfOutputItem As ComposePdf.ComposePdfOutputItem)
            MyBase.New()
            ' Only the result of CloneBasicProperties is kept, so anything that method leaves out
            ' is missing from this item.
            Me.ComposePdfOutputItem = composePdfOutputItem.CloneBasicProperties
            Me.State = ArchivingDlg.DocumentEmailState.NotStarted
            Me.ErrorText = String.Empty
            Me._SourceId = composePdfOutputItem.Id
        End Sub

        Public Sub New(composePdfOutputItem As ComposePdf.ComposePdfOutputItem, isShortcut As Boolean)
            Me.New(composePdfOutputItem)
            Me.IsShortcut = isShortcut
        End Sub

        ''' <summary>
        ''' This overload leaves ImportEmailResult untouched, so earlier import results stay stored
        ''' alongside the new error text.
        ''' </summary>
        Public Sub UpdateDocumentItem(documentState As ArchivingDlg.DocumentEmailState, errorText As String)
            Me.State = documentState
            Me.ErrorText = errorText
        End Sub

        ''' <summary>
        ''' This overload leaves ErrorText unchanged, and FullErrorText shows a non-empty ErrorText
        ''' before any import results, so an error text set earlier still wins.
        ''' </summary>
        Public Sub UpdateDocumentItem(documentState As ArchivingDlg.DocumentEmailState, importEmailResult As List(Of ImportResultItem))
            Me.State = documentState
            Me.ImportEmailResult = importEmailResult
        End Sub

        ''' <summary>
        ''' Assigned only in the constructors, which is why SourceId has no setter.
        ''' </summary>
        Private _SourceId As String
        Public ReadOnly Property SourceId As String
            Get
                Return Me._SourceId
            End Get
        End Property

        Public Property DocumentEmail As OutlookDocumentEmail
        Public Property ComposePdfOutputItem As ComposePdf.ComposePdfOutputItem

        ''' <summary>
        ''' Title of the email, or of the composed PDF when there is no email; if neither is set,
        ''' res stays Nothing and the check below returns an empty string.
        ''' </summary>
        Public ReadOnly Property Name As String
            Get
                Dim res As String
                If Me.DocumentEmail IsNot Nothing Then
                    res = Me.DocumentEmail.Title
                Else
                    If Me.ComposePdfOutputItem IsNot Nothing Then
                        res = Me.ComposePdfOutputItem.Title
                    End If
                End If
                If res Is Nothing Then
                    res = String.Empty
                End If
                Return res
            End Get
        End Property

        Public Property State As ArchivingDlg.DocumentEmailState
        Public ReadOnly Property StateString As String
            Get
                Dim res As String = Nothing
                ' States without a matching case leave res Nothing, and the check after the Select
                ' turns that into an empty string.
                Select Case Me.State
                    Case ArchivingDlg.DocumentEmailState.NotStarted
                        res = Label.GetLabel("@General_NotStarted")
                    Case ArchivingDlg.DocumentEmailState.InProgress
                        res = Label.GetLabel("@General_InProgress")
                    Case ArchivingDlg.DocumentEmailState.Archived
                        res = Label.GetLabel("@Outlook_Archived")
                    Case ArchivingDlg.DocumentEmailState.Failed
                        res = Label.GetLabel("@General_Failed")
                    Case ArchivingDlg.DocumentEmailState.FinishedWithWarnings
                        res = Label.GetLabel("@General_ArchivedWithWarnings")

                End Select
                If res Is Nothing Then
                    res = String.Empty
                End If
                Return res
            End Get
        End Property

        ''' <summary>
        ''' Shown by DisplayText only while the item is InProgress; when empty, a generic processing
        ''' label is used instead.
        ''' </summary>
        Public Property ArchivingAction As String = String.Empty

        Public ReadOnly Property [Status] As System.Drawing.Bitmap
            Get
                Dim bmp As Bitmap = Nothing
                ' Maps each state to a 16x16 icon; any state not listed here falls back to the
                ' empty image below, so the result is never Nothing from this method itself.
                Select Case Me.State
                    Case ArchivingDlg.DocumentEmailState.Archived
                        bmp = Images.GetBitmap(Fundamentals.Enums.Images.Confirm, ImageResolution.IR_16x16)
                    Case ArchivingDlg.DocumentEmailState.Failed
                        bmp = Images.GetBitmap(Fundamentals.Enums.Images.ExclamationMarkRed, ImageResolution.IR_16x16)
                    Case ArchivingDlg.DocumentEmailState.InProgress
                        bmp = Images.GetBitmap(Fundamentals.Enums.Images.Reload, ImageResolution.IR_16x16)
                    Case ArchivingDlg.DocumentEmailState.NotStarted
                        bmp = Images.GetBitmap(Fundamentals.Enums.Images.Empty, ImageResolution.IR_16x16)
                    Case ArchivingDlg.DocumentEmailState.FinishedWithWarnings
                        bmp = Images.GetBitmap(Fundamentals.Enums.Images.ArchivingStateWarning, ImageResolution.IR_16x16)
                End Select
                If bmp Is Nothing Then
                    bmp = Images.GetBitmap(Fundamentals.Enums.Images.Empty, ImageResolution.IR_16x16)
                End If
                Return bmp
            End Get
        End Property
        ''' <summary>
        ''' Same mapping as Status at 24x24, but its fallback for an unlisted state is Status, which
        ''' returns a 16x16 image.
        ''' </summary>
        Public ReadOnly Property [Status_24x24] As System.Drawing.Bitmap
            Get
                Dim bmp As Bitmap = Nothing
                Select Case Me.State
                    Case ArchivingDlg.DocumentEmailState.Archived
                        bmp = Images.GetBitmap(Fundamentals.Enums.Images.Confirm, ImageResolution.IR_24x24)
                    Case ArchivingDlg.DocumentEmailState.Failed
                        bmp = Images.GetBitmap(Fundamentals.Enums.Images.ExclamationMarkRed, ImageResolution.IR_24x24)
                    Case ArchivingDlg.DocumentEmailState.InProgress
                        bmp = Images.GetBitmap(Fundamentals.Enums.Images.Reload, ImageResolution.IR_24x24)
                    Case ArchivingDlg.DocumentEmailState.NotStarted
                        bmp = Images.GetBitmap(Fundamentals.Enums.Images.Empty, ImageResolution.IR_24x24)
                    Case ArchivingDlg.DocumentEmailState.FinishedWithWarnings
                        bmp = Images.GetBitmap(Fundamentals.Enums.Images.ArchivingStateWarning, ImageResolution.IR_24x24)
                End Select
                If bmp Is Nothing Then
                    bmp = Status
                End If
                Return bmp
            End Get
        End Property

        ''' <summary>
        ''' Builds the row icon in three steps: the document icon for an email with a latest
        ''' version, then the composed PDF icon if that source is set, overriding the first, then an
        ''' attachment overlay.
        ''' </summary>
        Public ReadOnly Property DocumentEmailImage As Bitmap
            Get
                Dim res As Bitmap = Nothing
                ' Without a LatestVersion no document icon is built, so an email item without
                ' versions ends up with the empty image unless a composed PDF item is also set.
                If Me.DocumentEmail IsNot Nothing AndAlso Me.DocumentEmail.LatestVersion IsNot Nothing Then
                    res = DocumentImages.GetBitmapForDocument(New DocumentImageParams With {.ImageEnum = Me.DocumentEmail(False).Image, .Extension = Me.DocumentEmail.Extension.ToLower, .ImageResolution = ImageResolution.IR_16x16 _
                                                                                                       , .IsShortcut = Me.IsShortcut _
                                                                                                       , .IsLocked = Me.DocumentEmail(False).Locked _
                                                                                                       , .IsConfidential = Me.DocumentEmail(False).ShowDocumentAsConfidential _
                                                                                                       , .CertifiedBySigning = Me.DocumentEmail.LatestVersion.CertifiedBySigning _
                                                                                                       , .ConvertToBlackAndWhite = Me.DocumentEmail(False).ShowIconInGreyTone}, Me.DocumentEmail.LatestVersion)
                End If
                If Me.ComposePdfOutputItem IsNot Nothing Then
                    ' Shortcut items get the composed PDF icon merged with the 8x8 shortcut badge;
                    ' other items get the plain resource.
                    If Me.IsShortcut = False Then
                        res = My.Resources.ComposedPdf_16x16
                    Else
                        res = Fundamentals.Model.Icon.Icon.CreateShortcutImage(My.Resources.ComposedPdf_16x16, My.Resources.shortcut_8x8, False)
                    End If
                End If
                ' Ensures the attachment overlay below always has a base image to combine with.
                If res Is Nothing Then
                    res = Images.GetBitmap(Fundamentals.Enums.Images.Empty, ImageResolution.IR_16x16)
                End If
                ' Applied after the fallback, so an email with attachments shows the overlay even
                ' when only the empty image was found.
                If Me.DocumentEmail IsNot Nothing AndAlso Me.DocumentEmail.LatestVersion IsNot Nothing AndAlso Me.DocumentEmail(False).HasAttachment = True Then
                    res = Fundamentals.Model.Icon.Icon.CombineTwoImages(res, My.Resources.Element_Attach_16x16, False)
                End If
                Return res
            End Get
        End Property

        ''' <summary>
        ''' Same three steps as DocumentEmailImage, using 24x24 base images.
        ''' </summary>
        Public ReadOnly Property DocumentEmailImage_24x24 As Bitmap
            Get
                Dim res As Bitmap = Nothing
                If Me.DocumentEmail IsNot Nothing AndAlso Me.DocumentEmail.LatestVersion IsNot Nothing Then
                    res = DocumentImages.GetBitmapForDocument(New DocumentImageParams With {.ImageEnum = Me.DocumentEmail(False).Image, .Extension = Me.DocumentEmail.Extension.ToLower, .ImageResolution = ImageResolution.IR_24x24 _
                                                                                                       , .IsShortcut = Me.IsShortcut _
                                                                                                       , .IsLocked = Me.DocumentEmail(False).Locked _
                                                                                                       , .IsConfidential = Me.DocumentEmail(False).ShowDocumentAsConfidential _
                                                                                                       , .CertifiedBySigning = Me.DocumentEmail.LatestVersion.CertifiedBySigning _
                                                                                                       , .ConvertToBlackAndWhite = Me.DocumentEmail(False).ShowIconInGreyTone}, Me.DocumentEmail.LatestVersion)
                End If
                If Me.ComposePdfOutputItem IsNot Nothing Then
                    If Me.IsShortcut = False Then
                        res = My.Resources.ComposedPdf_24x24
                    Else
                        res = Fundamentals.Model.Icon.Icon.CreateShortcutImage(My.Resources.ComposedPdf_24x24, My.Resources.shortcut_8x8, False)
                    End If
                End If
                If res Is Nothing Then
                    res = Images.GetBitmap(Fundamentals.Enums.Images.Empty, ImageResolution.IR_24x24)
                End If
                ' The overlay here uses the same attachment image as the 16x16 version.
                If Me.DocumentEmail IsNot Nothing AndAlso Me.DocumentEmail.LatestVersion IsNot Nothing AndAlso Me.DocumentEmail(False).HasAttachment = True Then
                    res = Fundamentals.Model.Icon.Icon.CombineTwoImages(res, My.Resources.Element_Attach_16x16, False)
                End If
                Return res
            End Get
        End Property

        Private _ErrorText As String
        ''' <summary>
        ''' Reading never yields Nothing: a Nothing value stored through the setter is replaced by
        ''' an empty string on the next read.
        ''' </summary>
        Public Property ErrorText As String
            Get
                If _ErrorText Is Nothing Then
                    _ErrorText = String.Empty
                End If
                Return Me._ErrorText
            End Get
            Set(ByVal value As String)
                Me._ErrorText = value
            End Set
        End Property

        ''' <summary>
        ''' Text for the item's problems: empty once archived, otherwise ErrorText if set, otherwise
        ''' one line per stored import result.
        ''' </summary>
        Public ReadOnly Property FullErrorText As String
            Get
                Dim res As String
                ' Archived items report no error text even if ErrorText or import results are
                ' still stored.
                If Me.State = ArchivingDlg.DocumentEmailState.Archived Then
                    res = String.Empty
                Else
                    If String.IsNullOrEmpty(Me.ErrorText) = False Then
                        res = Me.ErrorText
                    Else
                        Dim str = String.Empty
                        ' The getter of ImportEmailResult creates an empty list when none is
                        ' stored, so the Nothing test always passes and an empty list yields an
                        ' empty string.
                        If Me.ImportEmailResult IsNot Nothing AndAlso Me.ImportEmailResult.Count > 0 Then
                            For Each importResultItem In Me.ImportEmailResult
                                ' A line break is added before every entry except the first; for
                                ' example, two results give two label lines separated by one
                                ' Environment.NewLine.
                                If String.IsNullOrEmpty(str) = False Then
                                    str = str & Environment.NewLine
                                End If
                                ' Email results and attachment results use different labels, both
                                ' filled with the object's name and its result message.
                                If importResultItem.ObjectType = ImportResultItem.OutlookObjectType.Email Then
                                    str += Label.GetLabel("@General_UnableImportEmailX", {importResultItem.ObjectName, importResultItem.ImportResultMessage})
                                Else
                                    str += Label.GetLabel("@Outlook_UnableImportAttachment", {importResultItem.ObjectName, importResultItem.ImportResultMessage})
                                End If
                            Next
                        End If
                        res = str
                    End If

                End If
                Return res
            End Get
        End Property

        ''' <summary>
        ''' Subject and Sender return an empty string rather than Nothing when there is no email or
        ''' its value is missing, so callers only need IsNullOrEmpty.
        ''' </summary>
        Private ReadOnly Property Subject As String
            Get
                Dim res As String = Nothing
                If Me.DocumentEmail IsNot Nothing AndAlso Me.DocumentEmail.Email IsNot Nothing Then
                    res = Me.DocumentEmail.Email.Subject
                End If
                If res Is Nothing Then
                    res = String.Empty
                End If
                Return res
            End Get
        End Property

        Private ReadOnly Property Sender As String
            Get
                Dim res As String = Nothing
                If Me.DocumentEmail IsNot Nothing AndAlso Me.DocumentEmail.Email IsNot Nothing Then
                    res = Me.DocumentEmail.Email.SenderName
                End If
                If res Is Nothing Then
                    res = String.Empty
                End If
                Return res
            End Get
        End Property
        ''' <summary>
        ''' Builds the progress text from State around MailDisplayText, which is called here with
        ''' its default, so its first letter is never lowercased for this text.
        ''' </summary>
        Public ReadOnly Property DisplayText As String
            Get
                Dim res As String
                Select Case Me.State
                    Case ArchivingDlg.DocumentEmailState.InProgress
                        If String.IsNullOrEmpty(Me.ArchivingAction) = True Then
                            res = Label.GetLabel("@General_Processing") & " " & Me.MailDisplayText
                        Else
                            ' A set ArchivingAction replaces the processing label, giving text of
                            ' the form "action, mail text".
                            res = Me.ArchivingAction & ", " & Me.MailDisplayText
                        End If
                    Case ArchivingDlg.DocumentEmailState.NotStarted
                        res = MailDisplayText
                    ' Archived, Failed and FinishedWithWarnings, and any other state, all get the
                    ' finished label before the mail text.
                    Case Else
                        res = Label.GetLabel("@General_Finished") & " " & Me.MailDisplayText
                End Select

                If res Is Nothing Then
                    res = String.Empty
                End If

                Return res
            End Get
        End Property

        ''' <summary>
        ''' For an email, picks the most specific label available: subject and sender, sender only,
        ''' subject only, or a generic email label; a composed PDF uses its title, and an item with
        ''' neither source returns an empty string.
        ''' </summary>
        Public ReadOnly Property MailDisplayText(Optional fixFirstLetter As Boolean = False) As String
            Get
                Dim res As String = String.Empty
                If Me.DocumentEmail IsNot Nothing Then

                    If String.IsNullOrEmpty(Me.Subject) = False AndAlso String.IsNullOrEmpty(Me.Sender) = False Then
                        res = Label.GetLabel("@Outlook_EmailXFromY", {Me.Subject, Me.Sender})
                    Else
                        If String.IsNullOrEmpty(Me.Sender) = False Then
                            res = Label.GetLabel("@Outlook_EmailFromX", {Me.Sender})
                        Else
                            If String.IsNullOrEmpty(Me.Subject) = False Then
                                res = Label.GetLabel("@Outlook_EmailX", {Me.Subject})
                            Else
                                res = Label.GetLabel("@addressbook_email")
                            End If

                        End If
                    End If
                    ' Lowercases only the first character, and only when asked, past NotStarted
                    ' and for text of at least two characters; for example "Email X" becomes
                    ' "email X".
                    If fixFirstLetter = True AndAlso Me.State <> ArchivingDlg.DocumentEmailState.NotStarted AndAlso String.IsNullOrEmpty(res) = False AndAlso res.Length > 1 Then
                        Dim firstLetter As Char
                        firstLetter = Char.ToLower(res(0))
                        res = res.Remove(0, 1)
                        res = res.Insert(0, firstLetter)
                    End If
                Else
                    ' Composed PDF text is never lowercased, because the fixFirstLetter step only
                    ' runs in the email branch.
                    If Me.ComposePdfOutputItem IsNot Nothing Then
                        res = Label.GetLabel("@Outlook_ComposedPDF", {Me.ComposePdfOutputItem.Title})
                    End If
                End If
                Return res
            End Get
        End Property

        ''' <summary>
        ''' The email's import location wins when an email is set; the composed PDF's location is
        ''' used only when there is no email.
        ''' </summary>
        Public ReadOnly Property CurrentImportLocation As Nodes.NodeBase
            Get
                Dim res As Nodes.NodeBase
                If Me.DocumentEmail IsNot Nothing Then
                    res = Me.DocumentEmail.CurrentImportLocation
                Else
                    If Me.ComposePdfOutputItem IsNot Nothing Then
                        res = Me.ComposePdfOutputItem.CurrentImportLocation
                    Else
                        res = Nothing
                    End If
                End If
                Return res
            End Get
        End Property

        ''' <summary>
        ''' Returns an empty string instead of Nothing when there is no location or it has no name.
        ''' </summary>
        Public ReadOnly Property CurrentImportLocationName As String
            Get
                Dim res As String = Nothing
                If Me.CurrentImportLocation IsNot Nothing Then
                    res = Me.CurrentImportLocation.Name
                End If
                If res Is Nothing Then
                    res = String.Empty
                End If
                Return res
            End Get
        End Property

        Private _ImportEmailResult As List(Of ImportResultItem)
        ''' <summary>
        ''' Created on first read when nothing is stored, so readers never see Nothing; setting
        ''' Nothing only makes the next read create a fresh empty list.
        ''' </summary>
        Public Property ImportEmailResult As List(Of ImportResultItem)
            Get
                If Me._ImportEmailResult Is Nothing Then
                    Me._ImportEmailResult = New List(Of ImportResultItem)
                End If
                Return Me._ImportEmailResult
            End Get
            Set(ByVal Value As List(Of ImportResultItem))
                Me._ImportEmailResult = Value
            End Set
        End Property

        ''' <summary>
        ''' Only affects the images: DocumentEmailImage passes it to the document icon builder and
        ''' adds the shortcut badge to the composed PDF icon.
        ''' </summary>
        Public Property IsShortcut As Boolean = False
    End Class

End Namespace
