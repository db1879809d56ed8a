Namespace Fundamentals.Interfaces
Public Interface IErrorProvider

    ''' <summary>
    ''' Lets callers reach the screen's on-screen error indicator.
    ''' </summary>
    Property ErrorProvider() As System.Windows.Forms.ErrorProvider

    ''' <summary>Shows value as the error of ErrorProviderControl (empty clears it).</summary>
    Sub SetError(ByVal value As String)

    ''' <summary>Whether the field must be filled.</summary>
    Property IsMandatory() As Boolean

    ''' <summary>The field's name as the user reads it in error messages.</summary>
    Property UserFriendlyName() As String

    ''' <summary>The control the error indicator is shown beside.</summary>
    Property ErrorProviderControl() As System.Windows.Forms.Control
End Interface
End Namespace
