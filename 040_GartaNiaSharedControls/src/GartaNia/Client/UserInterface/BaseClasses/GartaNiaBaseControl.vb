Namespace Global.GartaNia.Client.UserInterface.BaseClasses
    ''' <summary>
    ''' Base of the client's user controls: a UserControl whose message boxes are owned by the
    ''' form that holds it.
    ''' </summary>
    Public Class GartaNiaBaseControl
        Inherits System.Windows.Forms.UserControl

        Protected Function MsgBox(prompt As String, Optional buttons As MsgBoxStyle = MsgBoxStyle.OkOnly, Optional title As String = Nothing) As MsgBoxResult
            Return Global.GartaNia.Client.Common.MyApplication.MsgBox(prompt, buttons, title, Global.GartaNia.Client.ControlsHelper.GetParentForm(Me), "")
        End Function

        ''' <summary>The client's standard font (Segoe UI 9 pt) for labels the controls set in code.</summary>
        Protected ReadOnly Property SegoeFont As System.Drawing.Font
            Get
                Return New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point)
            End Get
        End Property
    End Class
End Namespace

Namespace Global.GartaNia.Client
    ''' <summary>
    ''' Helpers for controls placed on the client's forms.
    ''' </summary>
    Partial Public NotInheritable Class ControlsHelper
        Private Sub New()
        End Sub

        ''' <summary>
        ''' The form that holds control, following parents where the control is not yet on a form;
        ''' Nothing when there is none.
        ''' </summary>
        Public Shared Function GetParentForm(control As System.Windows.Forms.Control) As System.Windows.Forms.Form
            Dim current As System.Windows.Forms.Control = control
            While current IsNot Nothing
                Dim form As System.Windows.Forms.Form = TryCast(current, System.Windows.Forms.Form)
                If form IsNot Nothing Then
                    Return form
                End If
                current = current.Parent
            End While
            Return Nothing
        End Function

    End Class
End Namespace
