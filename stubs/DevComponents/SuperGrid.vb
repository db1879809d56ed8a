' Stand-in for DevComponents.DotNetBar.SuperGrid: the row and cell objects the parts name.
Namespace DevComponents.DotNetBar.SuperGrid

    ''' <summary>One cell of a grid row, holding a value.</summary>
    Public Class GridCell
        Public Sub New()
        End Sub

        Public Sub New(value As Object)
            Me.Value = value
        End Sub

        Public Property Value As Object
        Public Property Tag As Object
        Public Property [ReadOnly] As Boolean

        Public ReadOnly Property GridRow As GridRow
            Get
                Return Owner
            End Get
        End Property

        Friend Owner As GridRow
    End Class

    ''' <summary>The cells of a row.</summary>
    Public Class GridCellCollection
        Inherits System.Collections.ObjectModel.Collection(Of GridCell)

        Private ReadOnly _owner As GridRow

        Friend Sub New(owner As GridRow)
            _owner = owner
        End Sub

        Protected Overrides Sub InsertItem(index As Integer, item As GridCell)
            MyBase.InsertItem(index, item)
            item.Owner = _owner
        End Sub
    End Class

    ''' <summary>A row of cells, with a tag for the object it shows.</summary>
    Public Class GridRow
        Private ReadOnly _cells As GridCellCollection

        Public Sub New()
            _cells = New GridCellCollection(Me)
        End Sub

        Public Sub New(ParamArray values As Object())
            Me.New()
            For Each v In values
                _cells.Add(New GridCell(v))
            Next
        End Sub

        Public ReadOnly Property Cells As GridCellCollection
            Get
                Return _cells
            End Get
        End Property

        Public Property Tag As Object
        Public Property IsSelected As Boolean
        Public Property Visible As Boolean = True
    End Class

End Namespace
