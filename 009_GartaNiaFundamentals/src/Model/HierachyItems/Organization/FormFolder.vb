' A form-container item tied to a file by FileId and carrying a file status id. Like FormData, it
' returns Nothing from all four audit overrides, and it gets new instances from a Create method
' that rejects a Nothing provider.
Namespace Model.HierachyItems.Organization
    Public NotInheritable Class FormFolder
        Inherits OrganizationItem

        Friend Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Shared Function Create(ByVal provider As Provider) As FormFolder
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return New FormFolder(provider)
        End Function

        Public Property FileId As Integer
        Public Property Description As String
        Public Overrides ReadOnly Property LastEdited_Time As Date
            Get
                Return Nothing
            End Get
        End Property
        Public Overrides ReadOnly Property Created_Time As Date
            Get
                Return Nothing
            End Get
        End Property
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

        Public Property FileStatusId As Integer

        ''' <summary>
        ''' Defaults to True, so a new instance is treated as locked until this is explicitly
        ''' cleared.
        ''' </summary>
        Public Property ParentFileIsLocked As Boolean = True

    End Class
End Namespace
