Imports GartaNia.Fundamentals.Model.LicenseManager

Namespace Model.LicenseManager.Reporting
	''' <summary>
	''' Represents a report / type relation
	''' </summary>
	Public Class ReportTypeRelation
		Inherits GartaNiaObject

#Region "Constructors"
		''' <summary>
		''' Creates a new empty instance
		''' </summary>
		''' <param name="provider"></param>
		''' <remarks></remarks>
		Public Sub New(provider As Provider)
			' The constructor is public here and does not check the provider, unlike Create in the
			' other classes.
			MyBase.New(provider)
		End Sub

		''' <summary>
		''' Dummy implementation
		''' </summary>
		''' <remarks></remarks>
		Public Overrides Sub Reload()
		End Sub
#End Region

#Region "Get; Set; properties"


		''' <summary>
		''' The type id
		''' </summary>
		Public Property TypeId As Integer
		''' <summary>
		''' The table of the type
		''' </summary>
		Public Property TableId As Enums.TableId
		''' <summary>
		''' The id of the Report
		''' </summary>
		Public Property ReportId As Integer

		''' <summary>
		''' The unique identifier for this object
		''' </summary>
		Public Property ReportTypeRelationId As Integer


#End Region

#Region "Serialization methods"
		''' <summary>
		'''   Creates a new instance of ReportTypeRelation.
		''' </summary>
		Public Shared Function FromXml(provider As Provider, currentElement As System.Xml.XmlElement) As ReportTypeRelation
			' The element tag must equal "ReportTypeRelation", otherwise ArgumentException.
			If currentElement.Name <> GetType(ReportTypeRelation).Name Then Throw New ArgumentException($"The tag name of the current element in the XML is not correct. Expected: {GetType(ReportTypeRelation).Name}. Was {currentElement.Name}.")
			Dim reportTypeRelation = New ReportTypeRelation(provider)
			reportTypeRelation.ReportId = GetInteger(currentElement, "reportId")
			reportTypeRelation.TypeId = GetInteger(currentElement, "typeId")
			' The integer is cast without validation, so a number outside Enums.TableId is kept as
			' is.
			reportTypeRelation.TableId = CType(GetInteger(currentElement, "tableId"), Enums.TableId)
			reportTypeRelation.ReportTypeRelationId = GetInteger(currentElement, "reportTypeRelationId")
			Return reportTypeRelation
		End Function

		''' <summary>
		'''   Converts the object to an XmlElement.
		''' </summary>
		Public Overrides Function ToXml(parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
			' These attribute names must match the ones read in FromXml, or the round trip loses
			' values.
			Dim currentElement As System.Xml.XmlElement = MyBase.ToXml(parentElement)
			SetAttribute(currentElement, "reportId", Me.ReportId)
			SetAttribute(currentElement, "typeId", Me.TypeId)
			SetAttribute(currentElement, "tableId", Me.TableId)
			SetAttribute(currentElement, "reportTypeRelationId", Me.ReportTypeRelationId)
			Return currentElement
		End Function
#End Region

#Region "Save, load, delete"

		''' <summary>
		''' Load ReportTypeRelations for the specified report id
		''' </summary>
		Public Shared Function LoadByReportId(provider As Provider, reportId As Integer) As GartaNiaObjectList(Of ReportTypeRelation)
			' There is no provider check in this class. A Nothing provider fails here as
			' NullReferenceException rather than ArgumentNullException.
			Return provider.ReportTypeRelation.LoadByReportId(reportId)
		End Function

		''' <summary>
		''' Saves the ReportTypeRelations of the specified report and table
		''' </summary>
		Public Shared Sub Save(provider As Provider, reportId As Integer, tableId As Enums.TableId, reportTypeRelations As GartaNiaObjectList(Of ReportTypeRelation))
			' The relations are handed over as one set, scoped to a single report and table,
			' rather than saved one by one.
			provider.ReportTypeRelation.Save(reportId, tableId, reportTypeRelations)
		End Sub

		''' <summary>
		''' Deletes the ReportTypeRelation with the specified id
		''' </summary>
		Public Shared Sub Delete(provider As Provider, reportTypeRelationId As Integer)
			' Deletes by the relation's own id, not by report id.
			provider.ReportTypeRelation.Delete(reportTypeRelationId)
		End Sub

#End Region
	End Class


  End Namespace
