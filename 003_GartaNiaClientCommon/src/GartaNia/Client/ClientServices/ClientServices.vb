' Services the client hands to the model (the debug message sink of the web-service provider and
' the screen bounds of FormState) and small client helpers, written from their callers.

Namespace Global.GartaNia.Client.ClientServices
    ''' <summary>
    ''' The debug message sink of the web-service provider. The client sends each debug message to
    ''' the private message queue its label names (.\Private$\GartaNiaDebug, which the debug forms
    ''' open), in the queue's default XML form that the forms read back; while there is no such
    ''' queue, they go to the trace listeners, labelled.
    ''' </summary>
    Public Class MsmqDebugMessageProvider
        Implements Global.GartaNia.Fundamentals.Model.Providers.WebService.Provider.IDebugMessageProvider

        Public Sub Send(payload As String, Optional label As String = Nothing) Implements Global.GartaNia.Fundamentals.Model.Providers.WebService.Provider.IDebugMessageProvider.Send
            Dim path As String = ".\Private$\" & If(label, "GartaNiaDebug")
            If Global.System.Messaging.MessageQueue.Exists(path) Then
                Call New Global.System.Messaging.MessageQueue(path).Send(payload)
            Else
                Trace.WriteLine(payload, If(label, "GartaNia debug"))
            End If
        End Sub
    End Class

    ''' <summary>The bounds of the primary screen, as WinForms reports them.</summary>
    Public Class WinFormsScreenBoundsProvider
        Implements Global.GartaNia.Fundamentals.Model.FormState.IScreenBoundsProvider

        Public Function GetPrimaryScreenBounds() As Global.GartaNia.Fundamentals.Model.FormState.ScreenBounds Implements Global.GartaNia.Fundamentals.Model.FormState.IScreenBoundsProvider.GetPrimaryScreenBounds
            Dim bounds As System.Drawing.Rectangle = System.Windows.Forms.Screen.PrimaryScreen.Bounds
            Return New Global.GartaNia.Fundamentals.Model.FormState.ScreenBounds(bounds.X, bounds.Y, bounds.Width, bounds.Height)
        End Function
    End Class
End Namespace

Namespace Global.Gartania.StringHelperFunctionsFW
    ''' <summary>Text measures of the running Windows session.</summary>
    Public NotInheritable Class Text
        Private Sub New()
        End Sub

        Private Shared _IsBigFontUsed As Boolean?

        ''' <summary>True when the screen is set to more than 96 dots per inch (large fonts).</summary>
        Public Shared ReadOnly Property IsBigFontUsed As Boolean
            Get
                If Not _IsBigFontUsed.HasValue Then
                    Try
                        Using g As System.Drawing.Graphics = System.Drawing.Graphics.FromHwnd(IntPtr.Zero)
                            _IsBigFontUsed = g.DpiX > 96
                        End Using
                    Catch ex As Exception
                        _IsBigFontUsed = False
                    End Try
                End If
                Return _IsBigFontUsed.Value
            End Get
        End Property
    End Class
End Namespace
