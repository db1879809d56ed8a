' Hands out colors from a fixed palette in round-robin order through one lazily created shared
' instance, and derives readable text and border colors from a given color. GenerateColor and
' Reset share a single cursor into the palette, so every caller of Instance advances the same
' sequence. IsColorDark is the common test behind both GetTextColor and GetBorderColor.
Imports System.Drawing

Public Class ColorGenerator
	Private Shared _Instance As ColorGenerator

	Public Shared ReadOnly Property Instance() As ColorGenerator
		Get
			If _Instance Is Nothing Then
				_Instance = New ColorGenerator
			End If
			Return _Instance
		End Get
	End Property

	Private _Colors As List(Of Color)

	''' <summary>
	''' The palette is built on first access and holds 28 entries; LightGreen is listed twice, so it
	''' comes up twice in each cycle.
	''' </summary>
	Private ReadOnly Property Colors() As List(Of Color)
		Get
			If _Colors Is Nothing Then
				_Colors = New List(Of Color)
				_Colors.Add(Color.Yellow)
				_Colors.Add(Color.LightBlue)
				_Colors.Add(Color.LightGreen)
				_Colors.Add(Color.LightSalmon)
				_Colors.Add(Color.LightPink)
				_Colors.Add(Color.LightGray)
				_Colors.Add(Color.Purple)
				_Colors.Add(Color.LightSeaGreen)
				_Colors.Add(Color.LightCoral)
				_Colors.Add(Color.Blue)
				_Colors.Add(Color.OliveDrab)
				_Colors.Add(Color.Wheat)
				_Colors.Add(Color.LightSkyBlue)
				_Colors.Add(Color.Red)
				_Colors.Add(Color.LightGreen)
				_Colors.Add(Color.Lime)
				_Colors.Add(Color.Orange)
				_Colors.Add(Color.Cyan)
				_Colors.Add(Color.Fuchsia)
				_Colors.Add(Color.Green)
				_Colors.Add(Color.Pink)
				_Colors.Add(Color.Navy)
				_Colors.Add(Color.Olive)
				_Colors.Add(Color.Chocolate)
				_Colors.Add(Color.Salmon)
				_Colors.Add(Color.LightYellow)
				_Colors.Add(Color.Indigo)
				_Colors.Add(Color.Maroon)
			End If
			Return _Colors
		End Get
	End Property

	''' <summary>
	''' -1 means nothing has been handed out yet, so the first GenerateColor raises it to 0 and
	''' returns Yellow.
	''' </summary>
	Private _ColorIndex As Integer = -1
	Private Property ColorIndex() As Integer
		Get
			Return _ColorIndex
		End Get
		Set
			_ColorIndex = Value
		End Set
	End Property

	Private Sub New()
	End Sub

	Public Function GenerateColor() As Color
		ColorIndex += 1
		' After the last entry (index 27) the cursor wraps to 0, so the 29th call returns Yellow
		' again.
		If ColorIndex >= Colors.Count Then
			ColorIndex = 0
		End If
		Return Colors(ColorIndex)
	End Function

	Public Sub Reset()
		ColorIndex = -1
	End Sub

	Public Function GetColorByIndex(index As Integer) As Color
		' Any index of 28 or more falls back to the first palette color instead of throwing.
		If index >= Colors.Count Then
			index = 0
		End If
		Return Colors(index)
	End Function

	Public Function IsColorDark(color As Color) As Boolean
		' Darkness is 1 minus the weighted luma over 255. Navy (0,0,128) gives luma 14.6 and
		' darkness about 0.94, so it is dark. Yellow (255,255,0) gives luma 225.9 and darkness
		' about 0.11, so it is light.
		Dim a = 1 - (0.299 * color.R + 0.587 * color.G + 0.114 * color.B) / 255
		Return If(a < 0.5, False, True)
	End Function

	Public Function GetTextColor(backgroundColor As Color) As Color
		Return If(IsColorDark(backgroundColor), Color.White, Color.Black)
	End Function

	Public Function GetBorderColor(innerColor As Color) As Color
		' A dark color gets a border halfway toward white, and a light color gets one halfway
		' toward black, so the border stays visible against the fill.
		Dim percent As Single = 1.0
		If IsColorDark(innerColor) Then
			percent = 0.5
		Else
			percent = -0.5
		End If
		Return ChangeColorBrightness(innerColor, percent)
	End Function

	Public Shared Function ChangeColorBrightness(color As Color, correctionFactor As Single) As Color
		Dim red As Single = CSng(color.R)
		Dim g As Single = CSng(color.G)
		Dim b As Single = CSng(color.B)

		' A negative factor scales each channel by 1+factor, so -0.5 turns 200 into 100. A
		' positive factor moves each channel toward 255, so 100 with 0.5 gives 177.5, which CInt
		' rounds to 178. Alpha is always kept.
		If correctionFactor < 0F Then
			correctionFactor = 1F + correctionFactor
			red *= correctionFactor
			g *= correctionFactor
			b *= correctionFactor
		Else
			red = (255F - red) * correctionFactor + red
			g = (255F - g) * correctionFactor + g
			b = (255F - b) * correctionFactor + b
		End If

		Return Color.FromArgb(CInt(color.A), CInt(red), CInt(g), CInt(b))
	End Function


End Class
