' Binds an object to one SuperGrid cell by grid name, column name and row index, and states which
' grid mode it supports.
Imports GartaNia.Fundamentals.Enums.Designer.SuperGrid

Namespace Interfaces.Designer
Public Interface ISuperGridCellBinding
	ReadOnly Property SuperGridModeSupport() As Mode
	Property SuperGridName As String
	Property ColumnName() As String
	Property RowIndex As Integer
End Interface
End Namespace
