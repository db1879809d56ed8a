Imports System.ComponentModel
Imports System.Drawing.Imaging

''' <summary>
''' The overlay of the AnimationControl that fades a new image in over the panel behind it.
''' Animate starts at opacity 0 and raises Opacity by a step on every tick of the given interval;
''' at full opacity the animation stops and AnimationDone is raised. With Transparent set, the
''' control's background is transparent, so the old image of the panel shows through while the new
''' one appears.
''' </summary>
Public Class AppearingImage
    Inherits Control

    Public Event AnimationDone()

    ''' <summary>How much the opacity grows per tick: 20 ticks from 0 to 1.</summary>
    Private Const OpacityStep As Double = 0.05

    Private WithEvents AnimationTimer As New Timer
    Private _AnimatedImage As Image
    Private _Opacity As Double = 1.0R
    Private _Transparent As Boolean

    Public Sub New()
        SetStyle(ControlStyles.SupportsTransparentBackColor Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.UserPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw, True)
    End Sub

    ''' <summary>The image that is faded in.</summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property AnimatedImage As Image
        Get
            Return _AnimatedImage
        End Get
        Set(value As Image)
            _AnimatedImage = value
            Invalidate()
        End Set
    End Property

    ''' <summary>The opacity the image is drawn with, from 0 (invisible) to 1 (opaque).</summary>
    Public Property Opacity As Double
        Get
            Return _Opacity
        End Get
        Set(value As Double)
            _Opacity = Math.Max(0.0R, Math.Min(1.0R, value))
            Invalidate()
        End Set
    End Property

    ''' <summary>True: the background is transparent, so what lies behind shows through.</summary>
    Public Property Transparent As Boolean
        Get
            Return _Transparent
        End Get
        Set(value As Boolean)
            _Transparent = value
            If value Then Me.BackColor = Color.Transparent Else Me.BackColor = SystemColors.Control
        End Set
    End Property

    ''' <summary>True while an animation runs.</summary>
    <Browsable(False)>
    Public ReadOnly Property IsAnimating As Boolean
        Get
            Return AnimationTimer.Enabled
        End Get
    End Property

    ''' <summary>Fades AnimatedImage in from opacity 0, one step every interval milliseconds.</summary>
    Public Sub Animate(interval As Integer)
        AnimationTimer.Stop()
        Opacity = 0.0R
        AnimationTimer.Interval = Math.Max(1, interval)
        AnimationTimer.Start()
    End Sub

    ''' <summary>
    ''' Ends a running animation at once: the image is shown opaque and AnimationDone is raised.
    ''' Without a running animation nothing happens.
    ''' </summary>
    Public Sub StopAnimation()
        If Not AnimationTimer.Enabled Then Return
        FinishAnimation()
    End Sub

    Private Sub AnimationTimer_Tick(sender As Object, e As EventArgs) Handles AnimationTimer.Tick
        If _Opacity + OpacityStep >= 1.0R Then
            FinishAnimation()
        Else
            Opacity = _Opacity + OpacityStep
        End If
    End Sub

    Private Sub FinishAnimation()
        AnimationTimer.Stop()
        Opacity = 1.0R
        RaiseEvent AnimationDone()
    End Sub

    ''' <summary>
    ''' Draws the image as the panel shows its background: zoomed when it is larger than the
    ''' control in either dimension, else centred at its own size.
    ''' </summary>
    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        MyBase.OnPaint(e)
        If _AnimatedImage Is Nothing OrElse _Opacity <= 0.0R Then Return

        Dim bounds As Rectangle = GetImageBounds(_AnimatedImage.Size, Me.ClientSize)
        Using attributes As New ImageAttributes
            Dim matrix As New ColorMatrix With {.Matrix33 = CSng(_Opacity)}
            attributes.SetColorMatrix(matrix)
            e.Graphics.DrawImage(_AnimatedImage, bounds, 0, 0, _AnimatedImage.Width, _AnimatedImage.Height, GraphicsUnit.Pixel, attributes)
        End Using
    End Sub

    Private Shared Function GetImageBounds(imageSize As Size, clientSize As Size) As Rectangle
        Dim width As Integer = imageSize.Width
        Dim height As Integer = imageSize.Height
        If width > clientSize.Width OrElse height > clientSize.Height Then
            Dim ratio As Double = Math.Min(clientSize.Width / width, clientSize.Height / height)
            width = CInt(width * ratio)
            height = CInt(height * ratio)
        End If
        Return New Rectangle((clientSize.Width - width) \ 2, (clientSize.Height - height) \ 2, width, height)
    End Function

    Protected Overrides Sub Dispose(disposing As Boolean)
        If disposing Then AnimationTimer.Dispose()
        MyBase.Dispose(disposing)
    End Sub

End Class
