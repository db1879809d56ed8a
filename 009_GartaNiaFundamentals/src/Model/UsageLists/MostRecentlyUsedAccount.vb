' Holds one most-recently-used entry for an account, and marks itself as the account kind by
' setting MostRecentlyUsedType to MostRecentlyUsedId.Account in its constructor.
Imports GartaNia.Fundamentals.Model.Core
Imports GartaNia.Fundamentals.Enums


Namespace Model.UsageLists

  Public Class MostRecentlyUsedAccount
    Inherits MostRecentlyUsedBaseItem


#Region "Private Member Variables"

    Private _AccountId As Integer
    Private _Account As String
    Private _Description As String
    ''' <summary>
    ''' Stays Nothing until UserGroups is first assigned. After that it is never null, because of
    ''' how the setter handles input.
    ''' </summary>
    Private _UserGroups As String

#End Region


    ' *****************************************
    ' Constructor
    ' *****************************************

    Friend Sub New(ByVal provider As Provider)
      ' Only code in the same assembly can create these items. The provider is passed to the base
      ' constructor before the type tag is set.
      MyBase.New(provider)
      Me.MostRecentlyUsedType = MostRecentlyUsedId.Account
    End Sub


#Region "Public Properties"

    Public Property AccountId As Integer
      Get
        Return _AccountId
      End Get
      Set(ByVal value As Integer)
        _AccountId = value
      End Set
    End Property

    Public Property Account As String
      Get
        Return _Account
      End Get
      Set(ByVal value As String)
        _Account = value
      End Set
    End Property

    Public Property Description As String
      Get
        Return _Description
      End Get
      Set(ByVal value As String)
        _Description = value
      End Set
    End Property

    Public Property UserGroups As String
      Get
        Return _UserGroups
      End Get
      Set(ByVal value As String)
        ' Both Nothing and "" are stored as String.Empty, so readers need no null check after any
        ' assignment.
        If String.IsNullOrEmpty(value) Then value = String.Empty
        _UserGroups = value
      End Set
    End Property

#End Region

  End Class

End Namespace
