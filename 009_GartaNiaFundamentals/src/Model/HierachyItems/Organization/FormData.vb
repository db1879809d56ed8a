' Holds a form's name, its file id and a custom data string as a hierarchy item. There is no audit
' information: all four created and edited overrides return Nothing. Create rejects a Nothing
' provider before calling the Friend constructor.
Namespace Model.HierachyItems.Organization
    Public NotInheritable Class FormData
        Inherits OrganizationItem

        Friend Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Shared Function Create(ByVal provider As Provider) As FormData
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return New FormData(provider)
        End Function

        Public Property CustomData As String
        Public Property FileId As Integer
        Public Property FormName As String
        Public Overrides ReadOnly Property LastEdited_Time As Date
            Get
                ' For a Date, Nothing is the default value 01/01/0001 00:00:00, not a null
                ' reference, so callers cannot test it with Is Nothing.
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
    End Class
End Namespace
