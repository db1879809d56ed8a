' The mouse events of the client's ribbon buttons, which the main window (008) handles
' (TaskAddGeneralButtonItem.MouseDown, the publishing buttons' MouseLeave).

Namespace Global.GartaNia.Client
    Partial Public Class GartaNiaRibbonButton

        ''' <summary>A mouse button is pressed over the button.</summary>
        Public Event MouseDown As System.Windows.Forms.MouseEventHandler
        ''' <summary>The mouse left the button.</summary>
        Public Event MouseLeave As EventHandler

        ''' <summary>The control that shows the button passes its mouse events on as the button's.</summary>
        Protected Overrides Function CreateView() As System.Windows.Forms.Control
            Dim view As System.Windows.Forms.Control = MyBase.CreateView()
            AddHandler view.MouseDown, Sub(sender As Object, e As System.Windows.Forms.MouseEventArgs) RaiseEvent MouseDown(Me, e)
            AddHandler view.MouseLeave, Sub(sender As Object, e As EventArgs) RaiseEvent MouseLeave(Me, e)
            Return view
        End Function
    End Class
End Namespace
