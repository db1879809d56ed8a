''' <summary>
''' Pairs a typed value with display text, and ToString returns that text. CompareByDisplay orders
''' items by a culture-sensitive comparison of Display. It puts a Nothing item before any real item
''' and treats two Nothing items as equal.
''' </summary>
Public Class ComboBoxItem(Of T)
    Public Sub New(ByVal value As T, ByVal display As String)
        Me.Value = value
        Me.Display = display
    End Sub

    Public Sub New()
    End Sub

    Public Property Value As T
    Public Property Display As String

    Public Overrides Function ToString() As String
        Return Me.Display
    End Function

    Public Shared Function CompareByDisplay(x As ComboBoxItem(Of T), y As ComboBoxItem(Of T)) As Integer
        If x Is Nothing Then
            If y Is Nothing Then
                Return 0
            Else
                Return -1
            End If
        Else
            If y Is Nothing Then
                Return 1
            Else
                Return x.Display.CompareTo(y.Display)
            End If
        End If
    End Function
End Class
