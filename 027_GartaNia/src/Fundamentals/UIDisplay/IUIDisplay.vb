' Declares a displayable item with an integer Id and a display name.
Namespace Fundamentals.UIDisplay
Public Interface IUiDisplay
#Region "Properties"

    Property Id As Integer
    Property DisplayName As String

#End Region
End Interface
End Namespace
