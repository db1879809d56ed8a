' Stand-in for Microsoft.WindowsAPICodePack.Dialogs (the Windows task dialog of the Windows API Code
' Pack): a small WinForms dialog with the text, the standard icon and the custom buttons the callers
' add; Show returns the result a button's Click handler closes it with.
Imports System.Drawing
Imports System.Windows.Forms

Namespace Microsoft.WindowsAPICodePack.Dialogs

    Public Enum TaskDialogStandardIcon
        None = 0
        Information = 65533
    End Enum

    Public Enum TaskDialogResult
        None = 0
        Ok = 1
        Cancel = 2
        Close = 8
    End Enum

    ''' <summary>A button of a task dialog: the name and text it shows, and its Click.</summary>
    Public Class TaskDialogButton

        Public Sub New(ByVal name As String, ByVal text As String)
            Me.Name = name
            Me.Text = text
        End Sub

        Public Property Name As String
        Public Property Text As String
        Public Property [Default] As Boolean

        ''' <summary>The dialog the button was added to.</summary>
        Public Property HostingDialog As Object

        Public Event Click As EventHandler

        Friend Sub RaiseClick()
            RaiseEvent Click(Me, EventArgs.Empty)
        End Sub

    End Class

    Public Class TaskDialogControlCollection
        Inherits System.Collections.ObjectModel.Collection(Of TaskDialogButton)

        Private ReadOnly _Dialog As TaskDialog

        Friend Sub New(ByVal dialog As TaskDialog)
            _Dialog = dialog
        End Sub

        Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As TaskDialogButton)
            item.HostingDialog = _Dialog
            MyBase.InsertItem(index, item)
        End Sub

    End Class

    Public Class TaskDialog
        Implements IDisposable

        Private _Form As Form
        Private _Result As TaskDialogResult = TaskDialogResult.None

        Public Sub New()
            Controls = New TaskDialogControlCollection(Me)
        End Sub

        Public Property Icon As TaskDialogStandardIcon
        Public Property Caption As String = String.Empty
        Public Property Text As String = String.Empty
        Public Property Cancelable As Boolean
        Public Property OwnerWindowHandle As IntPtr
        Public ReadOnly Property Controls As TaskDialogControlCollection

        ''' <summary>
        ''' Shows the dialog modally. A button's Click handler ends it with Close(result); closing the
        ''' window (when cancelable) gives Cancel.
        ''' </summary>
        Public Function Show() As TaskDialogResult
            _Result = TaskDialogResult.None
            Using form As New Form()
                _Form = form
                form.Text = Caption
                form.FormBorderStyle = FormBorderStyle.FixedDialog
                form.MinimizeBox = False
                form.MaximizeBox = False
                form.ControlBox = Cancelable
                form.StartPosition = FormStartPosition.CenterScreen
                form.ShowInTaskbar = False
                form.AutoSize = True
                form.AutoSizeMode = AutoSizeMode.GrowAndShrink
                form.Padding = New Padding(12)

                Dim layout As New TableLayoutPanel With {.AutoSize = True, .ColumnCount = 2, .RowCount = 2, .Dock = DockStyle.Fill}
                If Icon = TaskDialogStandardIcon.Information Then
                    layout.Controls.Add(New PictureBox With {.Image = SystemIcons.Information.ToBitmap(), .SizeMode = PictureBoxSizeMode.AutoSize, .Margin = New Padding(0, 0, 12, 0)}, 0, 0)
                End If
                layout.Controls.Add(New Label With {.Text = Text, .AutoSize = True, .MaximumSize = New Size(420, 0)}, 1, 0)

                Dim buttons As New FlowLayoutPanel With {.AutoSize = True, .FlowDirection = FlowDirection.RightToLeft, .Dock = DockStyle.Fill, .Margin = New Padding(0, 12, 0, 0)}
                For Each b In Controls.Reverse()
                    Dim current = b
                    Dim button As New Button With {.Text = b.Text, .Name = b.Name, .AutoSize = True}
                    AddHandler button.Click, Sub() current.RaiseClick()
                    buttons.Controls.Add(button)
                    If b.Default Then form.AcceptButton = button
                Next
                layout.Controls.Add(buttons, 1, 1)
                form.Controls.Add(layout)

                If OwnerWindowHandle <> IntPtr.Zero Then
                    Dim owner = Control.FromHandle(OwnerWindowHandle)
                    form.ShowDialog(owner)
                Else
                    form.ShowDialog()
                End If
                _Form = Nothing
            End Using
            If _Result = TaskDialogResult.None Then _Result = TaskDialogResult.Cancel
            Return _Result
        End Function

        ''' <summary>Ends the shown dialog with the given result.</summary>
        Public Sub Close(ByVal closingResult As TaskDialogResult)
            _Result = closingResult
            If _Form IsNot Nothing Then _Form.Close()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            If _Form IsNot Nothing Then _Form.Dispose()
            _Form = Nothing
        End Sub

    End Class

End Namespace
