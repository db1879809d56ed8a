' Describes one web part placed in the simulated layout. It holds an id, a type name, four
' border-limit flags and three separate groups of margins. The first constructor fills the id,
' type, borders and the plain Margin* values from its arguments. The other two constructors copy
' margins from a WebPart and, optionally, from a WebPartDesign. The source objects are kept for
' later use but marked JsonIgnore, so JSON output carries only the copied numbers.
Namespace Model.Web.Simulator
Public Class SimulatedWebPart

   Private _WebPartId As Integer
   Public Property WebPartId As Integer
      Get
         Return _WebPartId
      End Get
      Set(value As Integer)
         _WebPartId = value
      End Set
   End Property

   Private _WebPartType As String
   Public Property WebPartType As String
      Get
         Return _WebPartType
      End Get
      Set(value As String)
         _WebPartType = value
      End Set
   End Property

   ''' <summary>
   ''' These references are left out of JSON; after deserialization they are Nothing even when the
   ''' numeric fields are filled.
   ''' </summary>
   <Newtonsoft.Json.JsonIgnore>
   Public WebPartObject As WebPart

   <Newtonsoft.Json.JsonIgnore>
   Public WebPartDesignObject As WebPartDesign


   ''' <summary>
   ''' Only the first constructor sets the border flags; the WebPart-based constructors leave them
   ''' False.
   ''' </summary>
   Public Property TopBorderLimit As Boolean = False

   Public Property RightBorderLimit As Boolean = False

   Public Property BottomBorderLimit As Boolean = False

   Public Property LeftBorderLimit As Boolean = False

   ''' <summary>
   ''' Only the first constructor sets these margins; the other constructors leave them at 0.
   ''' </summary>
   Public Property MarginTop As Integer

   Public Property MarginRight As Integer

   Public Property MarginBottom As Integer

   Public Property MarginLeft As Integer


   ''' <summary>
   ''' These are copied from WebPartObject once, during construction. Later changes to that WebPart
   ''' are not reflected here.
   ''' </summary>
   Public Property PropertiesMarginTop As Integer

   Public Property PropertiesMarginRight As Integer

   Public Property PropertiesMarginBottom As Integer

   Public Property PropertiesMarginLeft As Integer


   ''' <summary>
   ''' These stay 0 unless a design is supplied and that design contains an area of type WebPart.
   ''' </summary>
   Public Property WebPartDesignMarginTop As Integer

   Public Property WebPartDesignMarginRight As Integer

   Public Property WebPartDesignMarginBottom As Integer

   Public Property WebPartDesignMarginLeft As Integer

   ''' <summary>
   ''' Creates simulated webpart from zone template items
   ''' </summary>
   ''' <param name="webPartId"></param>
   ''' <param name="webPartType"></param>
   ''' <param name="topBorderLimit"></param>
   ''' <param name="rightBorderLimit"></param>
   ''' <param name="bottomBorderLimit"></param>
   ''' <param name="leftBorderLimit"></param>
   ''' <param name="marginTop"></param>
   ''' <param name="marginRight"></param>
   ''' <param name="marginBottom"></param>
   ''' <param name="marginLeft"></param>
   Public Sub New(webPartId As Integer, webPartType As String, topBorderLimit As Boolean, rightBorderLimit As Boolean, bottomBorderLimit As Boolean, leftBorderLimit As Boolean, marginTop As Integer, marginRight As Integer, marginBottom As Integer, marginLeft As Integer)
      Me.WebPartId = webPartId
      Me.WebPartType = webPartType
      Me.TopBorderLimit = topBorderLimit
      Me.RightBorderLimit = rightBorderLimit
      Me.BottomBorderLimit = bottomBorderLimit
      Me.LeftBorderLimit = leftBorderLimit
      Me.MarginTop = marginTop
      Me.MarginRight = marginRight
      Me.MarginBottom = marginBottom
      Me.MarginLeft = marginLeft
   End Sub

   ''' <summary>
   ''' Creates new empty simulated webpart zone template item
   ''' </summary>
   ''' <param name="webPart"></param>
   Public Sub New(webPart As WebPart)
      ' webPart must not be Nothing, because SetMarginsFromProperties reads its margins at once
      ' and would throw NullReferenceException.
      WebPartObject = webPart
      SetMarginsFromProperties()
   End Sub
   ''' <summary>
   ''' Creates new empty simulated webpart zone from webpart and webpartdesign
   ''' </summary>
   ''' <param name="webPart"></param>
   ''' <param name="webPartDesign"></param>
   Public Sub New(webPart As WebPart, webPartDesign As WebPartDesign)
      WebPartObject = webPart
      WebPartDesignObject = webPartDesign
      ' The two helpers fill different groups of fields, so running the design step second
      ' overwrites none of the property margins.
      SetMarginsFromProperties()
      SetMarginsFromWebPartDesign()
   End Sub
   ''' <summary>
   ''' Sets margins from WebPart
   ''' </summary>
   Private Sub SetMarginsFromProperties()
      Me.PropertiesMarginTop = WebPartObject.MarginTop
      Me.PropertiesMarginRight = WebPartObject.MarginRight
      Me.PropertiesMarginBottom = WebPartObject.MarginBottom
      Me.PropertiesMarginLeft = WebPartObject.MarginLeft
   End Sub
   Private Sub SetMarginsFromWebPartDesign()
      ' The check lets this constructor accept a Nothing design; the design margins then stay at
      ' 0.
      If WebPartDesignObject IsNot Nothing Then
         ' Only the first area of type WebPart is used. For example, with areas [other, WebPart A,
         ' WebPart B], A's four side margins are copied and B is ignored.
         For Each wd In WebPartDesignObject.WebPartAreaDesigns
            If wd.WebPartAreaType = WebPartAreaDesign.AreaType.WebPart Then
               Me.WebPartDesignMarginTop = wd.TopSideDesign.Margin
               Me.WebPartDesignMarginRight = wd.RightSideDesign.Margin
               Me.WebPartDesignMarginBottom = wd.BottomSideDesign.Margin
               Me.WebPartDesignMarginLeft = wd.LeftSideDesign.Margin

               Exit For
            End If
         Next
      End If
   End Sub

End Class
End Namespace
