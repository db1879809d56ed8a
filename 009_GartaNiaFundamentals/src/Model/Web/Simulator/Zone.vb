' Represents a simulated zone that holds web parts. It implements IZoneTemplateItem so it can sit
' in a RowContainer's item list. It holds a string id, shared and output flags, the list of
' SimulatedWebPart entries and four border flags. Whether the zone is empty depends on how many
' web parts it has, and that answer is cached the first time it is read.
Imports System.ComponentModel
Imports System.Xml.Serialization

Namespace Model.Web.Simulator
Public Class Zone
   Implements IZoneTemplateItem

   Private _ZoneID As String
   Public Property ZoneID As String
      Set(value As String)
         _ZoneID = value
      End Set
      Get
         Return _ZoneID
      End Get
   End Property

   ''' <summary>
   ''' The list is created once and the read-only property returns that same instance. Web parts
   ''' should be added before IsEmpty is first read.
   ''' </summary>
   Private _WebPartControlItems As New List(Of SimulatedWebPart)
   Public ReadOnly Property WebPartControlItems As List(Of SimulatedWebPart)
      Get
         Return _WebPartControlItems
      End Get
   End Property

   Private _IsShared As Boolean = False
   Public Property IsShared As Boolean
      Set(value As Boolean)
         _IsShared = value
      End Set
      Get
         Return _IsShared
      End Get
   End Property

   Private _IsOutput As Boolean = False
   Public Property IsOutput As Boolean
      Set(value As Boolean)
         _IsOutput = value
      End Set
      Get
         Return _IsOutput
      End Get
   End Property

   ''' <summary>
   ''' The constructor writes the flag backing fields directly; the border flags keep their default
   ''' of False.
   ''' </summary>
   Public Sub New(zoneId As String, isShared As Boolean, isOutput As Boolean)
      Me.ZoneID = zoneId
      _IsShared = isShared
      _IsOutput = isOutput
   End Sub

   Private _ZoneIsEmpty As Boolean?
   Public Property IsEmpty As Boolean? Implements IZoneTemplateItem.IsEmpty
      Set(value As Boolean?)
         _ZoneIsEmpty = value
      End Set
      Get
         ' The first read stores Count < 1, so 0 parts gives True and 1 or more gives False. Parts
         ' added later do not change the answer unless IsEmpty is set back to Nothing.
         If _ZoneIsEmpty Is Nothing Then
            _ZoneIsEmpty = WebPartControlItems.Count < 1
         End If
         Return _ZoneIsEmpty
      End Get
   End Property

   Private _BottomBorderLimit As Boolean
   Public Property BottomBorderLimit As Boolean Implements IZoneTemplateItem.BottomBorderLimit
      Set(value As Boolean)
         _BottomBorderLimit = value
      End Set
      Get
         Return _BottomBorderLimit
      End Get
   End Property

   Private _LeftBorderLimit As Boolean
   Public Property LeftBorderLimit As Boolean Implements IZoneTemplateItem.LeftBorderLimit
      Set(value As Boolean)
         _LeftBorderLimit = value
      End Set
      Get
         Return _LeftBorderLimit
      End Get
   End Property

   Private _RightBorderLimit As Boolean
   Public Property RightBorderLimit As Boolean Implements IZoneTemplateItem.RightBorderLimit
      Set(value As Boolean)
         _RightBorderLimit = value
      End Set
      Get
         Return _RightBorderLimit
      End Get
   End Property

   Private _TopBorderLimit As Boolean
   Public Property TopBorderLimit As Boolean Implements IZoneTemplateItem.TopBorderLimit
      Set(value As Boolean)
         _TopBorderLimit = value
      End Set
      Get
         Return _TopBorderLimit
      End Get
   End Property
End Class
End Namespace
