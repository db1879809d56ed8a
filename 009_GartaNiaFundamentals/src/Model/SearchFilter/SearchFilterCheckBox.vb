' Abstract base for checkbox filters whose state has three values: unset, checked or unchecked. It
' produces no query text itself, exposes the state as a "0"/"1" string, and Clear returns it to
' unset.
Namespace Model.SearchFilter
Public MustInherit Class SearchFilterCheckBox
    Inherits SearchFilterItem

    Friend Sub New(ByVal provider As Model.Provider)
        MyBase.New(provider)
    End Sub

    Private _Checked As Nullable(Of Boolean)

    Public Property [Checked]() As Nullable(Of Boolean)
        Get
            Return Me._Checked
        End Get
        Set(ByVal value As Nullable(Of Boolean))
            Me._Checked = value
        End Set
    End Property

#Region "Filter"
    ' filterItemCheckBox.ToFilter        - approved Invoices     -> CheckBox:False / empty string if null or True
    Public Overrides ReadOnly Property ToFilter(ByVal skipXFilter As Boolean, ByVal noiseWords As List(Of String)) As String
        Get
            Return String.Empty
        End Get
    End Property

    ''' <summary>
    ''' Only an explicit False gives "1"; both True and unset give "0".
    ''' </summary>
    Public ReadOnly Property StringValue As String
        Get
            If Not Me.Checked.HasValue Then
                Return "0"
            End If

            If Me.Checked.Value Then
                Return "0"
            Else
                Return "1"
            End If
        End Get

    End Property
#End Region

    Public Overrides Sub Clear()
        ' Resets to unset, the same state a newly constructed instance has.
        Me._Checked = Nothing
    End Sub
End Class

End Namespace
