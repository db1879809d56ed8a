' CustomProperty is the Property subtype whose name comes from a user-set CustomPropertyName. The
' constructor marks Type as Custom. Create returns a new, unsaved instance linked to a profile by
' copying only that profile's PropertyProfileId.
Option Strict On
Option Explicit On
Option Infer Off

Namespace Model.MicrosoftOfficeProperty

  ''' <summary>
  ''' This class represents a custom property inside GartaNia. 
  ''' </summary>
  Public Class CustomProperty
    Inherits [Property]

    Public Sub New(ByVal provider As GartaNia.Fundamentals.Model.Provider)
      MyBase.New(provider)
      Me.Type = Model.MicrosoftOfficeProperty.PropertyType.Custom
    End Sub

#Region " CustomPropertyName "
    Private _CustomPropertyName As String
    Public Property CustomPropertyName() As String
      Get
        Return _CustomPropertyName
      End Get
      Set(ByVal value As String)
        _CustomPropertyName = value
      End Set
    End Property

#End Region

    Public Overrides Sub Reload()

    End Sub

    Public Shared Function Create(ByVal provider As GartaNia.Fundamentals.Model.Provider, ByVal propertyProfile As PropertyProfile) As CustomProperty
      ' Check parameters
      If provider Is Nothing Then Throw New ArgumentNullException("provider")

      Dim propToCreate As CustomProperty

      ' Create the custom property
      propToCreate = New CustomProperty(provider)
      ' Only the profile's id is taken. The new instance is not saved here.
      propToCreate.PropertyProfileId = propertyProfile.PropertyProfileId

      Return propToCreate
    End Function

    ''' <summary>
    ''' This shadows the base Clone and casts the copy back to CustomProperty.
    ''' </summary>
    Public Shadows Function Clone() As CustomProperty
      Return DirectCast(MyBase.Clone, CustomProperty)
    End Function

    ''' <summary>
    ''' The name is returned as stored, so it is Nothing until CustomPropertyName is assigned.
    ''' </summary>
    Public Overrides ReadOnly Property PropertyName() As String
      Get
        Return CustomPropertyName
      End Get
    End Property

  End Class

End Namespace
