Option Explicit On 

#Region " Namespace Def "

#End Region

''' <summary>
''' For detailed information on the classproperties see the infopackage
''' </summary>
''' <remarks></remarks>
Public Class ContactProperties
	Inherits Fundamentals.PropertiesBase

End Class

''' <summary>
''' For detailed information on the classproperties see the infopackage
''' </summary>
''' <remarks></remarks>
Public Class DocumentProperties
	Inherits Fundamentals.PropertiesBase

End Class

''' <summary>
''' For detailed information on the classproperties see the infopackage
''' </summary>
''' <remarks></remarks>
Public Class FileProperties
	Inherits Fundamentals.PropertiesBase

End Class

''' <summary>
''' For detailed information on the classproperties see the infopackage
''' </summary>
''' <remarks></remarks>
Public Class OrganizationalUnitProperties
	Inherits Fundamentals.PropertiesBase

End Class

''' <summary>
''' For detailed information on the classproperties see the infopackage
''' </summary>
''' <remarks></remarks>
Public Class PropertiesBase

	''' <summary>
	''' For detailed information on the classproperties see the infopackage
	''' </summary>
	''' <value></value>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Property CustomPropertyNames() As String()

	''' <summary>
	''' For detailed information on the classproperties see the infopackage
	''' </summary>
	''' <value></value>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Property CustomPropertyValues() As String()

	''' <summary>
	''' For detailed information on the classproperties see the infopackage
	''' </summary>
	''' <value></value>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Property StandardPropertyNames() As String()

	''' <summary>
	''' For detailed information on the classproperties see the infopackage
	''' </summary>
	''' <value></value>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Property StandardPropertyValues() As String()

End Class

''' <summary>
''' For detailed information on the classproperties see the infopackage
''' </summary>
''' <remarks></remarks>
Public Class PropertySet

#Region " Constructors "

	''' <summary>
	''' Default constructor
	''' </summary>
	''' <remarks></remarks>
	Public Sub New()
		' All arrays start as Nothing, and so do the Contact, Document, File and
		' OrganizationalUnit members; both flags start False. Readers must check for Nothing.
		MyBase.New()
	End Sub

	''' <summary>
	''' Constructor that populates the properties from the supplied object.
	''' </summary>
	''' <param name="officeInteraction"></param>
	''' <remarks></remarks>
	<CLSCompliant(False)> _
	Public Sub New(ByVal officeInteraction As Fundamentals.Model.Merge.OfficeInteraction)
		' This chains to the parameterless constructor first. A Nothing officeInteraction
		' throws NullReferenceException at the first member read below.
		MyClass.New()
		' These fill the arrays on this PropertySet itself, not the same-named arrays on the
		' Contact, Document, File or OrganizationalUnit sets. Those sets stay Nothing after
		' this constructor.
		Me.CustomPropertyNames = officeInteraction.customProperties
		Me.CustomPropertyValues = officeInteraction.customValues
		' Names, values and value types arrive as three separate arrays. Nothing here checks
		' that their lengths agree, so code that pairs them by index must check that itself.
		Me.CustomPropertyValueTypes = officeInteraction.customValuesType
		Me.StandardPropertyNames = officeInteraction.standardProperties
		Me.StandardPropertyValues = officeInteraction.standardValues
		Me.StandardPropertyValueTypes = officeInteraction.standardValuesType
		' PerformMerge and AssignProperties are not taken from officeInteraction. They stay
		' False unless set afterwards.
		Me.MergeNames = officeInteraction.mergeProperties
		Me.MergeValues = officeInteraction.mergeValues
		Me.MergeValueTypes = officeInteraction.mergeValuesType
	End Sub

#End Region

#Region " Public interface "

	''' <summary>
	''' For detailed information on the classproperties see the infopackage
	''' </summary>
	''' <value></value>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Property PerformMerge() As Boolean


	''' <summary>
	''' If this option is set to true, then the properties collected from the document will be put into the custom properties as described below.
	''' For the minimum parameter set, this boolean is set to false. If Profiler or Merge functionality are used, then this boolean is set to true.
	''' The parameters set for the customProperties etc will then be set specified in the infopack - Merge.
	''' </summary>
	''' <value></value>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Property AssignProperties() As Boolean

	''' <summary>
	''' For detailed information on the classproperties see the infopackage
	''' </summary>
	''' <value></value>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Property Contact() As ContactProperties

	''' <summary>
	''' For detailed information on the classproperties see the infopackage
	''' </summary>
	''' <value></value>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Property Document() As DocumentProperties

	''' <summary>
	''' For detailed information on the classproperties see the infopackage
	''' </summary>
	''' <value></value>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Property File() As FileProperties

	''' <summary>
	''' For detailed information on the classproperties see the infopackage
	''' </summary>
	''' <value></value>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Property OrganizationalUnit() As OrganizationalUnitProperties

	''' <summary>
	''' For detailed information on the classproperties see the infopackage
	''' </summary>
	''' <value></value>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Property MergeNames() As String()

	''' <summary>
	''' For detailed information on the classproperties see the infopackage
	''' </summary>
	''' <value></value>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Property MergeValues() As String()

	''' <summary>
	''' For detailed information on the classproperties see the infopackage
	''' </summary>
	''' <value></value>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Property MergeValueTypes() As Integer()

	''' <summary>
	''' For detailed information on the classproperties see the infopackage
	''' </summary>
	''' <value></value>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Property CustomPropertyNames() As String()

	''' <summary>
	''' For detailed information on the classproperties see the infopackage
	''' </summary>
	''' <value></value>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Property CustomPropertyValues() As String()

	''' <summary>
	''' For detailed information on the classproperties see the infopackage
	''' </summary>
	''' <value></value>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Property CustomPropertyValueTypes() As Integer()

	''' <summary>
	''' For detailed information on the classproperties see the infopackage
	''' </summary>
	''' <value></value>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Property StandardPropertyNames() As String()

	''' <summary>
	''' For detailed information on the classproperties see the infopackage
	''' </summary>
	''' <value></value>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Property StandardPropertyValues() As String()

	''' <summary>
	''' For detailed information on the classproperties see the infopackage
	''' </summary>
	''' <value></value>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Property StandardPropertyValueTypes() As Integer()

#End Region

End Class

#Region " Namespace End "

#End Region
