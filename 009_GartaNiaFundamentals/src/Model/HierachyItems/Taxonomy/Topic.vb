' Sealed concrete taxonomy item, and the only selectable kind, since Item.SelectionAllowed is true
' only for this type. Create starts it with an empty SynchronizeIdentifier, so IsSynchronized is
' False until one is set. The audit properties all report Nothing, which for the time values means
' DateTime.MinValue.
Imports GartaNia.Fundamentals.Model.HierachyItems.Organization

Namespace Model.HierachyItems.Taxonomy

    Public NotInheritable Class Topic
        Inherits Item

        Friend Sub New(provider As Provider)
            MyBase.New(provider)

        End Sub

        Public Shared Shadows Function Create(provider As Provider) As Topic
            Dim nt As New Topic(provider)

            nt.SynchronizeIdentifier = String.Empty

            Return nt
        End Function

        ''' <summary>
        ''' Related organization items; this class neither loads nor fills the list.
        ''' </summary>
        Public Property Items As GartaNiaObjectList(Of OrganizationItem)

        Public Overrides ReadOnly Property LastEdited_Time As DateTime
            Get
                Return Nothing
            End Get
        End Property

        Public Overrides ReadOnly Property Created_Time As DateTime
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
