' Draws a completion mark straddling the top-right corner of a workflow activity designer, using
' one bitmap loaded once and shared by every instance.
Imports System.Workflow.ComponentModel.Design
Imports System.Drawing

Namespace Design
Friend Class CompletedGlyph
    Inherits DesignerGlyph
    ''' <summary>
    ''' Shared by all instances, so the transparency applied in OnPaint stays on the bitmap between
    ''' paints.
    ''' </summary>
    Private Shared ReadOnly completeImage As Bitmap = My.Resources.complete
    Public Sub New()
    End Sub


    Public Overrides Function GetBounds(ByVal designer As ActivityDesigner, ByVal activated As Boolean) As Rectangle
        Dim rectangle As Rectangle = Rectangle.Empty
        If completeImage IsNot Nothing Then
            Dim glyphSize As Size = WorkflowTheme.CurrentTheme.AmbientTheme.GlyphSize
            ' Centres the glyph on the designer's top-right corner: with Right 200, Top 50 and a
            ' 16x16 glyph, the location is (192, 42).
            rectangle.Location = New Point(CType((designer.Bounds.Right - (glyphSize.Width / 2)), Integer), CType((designer.Bounds.Top - (glyphSize.Height / 2)), Integer))
            rectangle.Size = glyphSize
        End If
        Return rectangle
    End Function

    Protected Overrides Sub OnPaint(ByVal graphics As Graphics, ByVal activated As Boolean, ByVal ambientTheme As AmbientTheme, ByVal designer As ActivityDesigner)
        Dim bmp As Bitmap
        bmp = completeImage
        bmp.MakeTransparent(Color.FromArgb(0, 255, 255))
        If (bmp IsNot Nothing) Then
            graphics.DrawImage(bmp, GetBounds(designer, activated), New Rectangle(Point.Empty, bmp.Size), GraphicsUnit.Pixel)
        End If
    End Sub

End Class
End Namespace
