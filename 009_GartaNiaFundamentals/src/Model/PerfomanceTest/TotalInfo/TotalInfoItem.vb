' Holds one counted version entry of a given kind, OS or Office, together with a per-kind group
' count and first/last-in-group flags, all plain settable values. TypeOfTotalInfoStr turns the
' kind into a display label and is excluded from XML. CompareTotalInfoItems orders items with
' nulls first, then by kind, then by version within a kind. Sorting a list with it keeps items of
' the same kind next to each other.
Imports System.Xml.Serialization

Namespace Model.PerfomanceTest.TotalInfo


    Public Class TotalInfoItem

        ''' <summary>
        ''' The numeric values set the sort order used by CompareTotalInfoItems: Unknown (0), then
        ''' WindowsVersion (1), then OfficeVersion (2).
        ''' </summary>
        Public Enum TotalInfoType
            Unknown = 0
            WindowsVersion = 1
            OfficeVersion = 2
        End Enum

        Private _TypeOfTotalInfo As TotalInfoType = TotalInfoType.Unknown
        Public Property TypeOfTotalInfo() As TotalInfoType
            Get
                Return _TypeOfTotalInfo
            End Get
            Set(value As TotalInfoType)
                _TypeOfTotalInfo = value
            End Set
        End Property

        ''' <summary>
        ''' For WindowsVersion items this text must parse as System.Version, e.g. "10.0", or the
        ''' comparison throws. For OfficeVersion items it is read as a whole number.
        ''' </summary>
        Private _Version As String = String.Empty
        Public Property Version() As String
            Get
                Return _Version
            End Get
            Set(value As String)
                _Version = value
            End Set
        End Property

        Private _VersionName As String = String.Empty
        Public Property VersionName() As String
            Get
                Return _VersionName
            End Get
            Set(value As String)
                _VersionName = value
            End Set
        End Property

        Private _Count As Integer = 0
        Public Property Count() As Integer
            Get
                Return _Count
            End Get
            Set(value As Integer)
                _Count = value
            End Set
        End Property

        Private _CountInGroupTypeOfTotalInfo As Integer = 0
        Public Property CountInGroupTypeOfTotalInfo() As Integer
            Get
                Return _CountInGroupTypeOfTotalInfo
            End Get
            Set(value As Integer)
                _CountInGroupTypeOfTotalInfo = value
            End Set
        End Property

        Private _IsFirstInGroupTypeOfTotalInfo As Boolean = False
        Public Property IsFirstInGroupTypeOfTotalInfo() As Boolean
            Get
                Return _IsFirstInGroupTypeOfTotalInfo
            End Get
            Set(value As Boolean)
                _IsFirstInGroupTypeOfTotalInfo = value
            End Set
        End Property

        Private _IsLastInGroupTypeOfTotalInfo As Boolean = False
        Public Property IsLastInGroupTypeOfTotalInfo() As Boolean
            Get
                Return _IsLastInGroupTypeOfTotalInfo
            End Get
            Set(value As Boolean)
                _IsLastInGroupTypeOfTotalInfo = value
            End Set
        End Property

        ''' <summary>
        ''' Unknown gives an empty label; a numeric value outside the enum's members throws
        ''' NotImplementedException when read.
        ''' </summary>
        <XmlIgnore()>
        Public ReadOnly Property TypeOfTotalInfoStr() As String
            Get
                Dim result As String

                Select Case Me.TypeOfTotalInfo
                    Case TotalInfoType.WindowsVersion
                        result = "OS version"
                    Case TotalInfoType.OfficeVersion
                        result = "Office version"
                    Case TotalInfoType.Unknown
                        result = String.Empty
                    Case Else
                        Throw New NotImplementedException($"Not implemented case for TypeOfTotalInfo: - {CInt(Me.TypeOfTotalInfo).ToString()}")
                End Select

                Return result
            End Get
        End Property

        ''' <summary>
        ''' Matches the Comparison(Of TotalInfoItem) signature. A null item sorts before any
        ''' non-null one, and two nulls are equal.
        ''' </summary>
        Public Shared Function CompareTotalInfoItems(x As TotalInfoItem, y As TotalInfoItem) As Integer
            If x Is Nothing Then
                If y Is Nothing Then
                    Return 0
                Else
                    Return -1
                End If
            Else
                If y Is Nothing Then
                    Return 1
                Else
                    Dim result As Integer = 0

                    ' Items of different kinds are ordered by kind alone; their versions are never
                    ' looked at.
                    result = x.TypeOfTotalInfo.CompareTo(y.TypeOfTotalInfo)
                    If result = 0 Then
                        Select Case x.TypeOfTotalInfo
                            Case TotalInfoType.WindowsVersion
                                ' System.Version throws on empty or malformed text, so a
                                ' WindowsVersion item with Version left at its String.Empty
                                ' default makes the comparison fail.
                                Dim xVersion As System.Version = New System.Version(x.Version)
                                Dim yVersion As System.Version = New System.Version(y.Version)

                                result = CInt(Common.CompareVersion(xVersion, yVersion))
                            Case TotalInfoType.OfficeVersion
                                ' TryParse leaves 0 on failure, so empty or non-numeric versions
                                ' count as 0; e.g. "16" against "abc" compares 16 with 0 and
                                ' returns a positive value.
                                Dim xVersion As Integer = 0
                                Dim yVersion As Integer = 0

                                If Not String.IsNullOrEmpty(x.Version) Then
                                    Integer.TryParse(x.Version, xVersion)
                                End If
                                If Not String.IsNullOrEmpty(y.Version) Then
                                    Integer.TryParse(y.Version, yVersion)
                                End If
                                result = xVersion.CompareTo(yVersion)
                            ' Two Unknown items compare equal, so their relative order depends on
                            ' the sort algorithm.
                            Case Else
                                ' do nothing
                        End Select
                    End If

                    Return result
                End If
            End If
        End Function
    End Class
End Namespace
