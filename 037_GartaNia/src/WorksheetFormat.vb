''' <summary>
''' Plain holder for three integers, Min, Max and FormatIndex, filled through setters after
''' parameterless construction. Nothing here checks that Min is not greater than Max or that the
''' index is in range.
''' </summary>
Public Class WorksheetFormat
    Private _Min As Integer
    Private _Max As Integer
    Private _FormatIndex As Integer
    Public Sub New()

    End Sub
    Public Property Min() As Integer
        Get
            Return _Min
        End Get
        Set(ByVal value As Integer)
            _Min = value
        End Set
    End Property
    Public Property Max() As Integer
        Get
            Return _Max
        End Get
        Set(ByVal value As Integer)
            _Max = value
        End Set
    End Property
    Public Property FormatIndex() As Integer
        Get
            Return _FormatIndex
        End Get
        Set(ByVal value As Integer)
            _FormatIndex = value
        End Set
    End Property

End Class
