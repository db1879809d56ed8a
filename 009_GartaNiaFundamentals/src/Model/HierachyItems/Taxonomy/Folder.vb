' Taxonomy folder item that carries no audit data: its created and last-edited times always report
' Date.MinValue and the matching names report Nothing.
Namespace Model.HierachyItems.Taxonomy
    Public NotInheritable Class Folder
        Inherits Item

#Region "Constructors"

        Friend Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

#End Region

#Region "Overrides Public Properties"

        Public Overrides ReadOnly Property LastEdited_Time() As Date
            Get
                Return Date.MinValue
            End Get
        End Property

        Public Overrides ReadOnly Property Created_Time() As Date
            Get
                Return Date.MinValue
            End Get
        End Property

#End Region

#Region "Static Methods"

        Public Overloads Shared Function Create(provider As Provider) As Folder

            Dim res As New Folder(provider)
            ' Only Create empties SynchronizeIdentifier; a folder built through the Friend
            ' constructor keeps whatever the base constructor leaves there.
            res.SynchronizeIdentifier = String.Empty
            Return res
        End Function

#End Region

        ''' <summary>
        ''' Nothing rather than an empty string, so callers must check for Nothing before using the
        ''' name.
        ''' </summary>
        Public Overrides ReadOnly Property Created_Name As String
            Get
                Return Nothing
            End Get
        End Property

        Public Overrides ReadOnly Property LastEdited_Name As String
            Get
                Return Nothing
            End Get
        End Property

    End Class

End Namespace
