Namespace Global.GartaNia.Client.Controls
    ''' <summary>
    ''' The client forms' trimming text box: TextBoxTrimX (mandatory check, error provider) that
    ''' also trims its text, keeping the selection, when it loses focus if TrimTextAtLostFocus.
    ''' ProcessOnPressF12 is the form designer's setting, kept for the forms that read it.
    ''' </summary>
    Partial Public Class TextBoxTrim
        Inherits Global.GartaNia.SharedControls.UserInterface.Controls.TextBoxTrimX

        Public Property TrimTextAtLostFocus As Boolean
        Public Property ProcessOnPressF12 As Boolean = True

        Public Sub ClearErrorProvider()
            ErrorProvider.SetError(If(ErrorProviderControl, Me), String.Empty)
        End Sub

        Protected Overrides Sub OnLeave(e As EventArgs)
            If TrimTextAtLostFocus Then
                Global.GartaNia.SharedControls.UserInterface.Controls.TextBoxTrimX.TrimWithSaveSelection(Me)
            End If
            MyBase.OnLeave(e)
        End Sub
    End Class
End Namespace
