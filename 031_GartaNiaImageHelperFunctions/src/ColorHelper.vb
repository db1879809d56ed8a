Imports System.Drawing

Public Class ColorHelper

    ''' <summary>
    ''' Returns a darker color as the color provided as parameter
    ''' </summary>
    ''' <param name="colorIn">color to be darker</param>
    ''' <param name="percent">percent darker</param>
    ''' <returns></returns>
    Public Shared Function GetDarkColor(colorIn As Color, percent As Single, Optional opacity As Double = 1) As Color

        'check values
        If percent < 0 Then
            percent = 0
        ElseIf percent > 100 Then
            percent = 100
        End If

        ' get color
        Dim a As Integer = CInt(colorIn.A * opacity)
        ' Clamping percent to 0–100 keeps each channel inside 0–255. Example: R=200 at 25
        ' percent gives 200 − 50 = 150. CInt rounds halves to even.
        Dim r As Integer = colorIn.R - CInt(colorIn.R / 100 * percent)
        Dim g As Integer = colorIn.G - CInt(colorIn.G / 100 * percent)
        Dim b As Integer = colorIn.B - CInt(colorIn.B / 100 * percent)

        'return
        Return Color.FromArgb(a, r, g, b)
    End Function

End Class
