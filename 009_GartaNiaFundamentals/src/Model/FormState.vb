' Records a form's size, window state, scale and position together with the screen resolution it
' was saved on, and round-trips those values through attributes of an XML element. The Id joins
' the stored screen width and height as "WIDTHxHEIGHT", the same format
' GetCurrentScreenResolutionId builds for the live screen, so a saved state can be matched against
' the current resolution. Live screen data comes only from a shared IScreenBoundsProvider, which
' every instance shares. It must be assigned through ScreenBoundsProvider before any
' current-screen method runs, or GetCurrentScreenBounds throws.
Imports System.Xml
Imports GartaNia.Fundamentals.Enums

Namespace Model
Public Class FormState
    Inherits GartaNiaObject

#Region "Members"

    ''' <summary>
    ''' Every numeric field starts at -1, and a state built with the constructor keeps that value
    ''' until it is assigned; FromXml also leaves the two location fields at -1 when their
    ''' attributes are absent.
    ''' </summary>
    Private _ScreenWidth As Integer = -1
    Private _ScreenHeight As Integer = -1
    Private _FormWidth As Integer = -1
    Private _FormHeight As Integer = -1
    ''' <summary>
    ''' Unlike the numeric fields, the window state defaults to a real value rather than -1.
    ''' </summary>
    Private _FormWindowState As FormWindowState = FormWindowState.Normal
    Private _FormScale As Integer = -1
    Private _FormLocation_X As Integer = -1
    Private _FormLocation_Y As Integer = -1

    ''' <summary>
    ''' The screen bounds provider used to resolve the current screen resolution.
    ''' Must be set by the application at startup before using any static screen-bounds methods.
    ''' </summary>
    Private Shared _ScreenBoundsProvider As IScreenBoundsProvider

#End Region

#Region "Constructor"

    Public Sub New()
        MyBase.New(Nothing)
    End Sub

#End Region

#Region "Properties"

    Public ReadOnly Property Id As String
        Get
            ' Computed on every read from the current ScreenWidth and ScreenHeight, so changing
            ' either changes the Id; for example 1920 and 1080 give "1920x1080", and an unassigned
            ' state gives "-1x-1".
            Return GetScreenResolutionId(ScreenWidth, ScreenHeight)
        End Get
    End Property

    Public Property ScreenWidth As Integer
        Get
            Return _ScreenWidth
        End Get
        Set(value As Integer)
            _ScreenWidth = value
        End Set
    End Property

    Public Property ScreenHeight As Integer
        Get
            Return _ScreenHeight
        End Get
        Set(value As Integer)
            _ScreenHeight = value
        End Set
    End Property

    Public Property FormWidth As Integer
        Get
            Return _FormWidth
        End Get
        Set(value As Integer)
            _FormWidth = value
        End Set
    End Property

    Public Property FormHeight As Integer
        Get
            Return _FormHeight
        End Get
        Set(value As Integer)
            _FormHeight = value
        End Set
    End Property

    Public Property FormWindowState As FormWindowState
        Get
            Return _FormWindowState
        End Get
        Set(value As FormWindowState)
            _FormWindowState = value
        End Set
    End Property

    Public Property FormScale As Integer
        Get
            Return _FormScale
        End Get
        Set(value As Integer)
            _FormScale = value
        End Set
    End Property

    Public Property FormLocation_X As Integer
        Get
            Return _FormLocation_X
        End Get
        Set(value As Integer)
            _FormLocation_X = value
        End Set
    End Property

    Public Property FormLocation_Y As Integer
        Get
            Return _FormLocation_Y
        End Get
        Set(value As Integer)
            _FormLocation_Y = value
        End Set
    End Property

#End Region

#Region "Methods"

