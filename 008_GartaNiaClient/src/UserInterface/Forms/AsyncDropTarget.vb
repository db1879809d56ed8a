Imports System.Runtime.InteropServices
Imports System.Runtime.InteropServices.ComTypes

Namespace UserInterface.Forms
    ''' <summary>
    ''' Provides an async-capable OLE drop target for non-modal drag/drop operations.
    ''' </summary>
    ''' <remarks>
    ''' This implementation also supports the legacy (synchronous) OLE model, which is used by
    ''' Windows Explorer and Microsoft Outlook.
    ''' </remarks>
    <ComVisible(True)>
    <ClassInterface(ClassInterfaceType.None)>
    Public Class AsyncDropTarget
        Implements IDropTarget
        Implements IDisposable

        Private Const S_OK As Integer = 0
        Private Const S_FALSE As Integer = 1
        Private Const E_UNEXPECTED As Integer = &H8000FFFF
        Private Const E_FAIL As Integer = &H80004005
        Private Const E_INVALIDARG As Integer = &H80070057
        Private Const DRAGDROP_S_DROP As Integer = 0
        Private Const DRAGDROP_E_ALREADYREGISTERED As Integer = &H80040101
        Private Const DRAGDROP_E_INVALIDHWND As Integer = &H80040102
        ''' <summary>
        ''' These bits have the same values as DragDropEffects Copy, Move and Link, which is why the
        ''' two are converted with CType.
        ''' </summary>
        Private Const DROPEFFECT_NONE As UInteger = 0UI
        Private Const DROPEFFECT_COPY As UInteger = 1UI
        Private Const DROPEFFECT_MOVE As UInteger = 2UI
        Private Const DROPEFFECT_LINK As UInteger = 4UI

        Private _asyncCapability As IDataObjectAsyncCapability
        Private _isAsyncOperation As Boolean = False
        Private ReadOnly _control As Control
        Private _isOleInitialized As Boolean = False
        Private _isRegistered As Boolean = False
        Private _isDisposed As Boolean = False

        <DllImport("ole32.dll")> Private Shared Function RegisterDragDrop(hwnd As IntPtr, pDropTarget As IDropTarget) As Integer : End Function
        <DllImport("ole32.dll")> Private Shared Function RevokeDragDrop(hwnd As IntPtr) As Integer : End Function
        <DllImport("ole32.dll")> Private Shared Function OleInitialize(pvReserved As IntPtr) As Integer : End Function
        <DllImport("ole32.dll")> Private Shared Sub OleUninitialize() : End Sub
        <DllImport("user32.dll", CharSet:=CharSet.Unicode)>
        Private Shared Function RegisterClipboardFormat(lpszFormat As String) As UShort : End Function

        Private Shared ReadOnly _fmtFileGroupDescriptor As UShort = RegisterClipboardFormat("FileGroupDescriptor")
        Private Shared ReadOnly _fmtFileGroupDescriptorW As UShort = RegisterClipboardFormat("FileGroupDescriptorW")
        Private Shared ReadOnly _fmtShellIDList As UShort = RegisterClipboardFormat("Shell IDList Array")


        ''' <summary>
        ''' Events are raised on the thread OLE calls into, except OnDrop in async mode, which runs
        ''' on a thread-pool thread.
        ''' </summary>
        Public Event OnDragEnter As EventHandler(Of AsyncDragEventArgs)
        Public Event OnDragOver As EventHandler(Of AsyncDragEventArgs)
        Public Event OnDragLeave As EventHandler(Of EventArgs)
        Public Event OnDrop As EventHandler(Of AsyncDragEventArgs)

        ' Expose the registered control
        Public ReadOnly Property TargetControl As Control
            Get
                Return _control
            End Get
        End Property

        ''' <summary>
        ''' Construction registers at once, which forces the control's handle to be created.
        ''' </summary>
        Public Sub New(control As Control)
            _control = control
            ' Disposal of the control disposes this object. Losing the handle only revokes the
            ' registration, and the object stays usable.
            AddHandler _control.Disposed, AddressOf Control_Disposed
            AddHandler _control.HandleDestroyed, AddressOf Control_HandleDestroyed
            ' Automatically register after construction
            RegisterDropTarget()
        End Sub

        Private Sub Control_HandleDestroyed(sender As Object, e As EventArgs)
            UnregisterDropTarget()
        End Sub

        Private Sub Control_Disposed(sender As Object, e As EventArgs)
            Dispose()
        End Sub

        ''' <summary>
        ''' Registers as a drop target with the OLE drag-and-drop system.
        ''' </summary>
        ''' <returns>True if registration succeeded or was already registered.</returns>
        Public Function RegisterDropTarget() As Boolean
            If _isDisposed Then
                Throw New ObjectDisposedException("AsyncDropTarget")
            End If

            If _isRegistered Then Return True
            ' Reading Handle creates the window if it does not exist yet.
            If _control Is Nothing OrElse _control.IsDisposed OrElse _control.Handle = IntPtr.Zero Then
                Return False
            End If

            Try
                ' Initialize OLE if not already done
                Dim hr As Integer
                If Not _isOleInitialized Then
                    hr = OleInitialize(IntPtr.Zero)
                    ' S_FALSE means OLE was already initialized on this thread. Both results need a
                    ' matching OleUninitialize, which Dispose makes.
                    _isOleInitialized = (hr = S_OK OrElse hr = S_FALSE)
                    If Not _isOleInitialized Then Return False
                End If

                ' OLE holds a reference to this object until RevokeDragDrop is called.
                hr = RegisterDragDrop(_control.Handle, Me)
                If hr = S_OK Then
                    _isRegistered = True
                    Return True
                ElseIf hr = DRAGDROP_E_ALREADYREGISTERED Then
                    ' Already registered, consider this a success
                    _isRegistered = True
                    Return True
                ElseIf hr = DRAGDROP_E_INVALIDHWND Then
                    ' Invalid window handle - control may not be ready yet
                    ' This can happen during form initialization
                End If

                ' Any other failure, including an invalid handle, returns False, and the caller
                ' can call RegisterDropTarget again later.
                Return False
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Unregisters as a drop target from the OLE drag-and-drop system.
        ''' </summary>
        Public Sub UnregisterDropTarget()
            If Not _isRegistered OrElse _control Is Nothing OrElse _control.IsDisposed Then Return
            Try
                If _control.Handle <> IntPtr.Zero Then
                    RevokeDragDrop(_control.Handle)
                    ' The flag is cleared only when there is a handle to revoke. The HRESULT from
                    ' RevokeDragDrop is not checked.
                    _isRegistered = False
                End If
            Catch ex As Exception
                ' Ignore; protect UI during handle-destruction races
            End Try
        End Sub

        ''' <summary>
        ''' Handles the OLE DragEnter notification from the Windows drag-and-drop system.
        ''' </summary>
        ''' <param name="pDataObj">The data object containing the dragged data.</param>
        ''' <param name="grfKeyState">The current state of keyboard modifiers and mouse buttons.</param>
        ''' <param name="pt">The current cursor position in screen coordinates.</param>
        ''' <param name="pdwEffect">
        ''' On entry, contains the allowed drop effects. On return, specifies the drop effect
        ''' selected by this target. Supports both IDropTarget (legacy OLE) and IDropTargetAsync (async OLE) protocols.
        ''' </param>
        ''' <returns>Zero on success; a <c>COMException</c> error code on failure.</returns>
        ''' <remarks>
        ''' Implements the legacy OLE sync drag model (Windows Explorer and Outlook).
        ''' pdwEffect parameter contains the allowed DropEffectType; grfKeyState contains 
        ''' the modifier keys states; pt contains the current location of the cursor in 
        ''' screen coordinates.
        '''
        ''' Modern path for new async-capable sources. Sequence:
        ''' (1) obtain data object and check for the IDataObjectAsyncCapability interface; 
        ''' (2) check for an Async capable data object; if so, query for the capability, 
        ''' (3) ask if the data source uses async; and (4) make the data available from an async thread.
        ''' See article https://learn.microsoft.com/en-us/archive/msdn-magazine/2008/june/windows-clipboard-asynchronous-clipboard-and-drag-and-drop-operations
        ''' </remarks>
        Public Function DragEnter(pDataObj As ComTypes.IDataObject, grfKeyState As UInteger, pt As POINTL,
                                  ByRef pdwEffect As UInteger) As Integer Implements IDropTarget.DragEnter
            If _isDisposed Then
                pdwEffect = DROPEFFECT_NONE
                Return E_UNEXPECTED
            End If
            If pDataObj Is Nothing Then
                pdwEffect = DROPEFFECT_NONE
                Return E_INVALIDARG
            End If

            Try
                ' State is reset on every DragEnter so nothing carries over from an earlier drag.
                _asyncCapability = Nothing
                _isAsyncOperation = False

                Dim sourceType = DetectOutlookSource(pDataObj)

                If sourceType = OutlookSourceType.NewAsync Then
                    _asyncCapability = TryCast(pDataObj, IDataObjectAsyncCapability)
                    If _asyncCapability IsNot Nothing Then
                        ' GetAsyncMode writes its result into _isAsyncOperation through its ByRef
                        ' argument.
                        _asyncCapability.GetAsyncMode(_isAsyncOperation)
                        If _isAsyncOperation Then
                            _asyncCapability.SetAsyncMode(True)
                        End If
                    End If
                End If

                ' Raise the event
                Dim allowedEffects As DragDropEffects = CType(pdwEffect, DragDropEffects)
                ' The order is Copy, then Move, then Link. For example, with Copy|Move allowed (3)
                ' the preferred effect is Copy (1).
                Dim preferredEffect As DragDropEffects = GetPreferredEffect(allowedEffects)
                ' The last two flags are mutually exclusive, and both are False for sources that
                ' are neither async nor legacy.
                Dim args = New AsyncDragEventArgs(pDataObj, grfKeyState, pt.x, pt.y,
                                                    preferredEffect, allowedEffects,
                                                    _isAsyncOperation,
                                                    sourceType = OutlookSourceType.NewAsync,
                                                    sourceType = OutlookSourceType.Legacy)

                RaiseEvent OnDragEnter(Me, args)

                ' The handler's effect is cut down to the allowed bits, and the preferred effect
                ' is used when nothing is left. With Copy|Link allowed (5), a handler asking for
                ' Move (2) gets Copy (1). Several allowed bits can survive: asking for Copy|Link
                ' with all allowed gives 5.
                Dim returnEffect = ValidateEffect(args.Effect, allowedEffects, preferredEffect)
                pdwEffect = CType(returnEffect, UInteger)
                Return S_OK
            Catch ex As System.Runtime.InteropServices.COMException
                pdwEffect = DROPEFFECT_NONE
                ' COM errors pass their own HRESULT back to the source. Any other exception
                ' becomes E_UNEXPECTED, so no exception crosses into OLE.
                Return ex.ErrorCode
            Catch ex As Exception
                pdwEffect = DROPEFFECT_NONE
                Return E_UNEXPECTED
            End Try
        End Function

        ''' <summary>
        ''' Handles the OLE DragOver notification for the window.
        ''' </summary>
        ''' <param name="grfKeyState">The current state of keyboard modifiers and mouse buttons.</param>
        ''' <param name="pt">The current cursor position in screen coordinates.</param>
        ''' <param name="pdwEffect">
        ''' On entry, contains the allowed drop effects. On return, specifies the drop effect
        ''' selected by this target. Supports both IDropTarget (legacy OLE) and IDropTargetAsync (async OLE) protocols.
        ''' </param>
        ''' <returns>Zero on success; a <c>COMException</c> error code on failure.</returns>
        ''' <remarks>
        ''' We ignore the data object and use the event args data instead. The IDataObjectAsyncCapability
        ''' does not add significant value for DragOver, just for DragEnter and Drop methods.
        ''' To check for async mode, use `Me._isAsyncOperation` field, and not
        ''' asyncCapability.GetAsyncMode(), since no data object is passed during DragOver.
        ''' </remarks>
        Public Function DragOver(grfKeyState As UInteger, pt As POINTL, ByRef pdwEffect As UInteger) As Integer Implements IDropTarget.DragOver
            If _isDisposed Then
                pdwEffect = DROPEFFECT_NONE
                Return E_UNEXPECTED
            End If

            Try
                Dim allowedEffects As DragDropEffects = CType(pdwEffect, DragDropEffects)
                Dim preferredEffect As DragDropEffects = GetPreferredEffect(allowedEffects)
                ' DragOver gets no data object, so the source flags come from _isAsyncOperation.
                ' The legacy flag is therefore True for every non-async drag, not only Outlook
                ' ones.
                Dim args = New AsyncDragEventArgs(Nothing, grfKeyState, pt.x, pt.y, preferredEffect,
                                                    allowedEffects, _isAsyncOperation, _isAsyncOperation, Not _isAsyncOperation)

                RaiseEvent OnDragOver(Me, args)

                Dim returnEffect = ValidateEffect(args.Effect, allowedEffects, preferredEffect)
                pdwEffect = CType(returnEffect, UInteger)
                Return S_OK
            Catch ex As Exception
                pdwEffect = DROPEFFECT_NONE
                Return E_UNEXPECTED
            End Try
        End Function

        ''' <summary>
        ''' Handles the OLE DragLeave notification for this window.
        ''' </summary>
        ''' <returns>Zero on success; E_UNEXPECTED when already disposed.</returns>
        Public Function DragLeave() As Integer Implements IDropTarget.DragLeave
            If _isDisposed Then Return E_UNEXPECTED

            Try
                RaiseEvent OnDragLeave(Me, EventArgs.Empty)
            Catch ex As Exception
                ' Eat exceptions in event handlers
            End Try

            ' A drag that leaves while in async mode reports no effect to the source before the
            ' state is cleared.
            If _isAsyncOperation AndAlso _asyncCapability IsNot Nothing Then
                Try
                    _asyncCapability.EndOperation(S_OK, Nothing, DROPEFFECT_NONE)
                Catch ex As Exception
                    ' Ignore errors during EndOperation
                End Try
            End If

            _asyncCapability = Nothing
            _isAsyncOperation = False
            Return S_OK
        End Function

        ''' <summary>
        ''' Handles the drop notification for this window and data object.
        ''' </summary>
        ''' <param name="pDataObj">The data object containing the dragged data.</param>
        ''' <param name="grfKeyState">The current keyboard state of modifiers and mouse buttons.</param>
        ''' <param name="pt">The cursor position in screen coordinates.</param>
        ''' <param name="pdwEffect">On input: allowed effects. On output: the effect performed.</param>
        ''' <returns>S_OK on success or COM error code on failure.</returns>
        ''' <remarks>
        ''' Supports both IDropTarget (legacy OLE) and IDropTargetAsync (async OLE) protocols.
        ''' </remarks>
        Public Function Drop(pDataObj As System.Runtime.InteropServices.ComTypes.IDataObject, grfKeyState As UInteger, pt As POINTL, ByRef pdwEffect As UInteger) As Integer Implements IDropTarget.Drop
            If _isDisposed Then
                pdwEffect = DROPEFFECT_NONE
                Return E_UNEXPECTED
            End If
            If pDataObj Is Nothing Then
                pdwEffect = DROPEFFECT_NONE
                Return E_INVALIDARG
            End If

            Try
                Dim allowedEffects As DragDropEffects = CType(pdwEffect, DragDropEffects)
                Dim preferredEffect As DragDropEffects = GetPreferredEffect(allowedEffects)
                ' --------- Async mode ----------
                If _isAsyncOperation AndAlso _asyncCapability IsNot Nothing Then
                    ' Copied to a local because the Finally block below clears _asyncCapability
                    ' before the task has run. The task keeps its own reference.
                    Dim asyncCapability = _asyncCapability
                    Dim startOpResult = asyncCapability.StartOperation(Nothing)
                    ' When StartOperation fails, its HRESULT goes back to the source and pdwEffect
                    ' keeps its incoming value.
                    If startOpResult <> S_OK Then Return startOpResult
                    ' Capture the data object for the task below
                    Dim args = New AsyncDragEventArgs(pDataObj, grfKeyState, pt.x, pt.y,
                                          preferredEffect, allowedEffects, True, True, False)

                    ' OnDrop handlers on this path run on a thread-pool thread, not the UI thread,
                    ' so handlers that touch controls must marshal back themselves. The task is
                    ' not awaited, and HandleOnAsyncDrop catches handler exceptions itself.
                    System.Threading.Tasks.Task.Run(Sub() HandleOnAsyncDrop(asyncCapability, args, allowedEffects, preferredEffect))

                    ' Async: set effect optimistically here and raise event from the Task
                    pdwEffect = CType(preferredEffect, UInteger)
                    Return S_OK
                End If
                ' --------- Sync mode ----------
                Dim eventArgs = New AsyncDragEventArgs(pDataObj, grfKeyState, pt.x, pt.y,
                                                    preferredEffect, allowedEffects,
                                                    False, False, IsLegacyOutlookDataObject(pDataObj))
                RaiseEvent OnDrop(Me, eventArgs)
                Dim returnEffect = ValidateEffect(eventArgs.Effect, allowedEffects, preferredEffect)
                pdwEffect = CType(returnEffect, UInteger)
                Return S_OK
            Catch ex As System.Runtime.InteropServices.COMException
                pdwEffect = DROPEFFECT_NONE
                Return ex.ErrorCode
            Catch ex As Exception
                pdwEffect = DROPEFFECT_NONE
                Return E_UNEXPECTED
            Finally
                ' The call is scoped; reset the async fields for the next operation
                _asyncCapability = Nothing
                _isAsyncOperation = False
            End Try
        End Function

        ''' <summary>
        ''' Helper for asynchronous drop notification.
        ''' Non-blocking Drop helper to allow the data to be obtained, and event raised.
        ''' </summary>
        ''' <param name="asyncCapability">The async capability object from the data source.</param>
        ''' <param name="args">The pre-populated event args.</param>
        Private Sub HandleOnAsyncDrop(asyncCapability As IDataObjectAsyncCapability,
                                      args As AsyncDragEventArgs,
                                      allowedEffects As DragDropEffects,
                                      preferredEffect As DragDropEffects)
            Try
                RaiseEvent OnDrop(Me, args)
                Dim returnEffect = ValidateEffect(args.Effect, allowedEffects, preferredEffect)
                asyncCapability?.EndOperation(S_OK, Nothing, CType(returnEffect, UInteger))
            Catch ex As Exception
                ' A handler exception is reported to the source as E_FAIL with no effect.
                asyncCapability?.EndOperation(E_FAIL, Nothing, DROPEFFECT_NONE)
            End Try
        End Sub

        Private Shared Function GetPreferredEffect(allowedEffects As DragDropEffects) As DragDropEffects
            If (allowedEffects And DragDropEffects.Copy) <> 0 Then
                Return DragDropEffects.Copy
            End If
            If (allowedEffects And DragDropEffects.Move) <> 0 Then
                Return DragDropEffects.Move
            End If
            If (allowedEffects And DragDropEffects.Link) <> 0 Then
                Return DragDropEffects.Link
            End If
            Return DragDropEffects.None
        End Function

        Private Shared Function ValidateEffect(effect As DragDropEffects,
                                               allowedEffects As DragDropEffects,
                                               fallbackEffect As DragDropEffects) As DragDropEffects
            ' Bitwise intersection of the requested and allowed effects.
            Dim validatedEffect = effect And allowedEffects
            If validatedEffect = DragDropEffects.None Then
                validatedEffect = If((fallbackEffect And allowedEffects) <> 0, fallbackEffect, DragDropEffects.None)
            End If
            Return validatedEffect
        End Function


        ''' <summary>
        ''' Helper method to disambiguate between the type of drag operation that is underway
        ''' </summary>
        ''' <param name="dataObj">The data object. Could be null on DragOver() calls. </param>
        ''' <returns>If the data object is of type Outlook source</returns>
        Private Shared Function DetectOutlookSource(dataObj As ComTypes.IDataObject) As OutlookSourceType

            If dataObj Is Nothing Then Return OutlookSourceType.None

            ' Any data object that implements the async capability counts as NewAsync, whatever
            ' application it comes from. This is checked before the format probe.
            If TypeOf dataObj Is IDataObjectAsyncCapability Then
                Return OutlookSourceType.NewAsync
            End If

            ' Explorer also offers Shell IDList Array, so Explorer drags are classed as Legacy
            ' too.
            If IsLegacyOutlookDataObject(dataObj) Then
                Return OutlookSourceType.Legacy
            End If

            Return OutlookSourceType.None
        End Function


        ''' <summary>
        ''' Helper method to encapsulate checking for data formats used by Outlook.
        ''' </summary>
        ''' <param name="dataObj">The data object. Could be null</param>
        ''' <returns>If the data object contains Outlook descriptors/IDs.</returns>
        Private Shared Function IsLegacyOutlookDataObject(dataObj As ComTypes.IDataObject) As Boolean
            Try
                If dataObj Is Nothing Then Return False

                Dim fmtEtc As New ComTypes.FORMATETC With {
                    .cfFormat = BitConverter.ToInt16(BitConverter.GetBytes(_fmtFileGroupDescriptor), 0),
                    .dwAspect = ComTypes.DVASPECT.DVASPECT_CONTENT,
                    .lindex = -1,
                    .ptd = IntPtr.Zero,
                    .tymed = ComTypes.TYMED.TYMED_HGLOBAL
                }
                ' QueryGetData returns S_OK (0) only when the format is available. Any other
                ' HRESULT counts as absent.
                If dataObj.QueryGetData(fmtEtc) = 0 Then Return True

                Dim fmtEtcUnicode As New ComTypes.FORMATETC With {
                    .cfFormat = BitConverter.ToInt16(BitConverter.GetBytes(_fmtFileGroupDescriptorW), 0),
                    .dwAspect = ComTypes.DVASPECT.DVASPECT_CONTENT,
                    .lindex = -1,
                    .ptd = IntPtr.Zero,
                    .tymed = ComTypes.TYMED.TYMED_HGLOBAL
                }
                If dataObj.QueryGetData(fmtEtcUnicode) = 0 Then Return True

                Dim fmtEtcShellIDList As New ComTypes.FORMATETC With {
                    .cfFormat = BitConverter.ToInt16(BitConverter.GetBytes(_fmtShellIDList), 0),
                    .dwAspect = ComTypes.DVASPECT.DVASPECT_CONTENT,
                    .lindex = -1,
                    .ptd = IntPtr.Zero,
                    .tymed = ComTypes.TYMED.TYMED_HGLOBAL
                }
                If dataObj.QueryGetData(fmtEtcShellIDList) = 0 Then Return True
            Catch ex As Exception
            End Try
            Return False
        End Function

        ''' <summary>
        ''' Disposes the resources for the AsyncDropTarget class.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

        ''' <summary>
        ''' Helper for disposing of the resources used.
        ''' </summary>
        ''' <param name="disposing">True when called from Dispose; False when called from the finalizer.</param>
        Protected Overridable Sub Dispose(disposing As Boolean)
            ' Repeated calls do nothing, so Control_Disposed and an explicit Dispose can both run.
            If _isDisposed Then Return

            ' Handlers are removed only when disposing, because during finalization the control
            ' may already have been collected.
            If disposing AndAlso _control IsNot Nothing Then
                RemoveHandler _control.Disposed, AddressOf Control_Disposed
                RemoveHandler _control.HandleDestroyed, AddressOf Control_HandleDestroyed
            End If

            UnregisterDropTarget()
            _asyncCapability = Nothing

            If _isOleInitialized Then
                ' This balances the OleInitialize made in RegisterDropTarget.
                OleUninitialize()
                _isOleInitialized = False
            End If

            _isDisposed = True
        End Sub

        Protected Overrides Sub Finalize()
            Dispose(False)
            MyBase.Finalize()
        End Sub

    End Class
End Namespace
