''' <summary>
''' Holds integer constants for the controls, one public and five visible only inside this assembly,
''' giving widths, heights, a row cap and a delay.
''' </summary>
Public Class Constants
    Public Const DOTNETBAR_TOOLTIP_DELAY As Integer = 20

    Friend Const DATEPICKER_WITH_CHECKBOX_WIDTH As Integer = 110
    Friend Const DATEPICKER_WITHOUT_CHECKBOX_WIDTH As Integer = 80
    Friend Const SIMPLEGRID_MAX_NUMBER_ROWS As Integer = 10
    Friend Const STANDART_WIDTH As Integer = 250
    Friend Const STANDART_HEIGHT As Integer = 28
    Friend Const TAXONOMY_HEIGHT As Integer = 110
End Class
