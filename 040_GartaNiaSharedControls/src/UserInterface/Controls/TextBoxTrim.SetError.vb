Namespace UserInterface.Controls
    Partial Public Class TextBoxTrim

        ''' <summary>Shows value as the error of ErrorProviderControl, as TextBoxTrimX does.</summary>
        Public Sub SetError(ByVal value As String) Implements Fundamentals.Interfaces.IErrorProvider.SetError
            ErrorProvider.SetError(ErrorProviderControl, value)
        End Sub

    End Class
End Namespace
