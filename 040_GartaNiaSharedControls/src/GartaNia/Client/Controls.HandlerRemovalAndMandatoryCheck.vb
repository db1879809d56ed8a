' Helpers of the client's (008) forms, written from their callers there: GartaNiaExplorer.Closing.vb
' (handlers dropped when the main window closes) and SynonymEditField.vb (the word check).

Namespace Global.GartaNia.Client
    Partial Public NotInheritable Class ControlsHelper
        Private Shared ReadOnly _EventsProperty As System.Reflection.PropertyInfo =
            GetType(System.ComponentModel.Component).GetProperty("Events", System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.NonPublic)

        ''' <summary>
        ''' Takes every event handler off control and all controls inside it, so that nothing keeps
        ''' a closed window alive or calls into it.
        ''' </summary>
        Public Shared Sub RemoveAllHandlersFromControlAndSubControls(control As System.Windows.Forms.Control)
            If control Is Nothing Then Return
            For Each child As System.Windows.Forms.Control In control.Controls
                RemoveAllHandlersFromControlAndSubControls(child)
            Next
            Dim events As System.ComponentModel.EventHandlerList = TryCast(_EventsProperty.GetValue(control, Nothing), System.ComponentModel.EventHandlerList)
            If events IsNot Nothing Then events.Dispose()
        End Sub
    End Class
End Namespace

Namespace Global.GartaNia.Client.Controls
    Partial Public Class TextBoxTrim
        ''' <summary>
        ''' The mandatory check of the box (trimmed, error shown); with focusIfInvalid an empty
        ''' mandatory box also gets the focus.
        ''' </summary>
        Public Overloads Shared Function MandatoryValidatingTextBoxTrim(textBox As Global.GartaNia.SharedControls.UserInterface.Controls.TextBoxTrimX, focusIfInvalid As Boolean) As Boolean
            Dim valid As Boolean = Global.GartaNia.SharedControls.UserInterface.Controls.TextBoxTrimX.MandatoryValidatingTextBoxTrim(textBox)
            If Not valid AndAlso focusIfInvalid AndAlso textBox IsNot Nothing AndAlso textBox.CanFocus Then textBox.Focus()
            Return valid
        End Function
    End Class
End Namespace
