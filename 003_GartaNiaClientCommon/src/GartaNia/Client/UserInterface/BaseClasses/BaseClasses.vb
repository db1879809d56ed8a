' Base forms and controls of the client that no file of the sources holds, written from their
' callers (the import wizards here, the edit fields of 008): only the members they use.

Namespace Global.GartaNia.Client.UserInterface.BaseClasses
    ''' <summary>
    ''' Base of the client's plain dialogs. ShowWindow and SetForegroundWindow act on the window of
    ''' the program with the given handle as the Windows calls of the same name do (1 shows it
    ''' normally, 3 maximized, 6 minimized), without leaving managed code.
    ''' </summary>
    Public Class SimpleFormBase
        Inherits System.Windows.Forms.Form

        Public Shared Function ShowWindow(hWnd As Integer, nCmdShow As Integer) As Boolean
            Dim form As System.Windows.Forms.Form = TryCast(System.Windows.Forms.Control.FromHandle(New IntPtr(hWnd)), System.Windows.Forms.Form)
            If form Is Nothing Then Return False
            Dim wasVisible As Boolean = form.Visible
            Select Case nCmdShow
                Case 0 : form.Hide()
                Case 3 : form.WindowState = System.Windows.Forms.FormWindowState.Maximized : form.Show()
                Case 2, 6 : form.WindowState = System.Windows.Forms.FormWindowState.Minimized
                Case Else : form.WindowState = System.Windows.Forms.FormWindowState.Normal : form.Show()
            End Select
            Return wasVisible
        End Function

        Public Shared Function SetForegroundWindow(hWnd As Integer) As Boolean
            Dim form As System.Windows.Forms.Form = TryCast(System.Windows.Forms.Control.FromHandle(New IntPtr(hWnd)), System.Windows.Forms.Form)
            If form Is Nothing Then Return False
            form.BringToFront()
            form.Activate()
            Return True
        End Function
    End Class

    ''' <summary>
    ''' Base of the forms the Office add-in opens over a Word, Excel or Outlook window.
    ''' </summary>
    Public Class GartaNiaBaseOfficeForm
        Inherits SimpleFormBase

        ''' <summary>The provider of the running program.</summary>
        Protected ReadOnly Property Provider As Global.GartaNia.Fundamentals.Model.Provider
            Get
                Return Global.GartaNia.Client.Common.MyApplication.Provider
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Base of the controls that edit one GartaNia object inside a DocumentBaseHost (or a tab):
    ''' the object (ObjectData, bound through BindingSource), read-only state, validation, saving
    ''' and the events the edit fields handle. Key names the open document so it is opened once.
    ''' </summary>
    Partial Public Class GartaNiaObjectDocumentBase
        Inherits DocumentBase

        Public Class SaveObjectEventArgs
            Inherits EventArgs
            ''' <summary>Set by the handler that saved the object.</summary>
            Public Property ObjectSaved As Boolean
        End Class

        Public Event LabelRender()
        Public Event DataBindControls()
        Public Event BeforeClosing()
        Public Event SaveObject(sender As Object, e As SaveObjectEventArgs)
        Public Event FormLoadComplete As EventHandler

        Private _LabelsRendered As Boolean
        Private _ErrorProvider As System.Windows.Forms.ErrorProvider

        Public Property Key As String = String.Empty
        Public Overridable Property IsReadOnly As Boolean
        Public Property ObjectData As Object
        Public Property FocusOnLoad As Boolean = True
        Public Property ReloadOnCancel As Boolean
        Public Property IsValidated As Boolean = True
        Public Property IsModified As Boolean
        Public ReadOnly Property BindingSource As New System.Windows.Forms.BindingSource()

        Protected Overridable Function ObjectIsInDatabase() As Boolean
            Return False
        End Function

        Protected Overridable ReadOnly Property TopPanelTitle As String
            Get
                Return Text
            End Get
        End Property

        Protected Overridable ReadOnly Property TopPanelSubTitle As String
            Get
                Return String.Empty
            End Get
        End Property

        Protected Overridable ReadOnly Property TopPanelImage As System.Drawing.Bitmap
            Get
                Return Nothing
            End Get
        End Property

        Protected Overridable ReadOnly Property TabItemText As String
            Get
                Return TopPanelTitle
            End Get
        End Property

        Protected Overridable ReadOnly Property TabItemImage As System.Drawing.Bitmap
            Get
                Return TopPanelImage
            End Get
        End Property

        ''' <summary>The title the host window shows: the tab text of the edited object.</summary>
        Public ReadOnly Property Title As String
            Get
                Return TabItemText
            End Get
        End Property

        Protected ReadOnly Property DocumentBaseErrorProvider As System.Windows.Forms.ErrorProvider
            Get
                If _ErrorProvider Is Nothing Then
                    _ErrorProvider = New System.Windows.Forms.ErrorProvider() With {.ContainerControl = Me}
                    ' Its icons show right of the boxes (which fill the form's width): the form keeps room for them there.
                    Padding = New System.Windows.Forms.Padding(Padding.Left, Padding.Top, Math.Max(Padding.Right, _ErrorProvider.Icon.Width + 4), Padding.Bottom)
                End If
                Return _ErrorProvider
            End Get
        End Property

        ''' <summary>Tells the user that the name is taken (with details when given).</summary>
        Protected Sub MessageBoxShowThisNameAlreadyExists(isCritical As Boolean, details As String)
            Dim text As String = Global.GartaNia.Client.Label.GetLabel("@General_AnItemWithThatNameAlreadyExist")
            If Not String.IsNullOrEmpty(details) Then text &= Environment.NewLine & details
            Global.GartaNia.Client.Common.MyApplication.MsgBox(text, If(isCritical, MsgBoxStyle.Critical, MsgBoxStyle.Exclamation), Global.GartaNia.Client.Label.GetLabel("@General_GartaNia"), FindForm())
        End Sub

        Protected Overrides Sub OnLoad(e As EventArgs)
            If Not _LabelsRendered Then
                _LabelsRendered = True
                RaiseEvent LabelRender()
                RaiseEvent DataBindControls()
            End If
            MyBase.OnLoad(e)
        End Sub

        ''' <summary>Raises SaveObject; True when a handler saved the object (ObjectSaved).</summary>
        Public Overridable Function ValidateAndSave() As Boolean
            Dim args As New SaveObjectEventArgs()
            RaiseEvent SaveObject(Me, args)
            If Not args.ObjectSaved Then Return False
            AfterSaveSuccess()
            Return True
        End Function

        Protected Overridable Sub AfterSaveSuccess()
            IsModified = False
        End Sub

        ''' <summary>Saves and, when that succeeds, closes the host with OK.</summary>
        Public Sub SaveAndClose()
            If ValidateAndSave() Then
                Close(System.Windows.Forms.DialogResult.OK)
            End If
        End Sub

        Public Sub Close()
            Close(System.Windows.Forms.DialogResult.Cancel)
        End Sub

        Public Sub Close(result As System.Windows.Forms.DialogResult)
            RaiseEvent BeforeClosing()
            Dim host As System.Windows.Forms.Form = FindForm()
            If host IsNot Nothing Then
                host.DialogResult = result
                If Not host.Modal Then host.Close()
            End If
        End Sub

        Public Sub SetFocusOnFirstControl()
            If FocusOnLoad Then SelectNextControl(Nothing, True, True, True, True)
        End Sub

        Public Sub RaiseFormLoadComplete()
            RaiseEvent FormLoadComplete(Me, EventArgs.Empty)
        End Sub

        ''' <summary>
        ''' Asks whether unsaved changes of itemName are saved: Yes saves, No drops them, Cancel
        ''' keeps the window open.
        ''' </summary>
        Public Shared Function GetAction(itemName As String, message As String, owner As System.Windows.Forms.IWin32Window) As System.Windows.Forms.DialogResult
            If String.IsNullOrEmpty(message) Then
                message = Global.GartaNia.Client.Label.GetLabel("@General_SaveChangesTo", itemName)
            End If
            Return System.Windows.Forms.MessageBox.Show(owner, message, Global.GartaNia.Client.Label.GetLabel("@General_GartaNia"), System.Windows.Forms.MessageBoxButtons.YesNoCancel, System.Windows.Forms.MessageBoxIcon.Question)
        End Function
    End Class

    ''' <summary>
    ''' The modal window that hosts one GartaNiaObjectDocumentBase. GUID is the key of the opened
    ''' object; the window takes the control's size and closes with the result the control sets.
    ''' </summary>
    Public Class DocumentBaseHost
        Inherits System.Windows.Forms.Form

        Private _InnerControl As GartaNiaObjectDocumentBase

        Public Sub New()
            ShowIcon = False
            ShowInTaskbar = False
            StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
            KeyPreview = True
        End Sub

        Public Property GUID As String

        Public Property InnerControl As GartaNiaObjectDocumentBase
            Get
                Return _InnerControl
            End Get
            Set(value As GartaNiaObjectDocumentBase)
                If _InnerControl IsNot Nothing Then Controls.Remove(_InnerControl)
                _InnerControl = value
                If value IsNot Nothing Then
                    ClientSize = New System.Drawing.Size(Math.Max(value.Width, 400), Math.Max(value.Height, 300))
                    value.Dock = System.Windows.Forms.DockStyle.Fill
                    Controls.Add(value)
                End If
            End Set
        End Property

        Protected Overrides Sub OnShown(e As EventArgs)
            MyBase.OnShown(e)
            If _InnerControl IsNot Nothing Then
                _InnerControl.SetFocusOnFirstControl()
                _InnerControl.RaiseFormLoadComplete()
            End If
        End Sub

        Protected Overrides Sub OnKeyDown(e As System.Windows.Forms.KeyEventArgs)
            If e.KeyCode = System.Windows.Forms.Keys.Escape Then
                If _InnerControl IsNot Nothing Then _InnerControl.Close() Else Close()
                e.Handled = True
            End If
            MyBase.OnKeyDown(e)
        End Sub
    End Class
End Namespace
