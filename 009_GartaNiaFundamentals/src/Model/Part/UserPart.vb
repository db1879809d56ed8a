' Holds a user's data as a part, with lazy lookups of the User by PartRecordId and of the parent
' company, loaded only when the parent node is a company. Disabled is copied from the cached user
' on first read but never loads the user itself. It therefore stays Nothing until User has been
' loaded or Disabled is set. The other members are plain stored values.
Option Explicit On
Option Strict On

Imports System.Data.SqlClient
Imports System.Runtime.Serialization.Formatters.Binary

Imports CommonClasses.Email

Imports GartaNia.Fundamentals.Enums.CustomXmlSerializerns


Namespace Model.Part

  ''' <summary>
  ''' User Part.
  ''' </summary>
  Partial Public Class UserPart
    Inherits Part

#Region "Constructor"

    Friend Sub New(ByVal provider As Provider)
      MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' The constructor is Friend, so outside code creates parts here; a Nothing provider is refused
    ''' because the lazy loads dereference Me.Provider.
    ''' </summary>
    Public Shared Function Create(provider As Provider) As UserPart
      If provider Is Nothing Then Throw New ArgumentNullException("provider")
      Return New UserPart(provider)
    End Function

    Public Overrides Sub Reload()
      Throw New NotImplementedException
    End Sub

#End Region

#Region "Properties 1"

    Private _Company As CompanyPart
    Private _FirstName As String
    Private _LastName As String
    ''' <summary>
    ''' ParentId and ParentNodeType together name the part's parent, and Company uses ParentId only
    ''' when ParentNodeType is the company node type.
    ''' </summary>
    Private _ParentId As Integer
    Private _ParentNodeType As Integer
    Private _User As Model.Users.User 'lazy load accessor
    ''' <summary>
    ''' Nullable so that Nothing can mean the flag has not been taken from the user yet, as opposed
    ''' to a real False.
    ''' </summary>
    Private _Disabled As Boolean?
    Private _SynchronizeSource As Enums.SynchronizeSource

#End Region


#Region "Properties 2"

    Public Property Company As CompanyPart
      Get
        ' For example, with ParentNodeType equal to NodeType.Company and ParentId 12, the first
        ' read loads company 12. For any other node type, Company stays whatever was assigned. A
        ' lookup returning Nothing is repeated on the next read.
        If Me._Company Is Nothing AndAlso Me._ParentNodeType = NodeType.Company Then
          Me._Company = Me.Provider.Company.LoadById(Me._ParentId)
        End If

        Return Me._Company
      End Get
      Set(value As CompanyPart)
        Me._Company = value
      End Set
    End Property


    Public Property FirstName As String
      Get
        Return Me._FirstName
      End Get
      Set(value As String)
        Me._FirstName = value
      End Set
    End Property

    Public Property LastName As String
      Get
        Return Me._LastName
      End Get
      Set(value As String)
        Me._LastName = value
      End Set
    End Property

    Public Property ParentId As Integer
      Get
        Return Me._ParentId
      End Get
      Set(value As Integer)
        Me._ParentId = value
      End Set
    End Property

    Public Property ParentNodeType As Integer
      Get
        Return Me._ParentNodeType
      End Get
      Set(value As Integer)
        Me._ParentNodeType = value
      End Set
    End Property


    ''' <summary>
    ''' With loadIfNotLoaded False only the cached user is returned. A lookup that finds nothing is
    ''' retried on the next loading read.
    ''' </summary>
    ''' <summary>The user of this part, as part(loadIfNotLoaded): the same value as User(loadIfNotLoaded).</summary>
    Default Public Property Item(ByVal loadIfNotLoaded As Boolean) As Model.Users.User
      Get
        Return User(loadIfNotLoaded)
      End Get
      Set(ByVal value As Model.Users.User)
        User(loadIfNotLoaded) = value
      End Set
    End Property

    Public Property User(Optional loadIfNotLoaded As Boolean = True) As Model.Users.User
      Get
        If Me._User Is Nothing Then
          ' PartRecordId holds the user's id.
          If loadIfNotLoaded Then Me._User = Me.Provider.User.LoadById(Me.PartRecordId, False, False)
        End If

        Return Me._User
      End Get
      Set(value As Model.Users.User)
        Me._User = value
      End Set
    End Property
    Public Property Disabled As Boolean?
      Get
        ' User(False) keeps this getter from ever querying the database. Once copied, the value is
        ' kept even if the cached user is later replaced.
        If Not Me._Disabled.HasValue AndAlso Me.User(False) IsNot Nothing Then Me._Disabled = Me.User(False).Disabled
        Return Me._Disabled
      End Get
      Set(value As Boolean?)
        Me._Disabled = value
      End Set
    End Property

    Public Property SynchronizeSource As Enums.SynchronizeSource
      Get
        Return Me._SynchronizeSource
      End Get
      Set(value As Enums.SynchronizeSource)
        Me._SynchronizeSource = value
      End Set
    End Property

#End Region

  End Class

End Namespace
