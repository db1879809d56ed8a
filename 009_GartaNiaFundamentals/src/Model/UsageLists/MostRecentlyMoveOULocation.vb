' MostRecentlyMoveOULocation is a most-recently-used entry holding an OU id, table id, display
' name and description. It stores the values only, with a Friend constructor that hands the
' provider to MostRecentlyUsedBaseItem.
Option Strict On
Option Explicit On
Option Infer Off

Imports GartaNia.Fundamentals.Enums

Namespace Model.UsageLists

  Public Class MostRecentlyMoveOULocation
    Inherits MostRecentlyUsedBaseItem

#Region "Private"


#End Region

#Region "Private Parameters"

#End Region

#Region "Public Properties"
    Private _DisplayName As String
    Public Property DisplayName As String
      Get
        Return _DisplayName
      End Get
      Friend Set(ByVal value As String)
        _DisplayName = value
      End Set
    End Property

    Private _TableId As TableId
    Public Property TableId As TableId
      Get
        Return _TableId
      End Get
      Set(ByVal value As TableId)
        _TableId = value
      End Set
    End Property
    Private _Description As String
    Public Property Description As String
      Get
        Return _Description
      End Get
      Set(ByVal value As String)
        _Description = value
      End Set
    End Property
    ''' <summary>
    ''' OUId is stored as given, with no range check or lookup of the matching object.
    ''' </summary>
    Private _OUId As Integer
    Public Property OUId As Integer
      Get
        Return _OUId
      End Get
      Set(ByVal value As Integer)
        _OUId = value
      End Set
    End Property

#End Region


    Friend Sub New(ByVal provider As Provider)
      MyBase.new(provider)
    End Sub

  End Class

End Namespace
