' Abstract base for range filters whose lower and upper bounds are kept as strings, so subclasses
' decide how to parse and default them. Its own ToFilter yields no condition. Clear resets both
' bounds to String.Empty, the same value a new instance starts with.
Namespace Model.SearchFilter

  Public MustInherit Class SearchFilterDouble
    Inherits SearchFilterItem

#Region "Properties"

    ''' <summary>
    ''' Defaults to empty rather than Nothing, so subclasses can test the bounds with
    ''' String.IsNullOrEmpty.
    ''' </summary>
    Private _StartValue As String = String.Empty
    Public Property StartValue() As String
      Get
        Return Me._StartValue
      End Get
      Set(value As String)
        Me._StartValue = value
      End Set
    End Property


    Private _EndValue As String = String.Empty
    Public Property EndValue() As String
      Get
        Return Me._EndValue
      End Get
      Set(value As String)
        Me._EndValue = value
      End Set
    End Property

#End Region

#Region "Constructors"

    ''' <summary>
    ''' Initializes a new instance of the <see cref="SearchFilterDouble"/> class.
    ''' </summary>
    Friend Sub New(provider As Model.Provider)
      MyBase.New(provider)
    End Sub

#End Region

#Region "Functions"

    Default Public Overrides ReadOnly Property [ToFilter](ByVal skipXFilter As Boolean, ByVal noiseWords As List(Of String)) As String
      Get
        Return String.Empty
      End Get
    End Property

    Public Overrides Sub Clear()
      Me.StartValue = String.Empty
      Me.EndValue = String.Empty
    End Sub

#End Region

  End Class
End Namespace
