''' <summary>
''' Contract for objects that can show help, tracking a help-mode flag and keyword.
''' </summary>
Public Interface IIntermediate
#Region "Variables, Properties"
    Property IsHelpMode() As Boolean
    Property KeyWord() As String
#End Region

#Region "Functions, Subs"
    Sub ShowHelp()

#End Region

End Interface
