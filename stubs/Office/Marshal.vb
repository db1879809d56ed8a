' Stands in for System.Runtime.InteropServices.Marshal where the Office add-in (014 + 015, namespace
' GartaNia.Client.OutlookComAddIn) calls it unqualified. The Office objects here are the plain .NET
' stand-ins of this project, not COM objects, so the runtime's ReleaseComObject refuses them (it throws
' for any object that is not a COM object). This class sits in the add-in's own namespace, where VB
' finds it before the imported System.Runtime.InteropServices: a COM object is still released by the
' runtime, a stand-in object is left to the garbage collector. The other members are the ones the
' add-in calls unqualified and are handed on to the runtime's Marshal unchanged.
Namespace Global.GartaNia.Client.OutlookComAddIn

    Public NotInheritable Class Marshal

        Private Sub New()
        End Sub

        ''' <summary>The runtime's ReleaseComObject for a COM object; 0 (no references kept) for a stand-in object.</summary>
        Public Shared Function ReleaseComObject(ByVal o As Object) As Integer
            If System.Runtime.InteropServices.Marshal.IsComObject(o) Then Return System.Runtime.InteropServices.Marshal.ReleaseComObject(o)
            Return 0
        End Function

        Public Shared Function AllocHGlobal(ByVal cb As Integer) As IntPtr
            Return System.Runtime.InteropServices.Marshal.AllocHGlobal(cb)
        End Function

        Public Shared Sub FreeHGlobal(ByVal hglobal As IntPtr)
            System.Runtime.InteropServices.Marshal.FreeHGlobal(hglobal)
        End Sub

        Public Shared Function SizeOf(ByVal t As Type) As Integer
            Return System.Runtime.InteropServices.Marshal.SizeOf(t)
        End Function

        Public Shared Sub WriteInt32(ByVal ptr As IntPtr, ByVal val As Integer)
            System.Runtime.InteropServices.Marshal.WriteInt32(ptr, val)
        End Sub

    End Class

End Namespace
