' The label and message box calls as the engine's own files call them (unqualified); they hand
' on to Label and MyApplication.
Partial Public Class Engine
    Private Shared Function GetLabel([alias] As String, ParamArray args() As String) As String
        Return Global.GartaNia.Fundamentals.Label.GetLabel([alias], args)
    End Function

    Private Shared Function MsgBox_OldStyle(prompt As Object, Optional buttons As MsgBoxStyle = MsgBoxStyle.OkOnly, Optional title As String = Nothing) As MsgBoxResult
        Return Global.GartaNia.Client.Common.MyApplication.MsgBox_OldStyle(prompt, buttons, title)
    End Function
End Class
