' Database-backed versions of the copy-cut-paste ObjectIdent and ObjectsInfo providers; each
' passes its Database.Provider to the base constructor and returns it through a typed private
' property.
Namespace Model.Providers.Database.CopyCutPaste

    Public Class ObjectIdent
        Inherits Fundamentals.Model.Providers.CopyCutPaste.ObjectIdent

        Public Sub New(ByVal provider As Database.Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' Implicit narrowing back to Database.Provider, which is the only type the constructor
        ''' accepts.
        ''' </summary>
        Private ReadOnly Property DatabaseProvider As Database.Provider
            Get
                Return Me.Provider
            End Get
        End Property

    End Class

    Public Class ObjectsInfo
        Inherits Fundamentals.Model.Providers.CopyCutPaste.ObjectsInfo

        Public Sub New(ByVal provider As Database.Provider)
            MyBase.New(provider)
        End Sub

        Private ReadOnly Property DatabaseProvider As Database.Provider
            Get
                Return Me.Provider
            End Get
        End Property

    End Class

End Namespace
