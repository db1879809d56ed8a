Namespace Model.Web.Simulator
''' <summary>
''' Interface for template item for positioning items around template. If template or zone has IZoneTemplateItem then your item is inside and not outside area.
''' </summary>
Public Interface IZoneTemplateItem
	''' <summary>
	''' Item is empty and not interests for simulator. Return 'true' - what mean equal to 'false' - affects margins if items around.
	''' </summary>
	Property IsEmpty As Boolean?

	''' <summary>
	''' Description: Your item cannot be moved to the top more than until borders itemTemplate and descriptionTop item
	''' </summary>
	''' <returns>Return true if border of template item cannot moved more</returns>
	Property TopBorderLimit As Boolean

	''' <summary>
	''' Description: Your item cannot be moved to the right more than until borders itemTemplate and description item
	''' </summary>
	''' <returns>Return true if border of template item cannot moved more</returns>
	Property RightBorderLimit As Boolean

	''' <summary>
	''' Description: Your item cannot be moved to the bottom more than until borders itemTemplate and description item
	''' </summary>
	''' <returns>Return true if border of template item cannot moved more</returns>
	Property BottomBorderLimit As Boolean

	''' <summary>
	''' Description: Your item cannot be moved to the left more than until borders itemTemplate and description item
	''' </summary>
	''' <returns>Return true if border of template item cannot moved more</returns>
	Property LeftBorderLimit As Boolean
End Interface
End Namespace
