' Text trimming for the studio's owner-drawn grid cells (WorkflowSearchResultItem), written from
' its calls: the part of a text that fits a box when drawn word-wrapped.
Namespace Global.Gartania.StringHelperFunctionsFW

    Partial Public NotInheritable Class [String]

        Private Sub New()
        End Sub

        ''' <summary>
        ''' The longest start of text that fits width by height in font when drawn word-wrapped;
        ''' trimInfo gets the number of characters left out (0 when all of text fits).
        ''' </summary>
        Public Shared Function TrimPrompt(width As Integer, font As System.Drawing.Font, height As Integer, text As System.String, graphics As System.Drawing.Graphics, ByRef trimInfo As Integer) As System.String
            trimInfo = 0
            If System.String.IsNullOrEmpty(text) OrElse width <= 0 OrElse height <= 0 Then
                Return If(text, System.String.Empty)
            End If
            Dim flags As TextFormatFlags = TextFormatFlags.WordBreak Or TextFormatFlags.NoPrefix
            Dim fits = Function(length As Integer) TextRenderer.MeasureText(graphics, text.Substring(0, length), font, New System.Drawing.Size(width, Integer.MaxValue), flags).Height <= height
            If fits(text.Length) Then
                Return text
            End If
            Dim low As Integer = 0
            Dim high As Integer = text.Length
            While low < high
                Dim middle As Integer = (low + high + 1) \ 2
                If fits(middle) Then
                    low = middle
                Else
                    high = middle - 1
                End If
            End While
            trimInfo = text.Length - low
            Return text.Substring(0, low)
        End Function

    End Class

End Namespace
