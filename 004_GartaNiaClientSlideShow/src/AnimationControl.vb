''' <summary>
''' Shows slide images in a panel, either at once or through an AppearingImage overlay that animates
''' them in. With effects, the click handler moves from the panel to the overlay until the overlay's
''' AnimationDone fires. The animated bitmap then becomes the panel background, the overlay hides
''' and AnimationDone is raised again. Clicks on whichever surface is active come out as
''' CustomMouseClick. The layout is zoomed when the image is larger than the panel in either
''' dimension, and is chosen again on resize.
''' </summary>
Public Class AnimationControl

    Public Event AnimationDone()
    Public Event CustomMouseClick()

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        AddHandler SlideShowPanel.MouseClick, AddressOf Custom_MouseClick

    End Sub

    ''' <summary>
    ''' Without effects, the previous background bitmap is disposed first, so passing the same
    ''' bitmap twice disposes it before it is set again.
    ''' </summary>
    Public Sub ShowImage(bitmap As Drawing.Bitmap, useEffects As Boolean)

        If useEffects Then

            Me.AppearingImage.Visible = True
            Me.AppearingImage.AnimatedImage = bitmap
            Me.AppearingImage.Animate(50)
            ' Clicks go to the overlay while it covers the panel and are moved back in
            ' AnimationDone.
            RemoveHandler SlideShowPanel.MouseClick, AddressOf Custom_MouseClick
            AddHandler Me.AppearingImage.MouseClick, AddressOf Custom_MouseClick

        Else

            'Remove the old image if one exists
            If Me.SlideShowPanel.BackgroundImage IsNot Nothing Then

                Me.SlideShowPanel.BackgroundImage.Dispose()
                Me.SlideShowPanel.BackgroundImage = Nothing

            End If

            Me.SlideShowPanel.BackgroundImage = bitmap
            SetCorrectBackgroundImageLayout()
        End If

    End Sub
    Public Sub StopAnimation()

        Me.AppearingImage.StopAnimation()

    End Sub
    Private Sub AnimationControl1_AnimationDone() Handles AppearingImage.AnimationDone

        RemoveHandler Me.AppearingImage.MouseClick, AddressOf Custom_MouseClick
        AddHandler SlideShowPanel.MouseClick, AddressOf Custom_MouseClick

        'Remove the old image if one exists
        If Me.SlideShowPanel.BackgroundImage IsNot Nothing Then

            Me.SlideShowPanel.BackgroundImage.Dispose()
            Me.SlideShowPanel.BackgroundImage = Nothing

        End If

        ' The overlay's bitmap becomes the background, so a later swap disposes it.
        Me.SlideShowPanel.BackgroundImage = Me.AppearingImage.AnimatedImage
        SetCorrectBackgroundImageLayout()
        Me.AppearingImage.Visible = False
        RaiseEvent AnimationDone()

    End Sub

    Private Sub SetCorrectBackgroundImageLayout()

        ' For example, a 1920x1080 image in a 1280x1200 panel is too wide and is scaled down with
        ' Zoom, while an 800x600 image fits and is centered. BackgroundImage must already be set.
        If (Me.SlideShowPanel.BackgroundImage.Size.Height > Me.SlideShowPanel.Size.Height) OrElse (Me.SlideShowPanel.BackgroundImage.Size.Width > Me.SlideShowPanel.Size.Width) Then
            Me.SlideShowPanel.BackgroundImageLayout = ImageLayout.Zoom
        Else
            Me.SlideShowPanel.BackgroundImageLayout = ImageLayout.Center
        End If

    End Sub
    Private Sub Custom_MouseClick(sender As Object, e As System.Windows.Forms.MouseEventArgs)
        RaiseEvent CustomMouseClick()
    End Sub

    Private Sub SlideShowPanel_SizeChanged(sender As Object, e As EventArgs) Handles SlideShowPanel.SizeChanged

        ' A resize before any image is shown would otherwise fail on the missing background.
        If Me.SlideShowPanel.BackgroundImage IsNot Nothing Then
            SetCorrectBackgroundImageLayout()
        End If

    End Sub
End Class
