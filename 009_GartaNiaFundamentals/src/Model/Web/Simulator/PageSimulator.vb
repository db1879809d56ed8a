Namespace Model.Web.Simulator
''' <summary>
''' Simulates the page of a web site: every web part of the site (draft or published) as a
''' simulated zone template item with its web part design, loaded once when the simulator is made.
''' Written from its caller, WebSite.ZoneTemplateSimulator and WebSite.GetWebPartDesignCss.
''' </summary>
Public Class PageSimulator

   Private ReadOnly _Provider As Provider
   Private ReadOnly _Designs As New Dictionary(Of Integer, WebPartDesign)
   Private ReadOnly _AllWebPartControlItems As New List(Of SimulatedWebPart)

   Public Sub New(provider As Provider, webSite As WebSite, published As Boolean)
      _Provider = provider
      If provider Is Nothing OrElse webSite Is Nothing Then Return
      Dim webParts As GartaNiaObjectList(Of WebPart) = WebPart.LoadByWebSiteId(provider, webSite.WebSiteId, published)
      If webParts Is Nothing Then Return
      For Each part As WebPart In webParts
         If part IsNot Nothing Then _AllWebPartControlItems.Add(New SimulatedWebPart(part, GetWebPartDesign(part.WebPartDesignId)))
      Next
   End Sub

   ''' <summary>
   ''' Every simulated web part of the page, in the order the site's web parts load.
   ''' </summary>
   Public ReadOnly Property AllWebPartControlItems As List(Of SimulatedWebPart)
      Get
         Return _AllWebPartControlItems
      End Get
   End Property

   ''' <summary>
   ''' The design with the given id, loaded on first request and then kept; Nothing for an id of
   ''' 0 or less.
   ''' </summary>
   Public Function GetWebPartDesign(webPartDesignId As Integer) As WebPartDesign
      If webPartDesignId <= 0 OrElse _Provider Is Nothing Then Return Nothing
      Dim design As WebPartDesign = Nothing
      If Not _Designs.TryGetValue(webPartDesignId, design) Then
         design = WebPartDesign.LoadById(_Provider, webPartDesignId)
         _Designs(webPartDesignId) = design
      End If
      Return design
   End Function

End Class
End Namespace
