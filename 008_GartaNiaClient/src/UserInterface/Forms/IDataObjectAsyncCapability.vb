' Declares a COM interface, matched by its GUID, through which a data object is asked to run its
' transfer asynchronously and told when the operation ends. With PreserveSig, each method returns
' its HRESULT as an Integer instead of throwing.
Imports System.Runtime.InteropServices
Imports System.Runtime.InteropServices.ComTypes

Namespace UserInterface.Forms
    <ComImport()> _
  <Guid("3D8B0590-F691-11d2-8EA9-006097DF5BD4"), _
  InterfaceType(ComInterfaceType.InterfaceIsIUnknown)> _
    Public Interface IDataObjectAsyncCapability
        <PreserveSig()> _
        Function SetAsyncMode(ByVal fDoOpAsync As Boolean) As Integer

        <PreserveSig()> _
        Function GetAsyncMode(<Out()> ByRef pfIsOpAsync As Boolean) As Integer

        <PreserveSig()> _
        Function StartOperation(ByVal pbcReserved As IBindCtx) As Integer

        <PreserveSig()> _
        Function InOperation(<Out()> ByRef pfInAsyncOp As Boolean) As Integer

        ''' <summary>
        ''' Passes the operation's final HRESULT and the drop effects that were carried out.
        ''' </summary>
        <PreserveSig()> _
        Function EndOperation(ByVal hResult As Integer, _
                              ByVal pbcReserved As IBindCtx, _
                              ByVal dwEffects As UInteger) As Integer
    End Interface
End Namespace
