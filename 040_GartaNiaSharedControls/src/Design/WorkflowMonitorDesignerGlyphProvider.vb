' Marks activities in the workflow designer as finished or running, based on the shared run-time
' activity status list. For each designer the provider builds a dotted path of activity names,
' leaving out listed container types, and compares it with each status entry's name. A matching
' entry yields a completed glyph when its status is Closed and an executing glyph otherwise.
' Option Compare Text makes both string comparisons case-insensitive.
Option Compare Text

Imports System.Workflow.ComponentModel.Design

Imports GartaNia.Fundamentals
Imports GartaNia.Workflow.ActivitiesV1
Imports System.Text

Imports System.Workflow.ComponentModel


Namespace Design
Class WorkflowMonitorDesignerGlyphProvider
    Implements System.Workflow.ComponentModel.Design.IDesignerGlyphProvider

    Private Shared Flag As Boolean = True

    ''' <summary>
    ''' Builds the path recursively up the parent chain. The root designer returns an empty string,
    ''' so its own name never appears. isParent is True only for ancestors, so the starting activity
    ''' is always named.
    ''' </summary>
    Private Shared Function GetFullName(activityDesigner As ActivityDesigner, Optional ByVal isParent As Boolean = False) As String
        If activityDesigner.ParentDesigner Is Nothing Then Return ""

        If isParent Then
            ' Ancestors of these types are left out of the path. SequenceActivity is matched by
            ' exact type name, so classes derived from it are still included.
            If TypeOf activityDesigner.Activity Is ExecuteSqlBranchActivity OrElse
           TypeOf activityDesigner.Activity Is ExecuteSqlActivity OrElse
           TypeOf activityDesigner.Activity Is WhileActivity OrElse
           TypeOf activityDesigner.Activity Is IfElseActivity OrElse
           TypeOf activityDesigner.Activity Is IfElseBranchActivity OrElse
           TypeOf activityDesigner.Activity Is System.Workflow.Activities.ParallelActivity OrElse
           activityDesigner.Activity.GetType().FullName = GetType(System.Workflow.Activities.SequenceActivity).FullName OrElse
           TypeOf activityDesigner.Activity Is System.Workflow.Activities.EventDrivenActivity OrElse
            TypeOf activityDesigner.Activity Is System.Workflow.Activities.ListenActivity Then
                Return GetFullName(activityDesigner.ParentDesigner, True)
            End If
        End If

        ' Example: Step1 inside a SequenceActivity inside the root gives "" & "." & "Step1",
        ' trimmed to Step1; under a non-skipped group Grp it becomes Grp.Step1.
        Return (GetFullName(activityDesigner.ParentDesigner, True) & "." & activityDesigner.Activity.Name).TrimStart(".")
    End Function

    Public Function GetGlyphs(ByVal activityDesigner As System.Workflow.ComponentModel.Design.ActivityDesigner) As System.Workflow.ComponentModel.Design.ActivityDesignerGlyphCollection Implements System.Workflow.ComponentModel.Design.IDesignerGlyphProvider.GetGlyphs

        Dim glyphs As New ActivityDesignerGlyphCollection


        activityDesignerSB.AppendLine()
        activityDesignerSB.AppendLine(GetFullName(activityDesigner))
        activityDesignerSB.AppendLine()

        Dim sb2 As New StringBuilder
        For Each activityStatus In DisplayEventItemList.GetInstance().ActivityStatusList.Values
            sb2.AppendLine(activityStatus.Name)


            ' The path is recomputed on each iteration, and an activity with no matching entry
            ' gets no glyph.
            If activityStatus.Name = GetFullName(activityDesigner) Then
                If activityStatus.Status = "Closed" Then
                    glyphs.Add(New CompletedGlyph())
                Else
                    glyphs.Add(New ExecutingGlyph())
                End If
            End If
        Next
        Return glyphs

    End Function

    Private activityDesignerSB As New StringBuilder
End Class

Friend Class ExecutingGlyph
    Inherits DesignerGlyph
    Public Sub New()
    End Sub


    Public Overrides Function GetBounds(ByVal designer As ActivityDesigner, ByVal activated As Boolean) As Rectangle
        Dim rectangle As Rectangle = Rectangle.Empty
        ' The resource bitmap is fetched only to check that it exists, and it is disposed at the
        ' end of the Using block. The bounds match CompletedGlyph's, centred on the designer's
        ' top-right corner.
        Using image As Bitmap = My.Resources.Executing
            If image IsNot Nothing Then
                Dim glyphSize As Size = WorkflowTheme.CurrentTheme.AmbientTheme.GlyphSize
                rectangle.Location = New Point(CType((designer.Bounds.Right - (glyphSize.Width / 2)), Integer), CType((designer.Bounds.Top - (glyphSize.Height / 2)), Integer))
                rectangle.Size = glyphSize
            End If
        End Using
        Return rectangle
    End Function

    Protected Overrides Sub OnPaint(ByVal graphics As Graphics, ByVal activated As Boolean, ByVal ambientTheme As AmbientTheme, ByVal designer As ActivityDesigner)
        Using bmp As Bitmap = My.Resources.Executing
            ' Pixels of colour (0, 255, 255) are drawn as transparent.
            bmp.MakeTransparent(Color.FromArgb(0, 255, 255))
            If (bmp IsNot Nothing) Then
                graphics.DrawImage(bmp, GetBounds(designer, activated), New Rectangle(Point.Empty, bmp.Size), GraphicsUnit.Pixel)
            End If
        End Using
    End Sub
End Class
End Namespace
