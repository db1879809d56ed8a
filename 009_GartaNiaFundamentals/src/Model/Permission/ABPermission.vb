' Base class for access-based permissions; it adds nothing to Permission except assembly-only
' constructors that take either a Role object or a numeric role id.
Namespace Model.Permission
    Public MustInherit Class ABPermission
        Inherits Permission

#Region "Constructors"
        Friend Sub New(ByVal provider As Provider, ByVal role As Role)
            MyBase.New(provider, role)
        End Sub
        Friend Sub New(ByVal provider As Provider, ByVal roleId As Integer)
            MyBase.New(provider, roleId)
        End Sub
#End Region

    End Class

End Namespace
