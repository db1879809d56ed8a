Namespace Fundamentals.Interfaces
Public Interface IErrorProvider

    ''' <summary>
    ''' Lets callers reach the screen's on-screen error indicator.
    ''' </summary>
    Property ErrorProvider() As System.Windows.Forms.ErrorProvider
End Interface
End Namespace
