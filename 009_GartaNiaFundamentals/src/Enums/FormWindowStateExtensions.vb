' Turns the stored window state into the form's and back (007 and 008 store the last window state
' in their preferences). Both enums number Normal, Minimized and Maximized alike.
Namespace Enums

    Public Module FormWindowStateExtensions

        <System.Runtime.CompilerServices.Extension>
        Public Function ToFormsState(state As Global.GartaNia.Fundamentals.Enums.FormWindowState) As System.Windows.Forms.FormWindowState
            Select Case state
                Case Global.GartaNia.Fundamentals.Enums.FormWindowState.Minimized : Return System.Windows.Forms.FormWindowState.Minimized
                Case Global.GartaNia.Fundamentals.Enums.FormWindowState.Maximized : Return System.Windows.Forms.FormWindowState.Maximized
                Case Else : Return System.Windows.Forms.FormWindowState.Normal
            End Select
        End Function

        <System.Runtime.CompilerServices.Extension>
        Public Function ToFundamentalsState(state As System.Windows.Forms.FormWindowState) As Global.GartaNia.Fundamentals.Enums.FormWindowState
            Select Case state
                Case System.Windows.Forms.FormWindowState.Minimized : Return Global.GartaNia.Fundamentals.Enums.FormWindowState.Minimized
                Case System.Windows.Forms.FormWindowState.Maximized : Return Global.GartaNia.Fundamentals.Enums.FormWindowState.Maximized
                Case Else : Return Global.GartaNia.Fundamentals.Enums.FormWindowState.Normal
            End Select
        End Function

    End Module

End Namespace
