' Groups the zone template items that make up one row and answers whether that row has any
' content, through the IZoneTemplateItemContainer contract. Children go into a list the container
' owns. The container also records a parent item and four border-limit flags. Emptiness is worked
' out from the children when it is read, unless a value has been set on it directly.
Imports System.Collections.Generic

Namespace Model.Web.Simulator
Public Class RowContainer
   Implements IZoneTemplateItemContainer

   ''' <summary>
   ''' The list is created with the container and the property returns this same instance, so
   ''' callers add children straight into it.
   ''' </summary>
   Private _ZoneTemplateItems As New List(Of IZoneTemplateItem)
   Public ReadOnly Property ZoneTemplateItems As List(Of IZoneTemplateItem) Implements IZoneTemplateItemContainer.ZoneTemplateItems
      Get
         Return _ZoneTemplateItems
      End Get
   End Property

   Private _ParentItem As IZoneTemplateItem
   Public Property ParentItem As IZoneTemplateItem
      Set(value As IZoneTemplateItem)
         _ParentItem = value
      End Set
      Get
         Return _ParentItem
      End Get
   End Property

   Private _IsEmpty As Boolean?
   Public Property IsEmpty As Boolean? Implements IZoneTemplateItemContainer.IsEmpty
      Set(value As Boolean?)
         _IsEmpty = value
      End Set
      Get
         ' Only a non-empty finding is stored. If there are no children, or every child reports
         ' True, the field stays Nothing, so Nothing is returned and the scan runs again on the
         ' next read. A child whose IsEmpty is Nothing makes the comparison Nothing, which If
         ' treats as false, so that child does not mark the row non-empty.
         If _IsEmpty Is Nothing Then
            For Each tmplt As IZoneTemplateItem In ZoneTemplateItems
               If tmplt.IsEmpty <> True Then
                  _IsEmpty = False
                  Exit For
               End If
            Next
         End If
         Return _IsEmpty
      End Get
   End Property

   ''' <summary>
   ''' The four border flags are stored values only; nothing in this class sets or reads them.
   ''' </summary>
   Private _BottomBorderLimit As Boolean
   Public Property BottomBorderLimit As Boolean Implements IZoneTemplateItemContainer.BottomBorderLimit
      Set(value As Boolean)
         _BottomBorderLimit = value
      End Set
      Get
         Return _BottomBorderLimit
      End Get
   End Property

   Private _LeftBorderLimit As Boolean
   Public Property LeftBorderLimit As Boolean Implements IZoneTemplateItemContainer.LeftBorderLimit
      Set(value As Boolean)
         _LeftBorderLimit = value
      End Set
      Get
         Return _LeftBorderLimit
      End Get
   End Property

   Private _RightBorderLimit As Boolean
   Public Property RightBorderLimit As Boolean Implements IZoneTemplateItemContainer.RightBorderLimit
      Set(value As Boolean)
         _RightBorderLimit = value
      End Set
      Get
         Return _RightBorderLimit
      End Get
   End Property

   Private _TopBorderLimit As Boolean
   Public Property TopBorderLimit As Boolean Implements IZoneTemplateItemContainer.TopBorderLimit
      Set(value As Boolean)
         _TopBorderLimit = value
      End Set
      Get
         Return _TopBorderLimit
      End Get
   End Property
End Class
End Namespace
