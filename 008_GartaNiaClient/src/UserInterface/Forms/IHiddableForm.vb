' Groups a CanClose check, a close-actions routine, and a settable flag saying whether those
' actions are needed.
Namespace UserInterface.Forms
Public Interface IHiddableForm
    Property NeedPerformCloseActions() As Boolean
    Function CanClose() As Boolean
    Sub PerformCloseActions()
End Interface
End Namespace
