Imports System.Drawing
Imports System.Reflection
Imports System.Windows.Forms

''' <summary>
''' What a user does on the test's screen (Xvfb, 1280x900): mouse clicks and keys sent by xdotool to the
''' X display, where the program's own windows take them. A control or item is pressed only where a user
''' could press it: shown, enabled, inside the screen and not covered by another control of its window;
''' otherwise the press fails with what stands in the way.
''' </summary>
Public NotInheritable Class UserInput

    Public Shared ReadOnly ScreenArea As New Rectangle(0, 0, 1280, 900)
    Private Shared ReadOnly Flags As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public

    ''' <summary>Clicks a ribbon, bar or menu item: the control that shows it, or its entry in the open menu of the item it belongs to.</summary>
    Public Shared Sub Press(item As DevComponents.DotNetBar.BaseItem)
        Dim view = TryCast(GetType(DevComponents.DotNetBar.BaseItem).GetField("View", Flags).GetValue(item), Control)
        If view IsNot Nothing AndAlso Not view.IsDisposed AndAlso view.IsHandleCreated AndAlso ShownOnUi(view) Then
            Press(view)
            Return
        End If
        Dim menu = OpenMenuOf(item)
        If menu Is Nothing Then Throw New InvalidOperationException($"'{item.Name}' ({item.Text}) is not shown: neither its control nor an open menu holds it")
        Dim where = CType(menu.Invoke(New Func(Of Object)(Function()
                                                              ' The entry shows the item's text without its markup tags, as the library renders them.
                                                              Dim shown = Global.System.Text.RegularExpressions.Regex.Replace(item.Text, "</?(b|i|u|s|strike|font|a|div|span|p|br|expand|symbol)\b[^>]*>", "", Global.System.Text.RegularExpressions.RegexOptions.IgnoreCase)
                                                              Dim entry = EntryOf(menu.Items, shown)
                                                              If entry Is Nothing Then Throw New InvalidOperationException($"the open menu has no entry '{item.Text}'")
                                                              If Not entry.Enabled Then Throw New InvalidOperationException($"the menu entry '{item.Text}' is disabled")
                                                              Dim owner = entry.Owner
                                                              Return owner.PointToScreen(Center(entry.Bounds))
                                                          End Function)), Point)
        ClickAt(where)
    End Sub

    ''' <summary>Clicks the middle of control once a user can.</summary>
    Public Shared Sub Press(control As Control)
        ClickAt(PointOf(control, Nothing))
    End Sub

    ''' <summary>Clicks control at a point of its client area (a row of a grid, a node of a tree ...).</summary>
    Public Shared Sub ClickAt(control As Control, where As Point, Optional twice As Boolean = False)
        ClickAt(PointOf(control, where), twice)
    End Sub

    ''' <summary>Presses keys as xdotool names them ("Return", "ctrl+d", "Delete") in the window that has the focus.</summary>
    Public Shared Sub Keys(ParamArray keyNames As String())
        Xdotool("key --delay 60 " & String.Join(" ", keyNames))
    End Sub

    ''' <summary>Types text into the control that has the focus.</summary>
    Public Shared Sub Type(text As String)
        Xdotool("type --delay 30 -- " & Quote(text))
    End Sub

    ''' <summary>Clicks into control (a text box ...), selects its text and types text in its place.</summary>
    Public Shared Sub TypeInto(control As Control, text As String)
        Press(control)
        Keys("ctrl+a", "BackSpace")
        If text <> "" Then Type(text)
    End Sub

    ''' <summary>
    ''' Clicks the close button of a window's title bar: the test's screen runs no window manager, so the
    ''' test sends what a window manager sends on that click, WM_DELETE_WINDOW to the window's X window.
    ''' </summary>
    Public Shared Sub CloseWindow(window As Form)
        Dim title = CStr(window.Invoke(New Func(Of Object)(Function() window.Text)))
        Dim found As String
        Using search = Process.Start(New ProcessStartInfo("xdotool", $"search --onlyvisible --name ""^{title}$""") With {.UseShellExecute = False, .RedirectStandardOutput = True})
            found = search.StandardOutput.ReadToEnd().Split({ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries).First()
            search.WaitForExit()
        End Using
        Dim display = XOpenDisplay(IntPtr.Zero)
        Dim message As New XClientMessageEvent With {.Type = 33, .Window = New IntPtr(Long.Parse(found)), .Format = 32,
            .MessageType = XInternAtom(display, "WM_PROTOCOLS", False), .Data0 = XInternAtom(display, "WM_DELETE_WINDOW", False)}
        XSendEvent(display, message.Window, False, IntPtr.Zero, message)
        XCloseDisplay(display)
        Threading.Thread.Sleep(300)
    End Sub

    <Runtime.InteropServices.StructLayout(Runtime.InteropServices.LayoutKind.Sequential, Size:=192)>
    Private Structure XClientMessageEvent
        Public Type As Integer, Serial As IntPtr, SendEvent As Integer, Display As IntPtr, Window As IntPtr, MessageType As IntPtr, Format As Integer, Data0 As IntPtr
    End Structure

    Private Declare Function XOpenDisplay Lib "libX11.so.6" (name As IntPtr) As IntPtr
    Private Declare Ansi Function XInternAtom Lib "libX11.so.6" (display As IntPtr, name As String, onlyIfExists As Boolean) As IntPtr
    Private Declare Function XSendEvent Lib "libX11.so.6" (display As IntPtr, window As IntPtr, propagate As Boolean, mask As IntPtr, ByRef e As XClientMessageEvent) As Integer
    Private Declare Function XCloseDisplay Lib "libX11.so.6" (display As IntPtr) As Integer

    ''' <summary>The screen point of control (its middle, or where in its client area) after asserting that a user can click there.</summary>
    Friend Shared Function PointOf(control As Control, where As Point?) As Point
        Return CType(control.Invoke(New Func(Of Object)(Function()
                                                           If Not control.Visible Then Throw New InvalidOperationException($"'{control.Name}' ({control.Text}) is not visible")
                                                           If Not control.Enabled Then Throw New InvalidOperationException($"'{control.Name}' ({control.Text}) is disabled")
                                                           Dim p = control.PointToScreen(If(where, Center(control.ClientRectangle)))
                                                           If Not ScreenArea.Contains(p) Then Throw New InvalidOperationException($"'{control.Name}' ({control.Text}) lies off the screen at {p}")
                                                           Dim top = TopControlAt(control.TopLevelControl, p)
                                                           If top IsNot control AndAlso Not control.Contains(top) Then
                                                               Throw New InvalidOperationException($"'{control.Name}' ({control.Text}) is covered at {p} by '{top?.Name}' ({top?.GetType().Name} {top?.Text})")
                                                           End If
                                                           Return p
                                                       End Function)), Point)
    End Function

    ''' <summary>The visible control at a screen point that a click there reaches, front to back, clipped by each parent.</summary>
    Private Shared Function TopControlAt(parent As Control, p As Point) As Control
        If parent Is Nothing Then Return Nothing
        For Each child As Control In parent.Controls
            If Not child.Visible Then Continue For
            Dim local = parent.PointToClient(p)
            If parent.ClientRectangle.Contains(local) AndAlso child.Bounds.Contains(local) Then Return TopControlAt(child, p)
        Next
        Return parent
    End Function

    Private Shared Function ShownOnUi(view As Control) As Boolean
        Return CBool(view.Invoke(New Func(Of Object)(Function() view.Visible)))
    End Function

    ''' <summary>The open menu of the nearest pop-up item above item (the item's entry lies in it or in one of its open sub menus).</summary>
    Private Shared Function OpenMenuOf(item As DevComponents.DotNetBar.BaseItem) As ToolStripDropDown
        Dim owner = item.Parent
        While owner IsNot Nothing
            Dim field = GetType(DevComponents.DotNetBar.PopupItem).GetField("_menu", Flags)
            If TypeOf owner Is DevComponents.DotNetBar.PopupItem Then
                Dim menu = TryCast(field.GetValue(owner), ToolStripDropDown)
                If menu IsNot Nothing AndAlso Not menu.IsDisposed AndAlso CBool(menu.Invoke(New Func(Of Object)(Function() menu.Visible))) Then Return menu
            End If
            owner = owner.Parent
        End While
        Return Nothing
    End Function

    Private Shared Function EntryOf(items As ToolStripItemCollection, text As String) As ToolStripItem
        For Each entry As ToolStripItem In items
            If entry.Text = text AndAlso entry.Visible Then Return entry
            Dim menuItem = TryCast(entry, ToolStripMenuItem)
            If menuItem IsNot Nothing AndAlso menuItem.DropDown.Visible Then
                Dim inner = EntryOf(menuItem.DropDownItems, text)
                If inner IsNot Nothing Then Return inner
            End If
        Next
        Return Nothing
    End Function

    Private Shared Function Center(r As Rectangle) As Point
        Return New Point(r.X + r.Width \ 2, r.Y + r.Height \ 2)
    End Function

    Private Shared Sub ClickAt(p As Point, Optional twice As Boolean = False)
        SpaceClicks()
        Xdotool($"mousemove --sync {p.X} {p.Y} click {If(twice, "--repeat 2 --delay 80 ", "")}1")
    End Sub

    Private Shared lastClick As DateTime

    ''' <summary>
    ''' Lets a double-click's time pass since the last click (noted when clicked) before the next: the program
    ''' takes two clicks within it at the same point of their windows (two boxes of one size) for a double-click.
    ''' </summary>
    Friend Shared Sub SpaceClicks(Optional clicked As Boolean = False)
        If clicked Then
            lastClick = DateTime.Now
            Return
        End If
        Dim since = DateTime.Now - lastClick
        Dim interval = TimeSpan.FromMilliseconds(SystemInformation.DoubleClickTime + 100)
        If since < interval Then Threading.Thread.Sleep(interval - since)
    End Sub

    Private Shared Function Quote(text As String) As String
        Return "'" & text.Replace("'", "'\''") & "'"
    End Function

    Private Shared Sub Xdotool(arguments As String)
        Using run = Process.Start(New ProcessStartInfo("/bin/sh", "-c " & Quote("xdotool " & arguments)) With {.UseShellExecute = False})
            If Not run.WaitForExit(30000) OrElse run.ExitCode <> 0 Then Throw New InvalidOperationException("xdotool " & arguments & " failed")
        End Using
        If arguments.Contains(" click ") Then SpaceClicks(clicked:=True)
        WaitForInputTaken()
    End Sub

    ''' <summary>
    ''' Waits (up to a minute a round) until the program's UI thread has handled the input xdotool sent:
    ''' calls queued in turn on its front window have run, each after what the thread had read before it
    ''' (a moment left to it first, to read its display's events). Where the process shows no window of
    ''' its own, or the caller is that thread, nothing can be read and a short pause stays.
    ''' </summary>
    Friend Shared Sub WaitForInputTaken()
        For round = 1 To 3
            Threading.Thread.Sleep(50)
            Dim window As Form = Nothing
            Try
                window = Application.OpenForms.Cast(Of Form)().ToList().LastOrDefault(Function(f) Not f.IsDisposed AndAlso f.IsHandleCreated AndAlso f.Visible)
            Catch ex As InvalidOperationException
                Continue For ' the list changed while it was read: the next round reads it again
            End Try
            If window Is Nothing OrElse Not window.InvokeRequired Then
                ' No window, or the caller is its UI thread (a test that pumps the form itself): nothing to wait on.
                Threading.Thread.Sleep(300)
                Return
            End If
            Try
                window.BeginInvoke(New MethodInvoker(Sub()
                                                     End Sub)).AsyncWaitHandle.WaitOne(60000)
            Catch ex As Exception When TypeOf ex Is InvalidOperationException OrElse TypeOf ex Is ObjectDisposedException
                ' The window closed while it was asked: the next round asks the one in front then.
            End Try
        Next
    End Sub
End Class
