' Filters items by finish date using the time-period handling of SearchFilterDate. ToFilter emits
' nothing while no bound and no predefined period is selected. Otherwise it asks
' SearchFilterItem.GetSearchString for a fielddata_finishdate clause over the simple start and end
' dates. toXml stores the period as one customTimePeriod string, and FromXml accepts either that
' string or separate start, end and interval attributes.
Imports GartaNia.Fundamentals.Enums.Designer
Imports System.Xml
Imports GartaNia.Fundamentals.Model
Imports System.Collections.Generic

Namespace Model.SearchFilter
Public Class SearchFilterFinishDate
  Inherits SearchFilterDate

  Friend Sub New(ByVal provider As Provider)
    MyBase.New(provider)
  End Sub

  ''' <summary>
  ''' Hands a preset period to the base constructor instead of the default one.
  ''' </summary>
  Friend Sub New(ByVal provider As Provider, ByVal customTimePeriod As CustomTimePeriod)
    MyBase.New(provider, customTimePeriod)
  End Sub

  #Region " Construction "

  Public Overloads Shared Function Create(ByVal provider As Provider) As SearchFilterFinishDate

    If provider Is Nothing Then
      Throw New ArgumentNullException("provider")
    End If

    Dim searchFilter As New SearchFilterFinishDate(provider)
    Return searchFilter

  End Function

	Public Overloads Shared Function Create(ByVal provider As Provider, ByVal customTimePeriod As CustomTimePeriod) As SearchFilterFinishDate

		If provider Is Nothing Then
      Throw New ArgumentNullException("provider")
    End If

    Dim searchFilter As New SearchFilterFinishDate(provider, customTimePeriod)
    Return searchFilter

	End Function

  #End Region


  #Region " Public Properties "
  Default Public Overrides ReadOnly Property ToFilter(ByVal skipXFilter As Boolean, ByVal noiseWords As List(Of String)) As String
    Get

      ' The filter is active when the from bound, the to bound or a period with a nonzero id is
      ' selected. Only when all three are absent is the result empty.
      If CustomTimePeriod.FromSelected = False AndAlso CustomTimePeriod.ToSelected = False AndAlso CustomTimePeriod.CustomTimePeriodId = 0 Then
        Return String.Empty
      Else
        ' Both dates are passed as OLE Automation date numbers converted to strings, so noon on a
        ' day becomes a whole number plus .5. The returned clause is wrapped in an extra pair of
        ' parentheses.
        Return "(" & SearchFilterItem.GetSearchString(Me.SimpleStartDate.ToOADate.ToString, Me.SimpleEndDate.ToOADate.ToString, "fielddata_finishdate", BaseFieldType.DateTime, True) & ")"
      End If

    End Get
  End Property

  Public Overrides ReadOnly Property ToUserFriendlyFilter() As System.Collections.Generic.List(Of FilterItem)
    Get
      Return MyBase.ToUserFriendlyFilter(Label.GetLabel("@Task_FinishDate"))
    End Get
  End Property
  #End Region

  #Region " XML persistence "
  ''' <summary>
  ''' Writes the node of this object to the parent element.
  ''' </summary>
  ''' <param name="parentElement">The parent xml element</param>
  ''' <returns>The node as XML-element</returns>
  ''' <remarks></remarks>
  Public Overrides Function toXml(ByVal parentElement As XmlElement) As XmlElement
    Dim currentElement As XmlElement = MyBase.ToXml(parentElement)
    ' The whole period is written as one string from CustomTimePeriod.ToXmlString, which FromXml
    ' reads back with FromXmlString.
    setAttribute(currentElement, "customTimePeriod", CustomTimePeriod.ToXmlString)
    Return currentElement
  End Function

	Public Overloads Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As XmlElement) As SearchFilterFinishDate
		If provider Is Nothing Then
			Throw New argumentNullException("provider")
    End If

		Dim item As New SearchFilterFinishDate(provider)

    If currentElement.Attributes("filterPosition") IsNot Nothing Then item.FilterPosition = getInteger(currentElement, "filterPosition")
    If currentElement.Attributes("removable") IsNot Nothing Then item.Removable = getBoolean(currentElement, "removable")

    ' The customTimePeriod attribute takes precedence. The separate attributes are read only when
    ' it is absent and startDate, endDate, startCheck and endCheck all exist.
    If currentElement.Attributes("customTimePeriod") IsNot Nothing Then
      item._CustomTimePeriod = CustomTimePeriod.FromXmlString(provider, getString(currentElement, "customTimePeriod"))

    ElseIf currentElement.Attributes("startDate") IsNot Nothing AndAlso currentElement.Attributes("endDate") IsNot Nothing AndAlso currentElement.Attributes("startCheck") IsNot Nothing AndAlso currentElement.Attributes("endCheck") IsNot Nothing Then

      ' An empty date string maps to DateTime.MinValue, and getDate is called only for non-empty
      ' text.
      If Not String.IsNullOrEmpty(getString(currentElement, "startDate")) Then
        item.StartDate = getDate(currentElement, "startDate")
			Else
        item.StartDate = DateTime.MinValue
			End If

      If Not String.IsNullOrEmpty(getString(currentElement, "endDate")) Then
        item.EndDate = getDate(currentElement, "endDate")
      Else
        item.EndDate = DateTime.MinValue
      End If

      ' Any exception from reading or applying dateInterval falls back to DateConstants.Unknown,
      ' so a bad interval does not abort loading.
      Try
        item._CustomTimePeriod.SetTimePeriodConstant(getInteger(currentElement, "dateInterval"))
      Catch ex As Exception
        item._CustomTimePeriod.SetTimePeriodConstant(DateConstants.Unknown)
      End Try

    Else
      ' When neither form is present, the period is reset through Clear.
      item._CustomTimePeriod.Clear()
    End If

    Return item

	End Function

	#End Region

End Class
End Namespace
