' MostRecentlyUsedAddressBookSearchMetaFields is a most-recently-used entry that stores a meta
' field id and lazily loads the matching Field through the provider. The loaded Field is cached
' until it is replaced.
Option Strict On
Option Explicit On
Option Infer Off

Imports GartaNia.Fundamentals.Model.MetaForms
Imports GartaNia.Fundamentals.Model.UsageLists


Namespace Model.UsageLists

  Public Class MostRecentlyUsedAddressBookSearchMetaFields
    Inherits MostRecentlyUsedBaseItem

#Region "Private"


#End Region

#Region "Private Parameters"

#End Region

#Region "Public Properties"

    Private _MetaFieldId As Integer
    Public Property MetaFieldId As Integer
      Get
        Return _MetaFieldId
      End Get
      Set(ByVal value As Integer)
        _MetaFieldId = value
      End Set
    End Property
    Private _MetaField As Field
    Public Property MetaField As Field
      Get
        ' For example, with MetaFieldId 7 the first read calls LoadByFieldId(7) and caches the
        ' result. An id of 0 returns Nothing without a provider call. Setting MetaField does not
        ' change MetaFieldId.
        If (_MetaField Is Nothing AndAlso _MetaFieldId > 0) Then
          _MetaField = Me.Provider.MetaForms_Field.LoadByFieldId(_MetaFieldId)
        End If
        Return _MetaField
      End Get
      Set(ByVal value As Field)
        _MetaField = value
      End Set
    End Property


#End Region


    Friend Sub New(ByVal provider As Provider)
      MyBase.new(provider)
    End Sub

  End Class

End Namespace
