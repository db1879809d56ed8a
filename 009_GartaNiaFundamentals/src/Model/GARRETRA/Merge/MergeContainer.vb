' Pairs a merge content type with an untyped payload object and defines four string key constants.
' Both properties are plain field accessors and enforce no link between MergeType and MergeObject.
Namespace Model.GARRETRA.Merge
Public Class MergeContainer
    Public Const AIR_EXPANDED_ZONES_IN_AGREEMENT As String = "EXPANDED_ZONES_IN_AGREEMENT"
    Public Const AIR_AGREEMENT_AIRLINES As String = "AGREEMENT_AIRLINES"
    Public Const AIR_AGREEMENT_PRICES As String = "AGREEMENT_PRICES"
    Public Const AIR_ESTIMATED_TRIPS As String = "ESTIMATED_TRIPS"
    Private _MergeType As GarretraMergeContentType
    ''' <summary>
    ''' The payload is typed as Object, so readers must cast it themselves, with no check against
    ''' MergeType.
    ''' </summary>
    Private _MergeObject As Object

    Public Property MergeType As GarretraMergeContentType
        Get
            Return _MergeType
        End Get
        Set(value As GarretraMergeContentType)
            _MergeType = value
        End Set
    End Property
    Public Property MergeObject As Object
        Set(value As Object)
            _MergeObject = value
        End Set
        Get
            Return _MergeObject
        End Get
    End Property
    Public Function ToXMLString() As String

        Return Nothing
    End Function
    Shared Function FromXMLString(xmlString As String) As MergeContainer

        Return Nothing
    End Function
End Class
End Namespace
