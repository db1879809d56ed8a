' Shows the signed-in user's name, primary email and a 72x72 profile picture in a settings panel,
' and opens the picture editor when the picture is clicked. The control fills itself on load, only
' outside the designer and once a shared provider exists. RefreshControl clears the cached
' thumbnail first, so reading ThumbImage_72x72 lazily reloads the picture and resizes it. Hovering
' the picture shows a tooltip and leaving it hides the tooltip.
Imports DevComponents.DotNetBar
Imports GartaNia.Fundamentals
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.ImageHelperFunctions
Imports GartaNia.Client.Common

Public Class BasicSettingsControl

#Region " Private and public properties"

    'This two variables solve Cache issue
    Private Property ThumbImageIsLoaded As Boolean
    Private _ThumbImage As Bitmap
    Public Property ThumbImage As Bitmap
        Get
            ' The loaded flag makes the lookup run once even when it returns no picture, so a user
            ' without one does not trigger a lookup on every read.
            If _ThumbImage Is Nothing AndAlso Not ThumbImageIsLoaded Then
                ThumbImageIsLoaded = True
                ' Only positive user ids are looked up; the administrator account (id -1) keeps no
                ' picture.
                If CType(MyApplication.Provider, Provider).UserId > 0 Then
                    _ThumbImage = LinkedPicture.GetThumbImage(CType(MyApplication.Provider, Provider), TableId.Users, CType(MyApplication.Provider, Provider).UserId)
                End If
            End If
            Return _ThumbImage
        End Get
        Set(ByVal value As Bitmap)
            _ThumbImage = value
            ' The resized copy is dropped so the next read rebuilds it from the new image.
            ThumbImage_72x72 = Nothing
            If _ThumbImage Is Nothing Then
                ' Clearing the flag lets the next read of ThumbImage load the picture again.
                _ThumbImageIsLoaded = False
            End If
        End Set
    End Property

    Private _ThumbImage_72x72 As Bitmap
    Public Property ThumbImage_72x72 As Bitmap
        Get
            ' The resized copy is built on first read, and only when a source image exists.
            If _ThumbImage_72x72 Is Nothing AndAlso ThumbImage IsNot Nothing Then
                _ThumbImage_72x72 = TryCast(ImageHelperFunctions.Image.ResizeImage(ThumbImage, New Size(72, 72)), Bitmap)
            End If
            Return _ThumbImage_72x72
        End Get
        Set(ByVal value As Bitmap)
            _ThumbImage_72x72 = value
        End Set
    End Property

    Public Const Delay As Integer = 500
    Public Const TooltipDuration As Integer = 5
    Protected WithEvents SuperToolTip As SuperTooltip
#End Region

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub BasicSettingsControl_Load(sender As Object, e As EventArgs) Handles Me.Load
        FillControls()
    End Sub

    Private Sub FillControls()
        If DesignMode Then Return
        If Model.Settings.SharedProvider Is Nothing Then
            Return
        End If
        RefreshControl()

        'Correct basic control width (essential)
        Dim Size = TextRenderer.MeasureText(UserNameLabel.Text, UserNameLabel.Font)
        ' Widens the control when the name does not fit with a 10-pixel margin. Example: Width
        ' 300, label Left 80, text 250: 250 >= 210, so W = 300 + (250 - 220) + 10 = 340, leaving
        ' 260 for the label.
        If Size.Width >= Width - UserNameLabel.Left - 10 Then
            Dim W As Integer = Width + (Size.Width - (Width - UserNameLabel.Left)) + 10
            MaximumSize = New Size(W, MaximumSize.Height)
            Width = W
        End If
    End Sub

    Public Sub RefreshControl()
        ' Resetting the thumbnail forces the picture to reload for the current user.
        ThumbImage = Nothing

        UserEmailLabel.Text = String.Empty

        ' User id -1 gets a fixed administrator name and no email.
        If CType(MyApplication.Provider, Provider).CurrentUser.UserId = -1 Then
            UserNameLabel.Text = "Gartania Administrator"
        Else
            UserNameLabel.Text = CType(MyApplication.Provider, Provider).CurrentUser.UserName
            If CType(MyApplication.Provider, Provider).CurrentUser.PrimaryEmailAddress IsNot Nothing Then
                UserEmailLabel.Text = CType(MyApplication.Provider, Provider).CurrentUser.PrimaryEmailAddress.Address
            End If
        End If

        ' Falls back to the built-in rounded placeholder when the user has no picture.
        If ThumbImage_72x72 IsNot Nothing Then
            UserPictureBox.Image = ThumbImage_72x72
        Else
            UserPictureBox.Image = My.Resources.UserForBasicSettingsRounded_72x72
        End If
    End Sub

    Private Sub UserPictureBox_Click(sender As Object, e As EventArgs) Handles UserPictureBox.Click
        ' Only real users (positive id) may edit their picture.
        If CType(MyApplication.Provider, Provider).CurrentUser.UserId <= 0 Then Return
        Dim Form As New EditCurrentUserPictureForm
        If My.Application.GartaNiaExplorer IsNot Nothing Then
            ' Hides the menu and pumps pending messages so it is gone before the modal dialog
            ' blocks the UI thread.
            My.Application.GartaNiaExplorer.HideBasicSettingsMenu()
            Application.DoEvents()
            Form.ShowDialog(My.Application.GartaNiaExplorer)
        Else
            Form.ShowDialog()
        End If
        Form.Dispose()
    End Sub

    Private Sub UserPictureBox_MouseHover(sender As Object, e As EventArgs) Handles UserPictureBox.MouseHover
        'show tooltip
        ShowToolTip()
    End Sub

    Private Sub UserPictureBox_MouseLeave(sender As Object, e As EventArgs) Handles UserPictureBox.MouseLeave
        'hide tooltip
        HideToolTip()
    End Sub

    ''' <summary>
    ''' Rebuilds the tooltip settings on every hover and shows the tooltip 5 pixels below and right
    ''' of the cursor.
    ''' </summary>
    Protected Overridable Sub ShowToolTip()
        If SuperToolTip Is Nothing Then
            SuperToolTip = New SuperTooltip
        End If
        SuperToolTip.DefaultFont = SegoeFont
        SuperToolTip.DefaultTooltipSettings = New SuperTooltipInfo
        SuperToolTip.DefaultTooltipSettings.BodyText = Label.GetLabel("@General_ClickPictureToEditProfileImage")
        SuperToolTip.DefaultTooltipSettings.FooterVisible = True

        SuperToolTip.PositionBelowControl = False
        SuperToolTip.SetSuperTooltip(Me, SuperToolTip.DefaultTooltipSettings)
        SuperToolTip.DelayTooltipHideDuration = 0
        SuperToolTip.TooltipDuration = TooltipDuration
        SuperToolTip.CheckTooltipPosition = False
        Dim p As New Point(Cursor.Position.X + 5, Cursor.Position.Y + 5)
        SuperToolTip.ShowTooltip(Me, p)
    End Sub

    Protected Sub HideToolTip()
        If SuperToolTip IsNot Nothing Then
            SuperToolTip.HideTooltip()
        End If
    End Sub

#Region " Dispose and destructors "

    Private Sub ClearMemory()
        DisposeToolTips()
    End Sub

    Private Sub DisposeToolTips()
        If SuperToolTip IsNot Nothing Then
            SuperToolTip.Dispose()
            SuperToolTip = Nothing
        End If
    End Sub

#End Region

End Class
