Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices

Namespace UserInterface.Forms
' ReSharper disable once InconsistentNaming
<ComImport()>
<InterfaceType(ComInterfaceType.InterfaceIsIUnknown)>
<Guid("00000122-0000-0000-C000-000000000046")>
Public Interface IDropTarget
    ' ReSharper disable InconsistentNaming
    <MethodImpl(MethodImplOptions.PreserveSig)> Function DragEnter(pDataObj As ComTypes.IDataObject, grfKeyState As UInt32, pt As POINTL, ByRef pdwEffect As UInt32) As Integer
    ''' <summary>
    ''' PreserveSig returns each HRESULT as the Integer result, so failures are returned rather than
    ''' thrown. pdwEffect carries the allowed effects in and the chosen effect out.
    ''' </summary>
    <MethodImpl(MethodImplOptions.PreserveSig)> Function DragOver(grfKeyState As UInt32, pt As POINTL, ByRef pdwEffect As UInt32) As Integer
    <MethodImpl(MethodImplOptions.PreserveSig)> Function DragLeave() As Integer
    <MethodImpl(MethodImplOptions.PreserveSig)> Function Drop(pDataObj As ComTypes.IDataObject, grfKeyState As UInt32, pt As POINTL, ByRef pdwEffect As UInt32) As Integer
    ' ReSharper restore InconsistentNaming
End Interface

' Only use this struct for COM drag and drop interop; for other
' uses, use System.Drawing.Point
Public Structure POINTL
    ''' <summary>
    ''' Field order and Integer width must match the native POINTL layout.
    ''' </summary>
    Public x As Integer
    Public y As Integer
End Structure
End Namespace