#Region "Serialization"

    ''' <summary>
    ''' Adds this state's attributes to the element produced by the base class, writing every
    ''' property, including the location, on each call.
    ''' </summary>
    Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement
        Dim currentElement As XmlElement = MyBase.ToXml(parentElement)

        SetAttribute(currentElement, "screenWidth", ScreenWidth)
        SetAttribute(currentElement, "screenHeight", ScreenHeight)
        SetAttribute(currentElement, "formHeight", FormHeight)
        SetAttribute(currentElement, "formWidth", FormWidth)
        ' The enum is written as its integer value and FromXml converts it back with CType, so
        ' renumbering the enum members would change how existing saved elements load.
        SetAttribute(currentElement, "formWindowState", CInt(FormWindowState))
        SetAttribute(currentElement, "formScale", FormScale)
        SetAttribute(currentElement, "formLocation_X", FormLocation_X)
        SetAttribute(currentElement, "formLocation_Y", FormLocation_Y)

        Return currentElement
    End Function

    ''' <summary>
    ''' Only the two location attributes are checked for presence, so elements saved without them
    ''' still load with location -1; the other six attributes are read without a presence check.
    ''' </summary>
    Public Shared Function FromXml(currentElement As XmlElement) As FormState
        Dim newFormState As New FormState
        With newFormState
            .ScreenWidth = GetInteger(currentElement, "screenWidth")
            .ScreenHeight = GetInteger(currentElement, "screenHeight")
            .FormWidth = GetInteger(currentElement, "formWidth")
            .FormHeight = GetInteger(currentElement, "formHeight")
            .FormWindowState = CType(GetInteger(currentElement, "formWindowState"), FormWindowState)
            .FormScale = GetInteger(currentElement, "formScale")

            If currentElement.HasAttribute("formLocation_X") Then
                .FormLocation_X = GetInteger(currentElement, "formLocation_X")
            End If

            If currentElement.HasAttribute("formLocation_Y") Then
                .FormLocation_Y = GetInteger(currentElement, "formLocation_Y")
            End If
        End With

        Return newFormState
    End Function

#End Region

    ''' <summary>
    ''' Gets current screen resolution id.
    ''' </summary>
    ''' <returns>Screen resolution id.</returns>
    Public Shared Function GetCurrentScreenResolutionId() As String
        ' Throws InvalidOperationException when no provider has been configured, because
        ' GetCurrentScreenBounds does.
        Dim bounds As ScreenBounds = GetCurrentScreenBounds()
        Return GetScreenResolutionId(bounds.Width, bounds.Height)
    End Function

    ''' <summary>
    ''' Gets screen resolution id.
    ''' </summary>
    ''' <param name="screenWidth">Screen width.</param>
    ''' <param name="screenHeight">Screen height.</param>
    ''' <returns>Screen resolution id</returns>
    Public Shared Function GetScreenResolutionId(screenWidth As Integer, screenHeight As Integer) As String
        ' Integer text joined with a lowercase "x", for example width 1366 and height 768 give
        ' "1366x768"; the Id property and GetCurrentScreenResolutionId both go through here, so
        ' their formats stay identical.
        Return screenWidth.ToString & "x" & screenHeight.ToString
    End Function

    ''' <summary>
    ''' Gets current screen bounds.
    ''' </summary>
    ''' <returns>Screen bounds.</returns>
    Public Shared Function GetCurrentScreenBounds() As ScreenBounds
        Dim bounds As ScreenBounds

        ' No fallback bounds exist: without a provider this throws instead of returning a default.
        If _ScreenBoundsProvider IsNot Nothing Then
            bounds = _ScreenBoundsProvider.GetPrimaryScreenBounds()
        Else
            Throw New InvalidOperationException("No IScreenBoundsProvider is configured. Please set Model.FormState.ScreenBoundsProvider in your application startup.")
        End If

        Return bounds
    End Function

    ''' <summary>
    ''' Gets or sets the screen bounds provider used to resolve the current screen resolution.
    ''' This must be configured by the application at startup.
    ''' </summary>
    Public Shared Property ScreenBoundsProvider As IScreenBoundsProvider
        Get
            Return _ScreenBoundsProvider
        End Get
        Set(value As IScreenBoundsProvider)
            _ScreenBoundsProvider = value
        End Set
    End Property

#End Region

#Region "Nested Types"

    ''' <summary>
    ''' A value type holding a rectangle; callers of GetCurrentScreenBounds use only Width and
    ''' Height.
    ''' </summary>
    Public Structure ScreenBounds

        Public Sub New(x As Integer, y As Integer, width As Integer, height As Integer)
            Me.X = x
            Me.Y = y
            Me.Width = width
            Me.Height = height
        End Sub

        ''' <summary>
        ''' Places the origin at 0,0, so only the size is given.
        ''' </summary>
        Public Sub New(width As Integer, height As Integer)
            Me.New(0, 0, width, height)
        End Sub

        Public Property X As Integer
        Public Property Y As Integer
        Public Property Width As Integer
        Public Property Height As Integer

    End Structure

    ''' <summary>
    ''' Provides screen bounds information. Implement this interface in the consuming
    ''' application to supply screen resolution data without creating a dependency
    ''' on System.Windows.Forms in the Fundamentals library.
    ''' </summary>
    Public Interface IScreenBoundsProvider
        ''' <summary>
        ''' Gets the bounds of the primary screen.
        ''' </summary>
        ''' <returns>Screen bounds.</returns>
        Function GetPrimaryScreenBounds() As ScreenBounds
    End Interface

#End Region

End Class
End Namespace
