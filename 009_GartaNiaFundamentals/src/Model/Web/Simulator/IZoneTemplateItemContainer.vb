Imports GartaNia.Fundamentals.Model.Web.Simulator

Namespace Model.Web.Simulator
''' <summary>
''' Interface for container template items for positioning items around template. It's child template. System is using when recalculate position of drawing items.
''' </summary>
Public Interface IZoneTemplateItemContainer
	Inherits IZoneTemplateItem

	''' <summary>
	''' Child items of this container
	''' </summary>
	ReadOnly Property ZoneTemplateItems As List(Of IZoneTemplateItem)
End Interface
End Namespace
