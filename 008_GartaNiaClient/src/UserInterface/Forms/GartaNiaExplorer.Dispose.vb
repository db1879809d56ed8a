' Releases the form's designer components on disposal, detaches and hides entries of the
' user-settings submenu, and assigns segment images to the tab-related buttons. The three routines
' share no state beyond the form's controls and need no call order among themselves.
Namespace UserInterface.Forms
Partial Public Class GartaNiaExplorer
    Inherits GartaNia.Client.UserInterface.BaseClasses.FormBase
    Implements System.Windows.Forms.IMessageFilter, IHiddableForm, IHotKeysDefinable

    'Required by the Windows Form Designer

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The designer leaves components as Nothing when it creates none, and it is released only
        ' when disposing is True, not on the finalizer path.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' Base disposal runs on both paths, after this form's own components are released.
        MyBase.Dispose(disposing)
    End Sub

    ''' <summary>
    ''' Both separators are optional, so a caller can drop a menu entry together with the divider on
    ''' either side of it.
    ''' </summary>
    Private Sub RemoveUserMenuSubItem(ByVal item As DevComponents.DotNetBar.BaseItem, ByVal Optional separatorAbove As DevComponents.DotNetBar.BaseItem = Nothing, ByVal Optional separatorBelow As DevComponents.DotNetBar.BaseItem = Nothing)

        ' A Nothing item makes the whole call do nothing, so separators passed with it stay
        ' attached and visible.
        If item IsNot Nothing Then
            If ButtonUserBasicSettings IsNot Nothing AndAlso ButtonUserBasicSettings.SubItems IsNot Nothing Then
                ' Each removal first checks Contains, so an item that is already detached or was
                ' never added is simply skipped.
                If ButtonUserBasicSettings.SubItems.Contains(item) Then
                    ButtonUserBasicSettings.SubItems.Remove(item)
                End If
                If separatorAbove IsNot Nothing Then
                    If ButtonUserBasicSettings.SubItems.Contains(separatorAbove) Then
                        ButtonUserBasicSettings.SubItems.Remove(separatorAbove)
                    End If
                End If
                If separatorBelow IsNot Nothing Then
                    If ButtonUserBasicSettings.SubItems.Contains(separatorBelow) Then
                        ButtonUserBasicSettings.SubItems.Remove(separatorBelow)
                    End If
                End If
            End If
            ' Hiding happens even when the settings button or its SubItems is Nothing, so the
            ' entry disappears even though it could not be detached.
            item.Visible = False
            If separatorAbove IsNot Nothing Then
                separatorAbove.Visible = False
            End If
            If separatorBelow IsNot Nothing Then
                separatorBelow.Visible = False
            End If
        End If

    End Sub

    Private Sub SetImagesForButtonsRelatedToTabItems()
        ' One resolution value serves every button, so changing it here changes all eleven images.
        Dim resolution As GartaNia.Fundamentals.Enums.ImageResolution = GartaNia.Fundamentals.Enums.ImageResolution.x32

        OrganizationButtonItem.Image = GartaNia.Client.Images.GetBitmap(GartaNia.Fundamentals.Enums.Images.SegmentOrganization, resolution)
        AddressBookButtonItem.Image = GartaNia.Client.Images.GetBitmap(GartaNia.Fundamentals.Enums.Images.SegmentAddressBook, resolution)
        JournalButtonItem.Image = GartaNia.Client.Images.GetBitmap(GartaNia.Fundamentals.Enums.Images.SegmentJournal, resolution)
        SearchButtonItem.Image = GartaNia.Client.Images.GetBitmap(GartaNia.Fundamentals.Enums.Images.SegmentSearch, resolution)
        TaskButtonItem.Image = GartaNia.Client.Images.GetBitmap(GartaNia.Fundamentals.Enums.Images.SegmentTask, resolution)
        EPButtonItem.Image = GartaNia.Client.Images.GetBitmap(GartaNia.Fundamentals.Enums.Images.SegmentEP, resolution)
        AgendaButtonItem.Image = GartaNia.Client.Images.GetBitmap(GartaNia.Fundamentals.Enums.Images.SegmentAgenda, resolution)
        SigningButtonItem.Image = GartaNia.Client.Images.GetBitmap(GartaNia.Fundamentals.Enums.Images.SegmentSigning, resolution)
        OneDriveButtonItem.Image = GartaNia.Client.Images.GetBitmap(GartaNia.Fundamentals.Enums.Images.SegmentOneDrive, resolution)
        MailListButtonItem.Image = GartaNia.Client.Images.GetBitmap(GartaNia.Fundamentals.Enums.Images.SegmentMailList, resolution)
        DigitalPostButtonItem.Image = GartaNia.Client.Images.GetBitmap(GartaNia.Fundamentals.Enums.Images.SegmentDigitalPost, resolution)
    End Sub
End Class
End Namespace
