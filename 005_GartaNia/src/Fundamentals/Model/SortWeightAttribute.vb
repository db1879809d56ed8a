' Attribute giving an element one integer sort weight; at most one per element is allowed, and
' derived types do not inherit it.
Imports System

Namespace Fundamentals.Model
    <AttributeUsage(AttributeTargets.All, AllowMultiple:=False, Inherited:=False)>
    Public Class SortWeightAttribute
        Inherits Attribute

        ''' <summary>
        ''' Zero weight offered as a default.
        ''' </summary>
        Public Const DEFAULT_WEIGHT As Integer = 0

        Private _SortWeight As Integer

        Public Sub New(sortWeight As Integer)
            _SortWeight = sortWeight
        End Sub

        Public ReadOnly Property SortWeight As Integer
            Get
                Return _SortWeight
            End Get
        End Property
    End Class
End Namespace
